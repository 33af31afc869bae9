''' <summary>
''' Lending the current book: the borrower, picked from the borrowers' list or typed, and the date,
''' today by default. OK fills the main window's borrower, loan date and loaned box and saves the
''' record; the return path of the main window undoes it.
''' </summary>
Public Class Preter
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboEmprunteur As ComboBox
    Friend WithEvents DateEmprunt As DateTimePicker
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Prêter le livre"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 130)
        Controls.Add(New Label() With {.Text = "Prêté à :", .Bounds = New Rectangle(12, 16, 90, 20)})
        ComboEmprunteur = New ComboBox() With {.Bounds = New Rectangle(110, 12, 236, 22), .DropDownStyle = ComboBoxStyle.DropDown}
        Controls.Add(New Label() With {.Text = "Le :", .Bounds = New Rectangle(12, 50, 90, 20)})
        DateEmprunt = New DateTimePicker() With {.Bounds = New Rectangle(110, 46, 236, 22), .Format = DateTimePickerFormat.Short}
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(190, 90, 75, 26)}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(271, 90, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ComboEmprunteur, DateEmprunt, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub Preter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboEmprunteur.Items.Clear()
        For Each ligne As DataRow In My.Forms.Accueil.MonnaieDBDataSet.Devises.Rows
            ComboEmprunteur.Items.Add(ligne("Devises").ToString())
        Next
        ComboEmprunteur.Text = ""
        DateEmprunt.Value = Date.Today
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        If Trim(ComboEmprunteur.Text) = "" Then
            MsgBox("Indiquez à qui le livre est prêté.", MsgBoxStyle.Information, "Prêter le livre")
            Exit Sub
        End If
        Dim accueil As Accueil = My.Forms.Accueil
        accueil.DevisesComboBox.Text = Trim(ComboEmprunteur.Text)
        accueil.TextBoxDatePret.Text = DateEmprunt.Value.ToShortDateString()
        accueil.CheckBoxPrétéCaché.CheckState = CheckState.Checked
        accueil.CheckBoxPrétéCaché.Checked = True
        accueil.SaveEnregistrement()
        ' Set here, once the entry is valid: under Mono a button's DialogResult closes the window before its Click runs.
        DialogResult = DialogResult.OK
    End Sub
End Class
