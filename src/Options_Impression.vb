''' <summary>
''' The settings of a table print: the title (setting TIT), portrait or landscape, the font size
''' (TAILLE_POLICE); then the print or its preview, as TABLEUR_IMP says.
''' </summary>
Public Class Options_Impression
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextTitre As TextBox
    Friend WithEvents RadioPortrait, RadioPaysage As RadioButton
    Friend WithEvents TaillePolice As NumericUpDown
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Impression du tableau"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(380, 170)
        Controls.Add(New Label() With {.Text = "Titre :", .Bounds = New Rectangle(12, 16, 100, 20)})
        TextTitre = New TextBox() With {.Bounds = New Rectangle(120, 12, 248, 22)}
        RadioPortrait = New RadioButton() With {.Text = "Portrait", .Bounds = New Rectangle(120, 44, 100, 22)}
        ' Landscape is the default. Only RadioPaysage.Checked is passed on, so False means
        ' portrait.
        RadioPaysage = New RadioButton() With {.Text = "Paysage", .Bounds = New Rectangle(230, 44, 100, 22), .Checked = True}
        Controls.Add(New Label() With {.Text = "Taille de police :", .Bounds = New Rectangle(12, 80, 104, 20)})
        ' Font size goes from 5 to 20 and is 8 by default.
        TaillePolice = New NumericUpDown() With {.Bounds = New Rectangle(120, 76, 60, 22), .Minimum = 5, .Maximum = 20, .Value = 8}
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(212, 130, 75, 26), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(293, 130, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {TextTitre, RadioPortrait, RadioPaysage, TaillePolice, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub Options_Impression_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim accueil As Accueil = My.Forms.Accueil
        ' TABLEUR_IMP "Aperçu" selects the preview, and any other value selects the print, in both
        ' the title and ButtonOK_Click.
        Text = If(accueil.TABLEUR_IMP = "Aperçu", "Aperçu du tableau", "Impression du tableau")
        ' The title saved under RxField/ListItem/TIT, or the current library's name when none has
        ' been saved yet.
        TextTitre.Text = GetSetting("RxField", "ListItem", "TIT", accueil.NOM_WELVIVIA_COURANTE)
        ' TAILLE_POLICE is copied only when it lies in 5–20, because setting a NumericUpDown Value
        ' out of range throws; otherwise the default of 8 stays.
        If accueil.TAILLE_POLICE >= TaillePolice.Minimum AndAlso accueil.TAILLE_POLICE <= TaillePolice.Maximum Then TaillePolice.Value = accueil.TAILLE_POLICE
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim accueil As Accueil = My.Forms.Accueil
        SaveSetting("RxField", "ListItem", "TIT", TextTitre.Text)
        ' Stored back, so the next opening starts from this size.
        accueil.TAILLE_POLICE = CInt(TaillePolice.Value)
        Hide()
        If accueil.TABLEUR_IMP = "Aperçu" Then
            accueil.ApercuAvantImpression(RadioPaysage.Checked)
        Else
            accueil.ImpressionTableau(RadioPaysage.Checked)
        End If
    End Sub
End Class
