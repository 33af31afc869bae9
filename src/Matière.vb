''' <summary>
''' The list of genres.
''' </summary>
Public Class Matière
    Inherits FenetreListe

    Public Sub New()
        MyBase.New("Genres")
    End Sub

    ''' <summary>
    ''' The name serves as both table and column in the query that FenetreListe.Remplir builds, so
    ''' it must match the database exactly, accent included.
    ''' </summary>
    Protected Overrides ReadOnly Property Table As String
        Get
            Return "Matière"
        End Get
    End Property

    ''' <summary>
    ''' A False result makes FenetreListe show its "already in the list" message instead of
    ''' reloading.
    ''' </summary>
    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTableMatiere(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        Return accueil.Supprimer_Genre_Non_Utilise(valeur)
    End Function

    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        accueil.RECHARGER_MATIERE = True
    End Sub
End Class
