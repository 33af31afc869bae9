''' <summary>
''' The list of ratings.
''' </summary>
Public Class Couleur
    Inherits FenetreListe

    Public Sub New()
        MyBase.New("Appréciations")
    End Sub

    Protected Overrides ReadOnly Property Table As String
        Get
            ' FenetreListe reads this name both as the table and as its one column.
            Return "Couleur"
        End Get
    End Property

    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTableAppreciation(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        ' A rating that a record still uses is refused, and FenetreListe then says so.
        Return accueil.Supprimer_Appreciation_Non_Utilise(valeur)
    End Function

    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        ' The flag only asks for a reload; the list is read again when the main window next
        ' activates.
        accueil.RECHARGER_COULEUR = True
    End Sub
End Class
