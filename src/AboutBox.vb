''' <summary>
''' The program's name and version.
''' </summary>
Public Class AboutBox
    Inherits System.Windows.Forms.Form

End Class
