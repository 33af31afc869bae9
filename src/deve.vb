''' <summary>
''' The unlock request: the copy's identification code (AC) and the unlock code typed (AR), which
''' the main window checks on its next activation; a button sends the request to the publisher.
''' </summary>
Public Class deve
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextIdentification As TextBox
    Friend WithEvents TextCode As TextBox
    Friend WithEvents ButtonDemander As Button
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Déverrouillage"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(400, 150)
        Controls.Add(New Label() With {.Text = "Code d'identification :", .Bounds = New Rectangle(12, 16, 150, 20)})
        ' Read-only, because it only shows the stored identification code, which OK then copies to
        ' AC.
        TextIdentification = New TextBox() With {.Bounds = New Rectangle(170, 12, 218, 22), .ReadOnly = True}
        Controls.Add(New Label() With {.Text = "Code de déverrouillage :", .Bounds = New Rectangle(12, 50, 150, 20)})
        TextCode = New TextBox() With {.Bounds = New Rectangle(170, 46, 218, 22)}
        ButtonDemander = New Button() With {.Text = "Demander le code", .Bounds = New Rectangle(12, 108, 140, 28)}
        ' ButtonOK's DialogResult closes the dialog after its Click handler runs, and AcceptButton
        ' routes Enter through the same click.
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(232, 110, 75, 26), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(313, 110, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {TextIdentification, TextCode, ButtonDemander, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub deve_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' GetSetting reads the VB application-settings registry area and gives "0" when the key is
        ' absent. TextCode is cleared on each load, so an earlier entry is not shown again.
        TextIdentification.Text = GetSetting("RxField", "ListItem", "VDS", "0")
        TextCode.Text = ""
    End Sub

    Private Sub ButtonDemander_Click(sender As Object, e As EventArgs) Handles ButtonDemander.Click
        My.Forms.Accueil.ContacterAuteur()
    End Sub

    ''' <summary>
    ''' Only OK, by click or Enter, writes AC and AR; Cancel or Escape leaves the main window's
    ''' values as they were. Trim removes only leading and trailing spaces from the typed code.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim accueil As Accueil = My.Forms.Accueil
        accueil.AC = TextIdentification.Text
        accueil.AR = Trim(TextCode.Text)
    End Sub
End Class
