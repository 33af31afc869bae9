''' <summary>
''' The choice of the bookshop site to import from: the browser opens on it, as the site menus of the
''' main window do (a connector on the block list is refused).
''' </summary>
Public Class ChoixSite
    Inherits System.Windows.Forms.Form

    ''' <summary>Each site: its name, the word of the block list, its address.</summary>
    Friend Shared ReadOnly Sites As String(,) = {
        {"Decitre.fr", "decitre", "https://www.decitre.fr/"},
        {"Amazon.fr", "amazon", "https://www.amazon.fr/advanced-search/books"},
        {"LaLibrairie.com", "lalibrairie", "https://www.lalibrairie.com/"},
        {"FranceLoisirs.com", "franceloisirs", "https://www.franceloisirs.com/"}}

    Friend WithEvents ListeSites As ListBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Importer depuis Internet"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(300, 170)
        ListeSites = New ListBox() With {.Bounds = New Rectangle(12, 12, 276, 100)}
        For i As Integer = 0 To Sites.GetUpperBound(0)
            ListeSites.Items.Add(Sites(i, 0))
        Next
        ListeSites.SelectedIndex = 0
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(132, 128, 75, 28), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(213, 128, 75, 28), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ListeSites, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim i As Integer = ListeSites.SelectedIndex
        If i < 0 Then Exit Sub
        Dim accueil As Accueil = My.Forms.Accueil
        If accueil.CHAINE_CONNECTEUR.Contains(Sites(i, 1)) Then
            MsgBox("connecteur suspendu")
            Exit Sub
        End If
        Hide()
        accueil.FrmNAV.ADRESSE_A_LANCER = Sites(i, 2)
        accueil.FrmNAV.ShowDialog()
    End Sub
End Class
