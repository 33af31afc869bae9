''' <summary>
''' The program's name and version.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelVersion As Label

    ''' <summary>
    ''' Builds the whole dialog in code. The OK button's DialogResult closes the form when it is
    ''' opened with ShowDialog.
    ''' </summary>
    Public Sub New()
        Text = "À propos de Mes Livres"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(320, 130)
        Controls.Add(New Label() With {.Text = "Mes Livres", .Font = New Font("Microsoft Sans Serif", 14.0!, FontStyle.Bold), .Bounds = New Rectangle(12, 16, 296, 30), .TextAlign = ContentAlignment.MiddleCenter})
        ' The label starts empty and gets its text in AboutBox_Load.
        LabelVersion = New Label() With {.Bounds = New Rectangle(12, 52, 296, 20), .TextAlign = ContentAlignment.MiddleCenter}
        Dim ok As New Button() With {.Text = "OK", .Bounds = New Rectangle(122, 88, 75, 26), .DialogResult = DialogResult.OK}
        Controls.Add(LabelVersion)
        Controls.Add(ok)
        ' Setting AcceptButton lets the Enter key press OK.
        AcceptButton = ok
    End Sub

    Private Sub AboutBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' My.Forms.Accueil returns the default Accueil instance, which is created if none exists
        ' yet.
        LabelVersion.Text = "Version " & My.Forms.Accueil.VERSION_COURANTE
    End Sub
End Class
