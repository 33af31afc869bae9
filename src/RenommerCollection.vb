''' <summary>
''' Renaming a library.
''' </summary>
Public Class RenommerCollection
    Inherits System.Windows.Forms.Form

End Class
