''' <summary>
''' Numbering the library's records again.
''' </summary>
Public Class Renumerotation
    Inherits System.Windows.Forms.Form

End Class
