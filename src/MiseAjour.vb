''' <summary>
''' The notice of a new version: the version found (NEW_VERSION) against the current one, and a
''' button that opens the publisher's site for the download.
''' </summary>
Public Class MiseAjour
    Inherits FenetreEditeur

    Public Sub New()
        MyBase.New("Nouvelle version disponible", "Télécharger sur le site")
    End Sub

    Private Sub MiseAjour_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim accueil As Accueil = My.Forms.Accueil
        LabelMessage.Text = "Une nouvelle version de Mes Livres est disponible." & vbCrLf & vbCrLf &
            "Version installée : " & accueil.VERSION_COURANTE & vbCrLf & "Nouvelle version : " & Trim(accueil.NEW_VERSION)
    End Sub
End Class
