''' <summary>
''' The small "work in progress" window that a repair or a compaction shows: the main window's
''' LAB1 and LAB2 texts.
''' </summary>
Public Class ReparationEnCours
    Inherits FenetreSecondaireMono

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label

    Public Sub New()
        Text = "Mes Livres"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        ClientSize = New Size(360, 80)
        Label1 = New Label() With {.Bounds = New Rectangle(12, 14, 336, 22), .TextAlign = ContentAlignment.MiddleCenter}
        Label2 = New Label() With {.Bounds = New Rectangle(12, 44, 336, 22), .TextAlign = ContentAlignment.MiddleCenter}
        Controls.Add(Label1)
        Controls.Add(Label2)
    End Sub

    Private Sub ReparationEnCours_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Text = My.Forms.Accueil.LAB1
        Label2.Text = My.Forms.Accueil.LAB2
    End Sub
End Class
