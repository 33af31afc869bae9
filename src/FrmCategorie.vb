''' <summary>
''' The list of publishers.
''' </summary>
Public Class FrmCategorie
    Inherits FenetreListe

    Public Sub New()
        ' "Editeurs" is only the title handed to FenetreListe. The rows come from the table named
        ' by Table.
        MyBase.New("Editeurs")
    End Sub

    ''' <summary>
    ''' "Categorie" is the same table FiltreSimples and Filtres read for the publisher suggestions.
    ''' </summary>
    Protected Overrides ReadOnly Property Table As String
        Get
            Return "Categorie"
        End Get
    End Property

    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTableCategorie(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        ' The Boolean from Supprimer_Editeur_Non_Utilise is passed back unchanged.
        Return accueil.Supprimer_Editeur_Non_Utilise(valeur)
    End Function

    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        ' Only raises RECHARGER_CATEGORIE on the main window, and no list is reloaded here.
        accueil.RECHARGER_CATEGORIE = True
    End Sub
End Class
