''' <summary>
''' The progress of an import from a spreadsheet: the line being read (Lb), the share done
''' (LabelPourcent) and its bar.
''' </summary>
Public Class ProgressionImport
    Inherits FenetreSecondaireMono

    Friend WithEvents Lb As Label
    Friend WithEvents LabelPourcent As Label
    Friend WithEvents ProgressBar1 As ProgressBar

    Public Sub New()
        Text = "Importation en cours"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        ClientSize = New Size(400, 110)
        Lb = New Label() With {.Bounds = New Rectangle(12, 12, 376, 20)}
        ProgressBar1 = New ProgressBar() With {.Bounds = New Rectangle(12, 40, 376, 22), .Minimum = 0, .Maximum = 100}
        LabelPourcent = New Label() With {.Bounds = New Rectangle(12, 72, 376, 20), .TextAlign = ContentAlignment.MiddleCenter}
        Controls.AddRange(New Control() {Lb, ProgressBar1, LabelPourcent})
    End Sub
End Class
