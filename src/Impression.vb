''' <summary>
''' The printing of record sheets: the current record or all the records of the grid, printed or
''' previewed.
''' </summary>
Public Class Impression
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both radio buttons share the form as container, so they are exclusive. "La fiche courante"
    ''' is checked by default.
    ''' </summary>
    Friend WithEvents RadioCourante, RadioToutes As RadioButton
    Friend WithEvents ButtonImprimer As Button
    Friend WithEvents ButtonApercu As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Impression des fiches"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(340, 120)
        RadioCourante = New RadioButton() With {.Text = "La fiche courante", .Bounds = New Rectangle(12, 12, 300, 22), .Checked = True}
        RadioToutes = New RadioButton() With {.Text = "Toutes les fiches de la liste", .Bounds = New Rectangle(12, 38, 300, 22)}
        ' Imprimer and Aperçu both carry DialogResult OK, so either one closes a modal dialog as
        ' OK after its handler runs.
        ButtonImprimer = New Button() With {.Text = "Imprimer", .Bounds = New Rectangle(12, 80, 90, 28), .DialogResult = DialogResult.OK}
        ButtonApercu = New Button() With {.Text = "Aperçu", .Bounds = New Rectangle(108, 80, 90, 28), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(252, 80, 75, 28), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {RadioCourante, RadioToutes, ButtonImprimer, ButtonApercu, ButtonAnnuler})
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub ButtonImprimer_Click(sender As Object, e As EventArgs) Handles ButtonImprimer.Click
        ' The dialog is hidden before the main window prints or previews, so it is off screen
        ' during that work.
        Hide()
        ' The current-record choice calls the single-sheet routine. Otherwise the multiple routine
        ' is called for the records of the list.
        If RadioCourante.Checked Then My.Forms.Accueil.ImpressionUnitaire() Else My.Forms.Accueil.ImpressionMultiple()
    End Sub

    Private Sub ButtonApercu_Click(sender As Object, e As EventArgs) Handles ButtonApercu.Click
        Hide()
        If RadioCourante.Checked Then My.Forms.Accueil.AperçuUnitaire() Else My.Forms.Accueil.AperçuMultiple()
    End Sub
End Class
