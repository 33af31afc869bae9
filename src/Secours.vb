''' <summary>
''' The window the start shows when the database can't be read.
''' </summary>
Public Class Secours
    Inherits System.Windows.Forms.Form

End Class
