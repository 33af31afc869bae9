''' <summary>
''' Deleting a library.
''' </summary>
Public Class SupprimerCollection
    Inherits System.Windows.Forms.Form

End Class
