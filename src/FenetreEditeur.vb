''' <summary>
''' What the windows pointing to the publisher's site share: a text, a button that opens the site
''' (LancerPageWeb3), and Close.
''' </summary>
Public MustInherit Class FenetreEditeur
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The address the site button passes to the main window.
    ''' </summary>
    Friend Const SiteEditeur As String = "https://www.editeur-logiciel.example"

    Friend WithEvents LabelMessage As Label
    Friend WithEvents ButtonSite As Button
    Friend WithEvents ButtonFermer As Button

    Protected Sub New(titre As String, libelleBouton As String)
        Text = titre
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(420, 190)
        LabelMessage = New Label() With {.Bounds = New Rectangle(12, 12, 396, 120)}
        ButtonSite = New Button() With {.Text = libelleBouton, .Bounds = New Rectangle(12, 148, 200, 30)}
        ' DialogResult Cancel closes the window when shown modally with no handler, and
        ' CancelButton gives Escape the same effect.
        ButtonFermer = New Button() With {.Text = "Fermer", .Bounds = New Rectangle(333, 150, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {LabelMessage, ButtonSite, ButtonFermer})
        CancelButton = ButtonFermer
    End Sub

    Private Sub ButtonSite_Click(sender As Object, e As EventArgs) Handles ButtonSite.Click
        ' Opening the site goes through the main window's LancerPageWeb3, and this window stays
        ' open.
        My.Forms.Accueil.LancerPageWeb3(SiteEditeur)
    End Sub
End Class
