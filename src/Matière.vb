''' <summary>
''' The list of genres.
''' </summary>
Public Class Matière
    Inherits System.Windows.Forms.Form

End Class
