''' <summary>
''' A new library.
''' </summary>
Public Class NouvelleCollection
    Inherits System.Windows.Forms.Form

End Class
