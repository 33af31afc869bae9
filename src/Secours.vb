''' <summary>
''' The window the start shows when the database can't be read: it says so and offers the two ways
''' back the program has, a backup restored or the database reset.
''' </summary>
Public Class Secours
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonRestaurer As Button
    Friend WithEvents ButtonReinitialiser As Button
    Friend WithEvents ButtonFermer As Button

    Public Sub New()
        Text = "Base de données illisible"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(440, 190)
        Controls.Add(New Label() With {.Bounds = New Rectangle(12, 12, 416, 80),
            .Text = "La base de données de vos livres n'a pas pu être lue." & vbCrLf & vbCrLf &
                    "Vous pouvez restaurer une sauvegarde, ou réinitialiser la base de données (toutes les fiches seront perdues)."})
        ButtonRestaurer = New Button() With {.Text = "Restaurer une sauvegarde", .Bounds = New Rectangle(12, 110, 200, 30)}
        ButtonReinitialiser = New Button() With {.Text = "Réinitialiser la base", .Bounds = New Rectangle(228, 110, 200, 30)}
        ButtonFermer = New Button() With {.Text = "Fermer", .Bounds = New Rectangle(353, 152, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ButtonRestaurer, ButtonReinitialiser, ButtonFermer})
        CancelButton = ButtonFermer
    End Sub

    Private Sub ButtonRestaurer_Click(sender As Object, e As EventArgs) Handles ButtonRestaurer.Click
        Dim accueil As Accueil = My.Forms.Accueil
        Sauvegarde.TabControl1.SelectTab(1)
        Sauvegarde.ShowDialog()
        FinirSiRedemarrage(accueil)
    End Sub

    Private Sub ButtonReinitialiser_Click(sender As Object, e As EventArgs) Handles ButtonReinitialiser.Click
        Dim accueil As Accueil = My.Forms.Accueil
        accueil.RéinitialiserLaBaseDeDonnéeToolStripMenuItem.PerformClick()
        FinirSiRedemarrage(accueil)
    End Sub

    ''' <summary>
    ''' After a restore or a reset the new instance is started and the main window, not yet shown, is
    ''' closed (My.Forms then makes another one): this instance ends here rather than go on with its start.
    ''' </summary>
    Private Sub FinirSiRedemarrage(accueil As Accueil)
        If accueil.RESTAURE_EXIT Then End
    End Sub
End Class
