''' <summary>
''' The covers of the records the grid shows, one line each or in a mosaic.
''' </summary>
Public Class Recap
    Inherits System.Windows.Forms.Form

    Friend WithEvents ButtonPlus As Button
    Friend WithEvents ButtonMoins As Button

    Public Sub New()
        ButtonPlus = New Button() With {.Text = "+", .Bounds = New Rectangle(4, 4, 30, 24)}
        ButtonMoins = New Button() With {.Text = "-", .Bounds = New Rectangle(38, 4, 30, 24)}
        Controls.Add(ButtonPlus)
        Controls.Add(ButtonMoins)
    End Sub
End Class
