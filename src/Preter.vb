''' <summary>
''' Lending the current book.
''' </summary>
Public Class Preter
    Inherits System.Windows.Forms.Form

End Class
