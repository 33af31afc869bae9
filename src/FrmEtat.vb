''' <summary>
''' The list of collections.
''' </summary>
Public Class FrmEtat
    Inherits FenetreListe

    Public Sub New()
        ' "Collections" is the window title. The rows come from the "Etat" table named by Table.
        MyBase.New("Collections")
    End Sub

    Protected Overrides ReadOnly Property Table As String
        Get
            Return "Etat"
        End Get
    End Property

    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTableEtat(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        ' The Boolean from Supprimer_Collection_Non_Utilise is returned as it is.
        Return accueil.Supprimer_Collection_Non_Utilise(valeur)
    End Function

    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        ' Only sets RECHARGER_ETAT on the main window, and nothing is reloaded here.
        accueil.RECHARGER_ETAT = True
    End Sub
End Class
