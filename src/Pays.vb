''' <summary>
''' The list of authors.
''' </summary>
Public Class Pays
    Inherits FenetreListe

    Public Sub New()
        MyBase.New("Auteurs")
    End Sub

    ''' <summary>
    ''' The table this list works on: additions go through MettreAjourTablePays and removals through
    ''' Supprimer_Auteur_Non_Utilise.
    ''' </summary>
    Protected Overrides ReadOnly Property Table As String
        Get
            Return "Pays"
        End Get
    End Property

    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTablePays(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        Return accueil.Supprimer_Auteur_Non_Utilise(valeur)
    End Function

    ''' <summary>
    ''' Only raises RECHARGER_PAYS on the main window; nothing is reloaded here.
    ''' </summary>
    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        accueil.RECHARGER_PAYS = True
    End Sub
End Class
