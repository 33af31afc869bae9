''' <summary>
''' The list of authors.
''' </summary>
Public Class Pays
    Inherits System.Windows.Forms.Form

End Class
