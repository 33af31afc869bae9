''' <summary>
''' The choice of the bookshop site to import from.
''' </summary>
Public Class ChoixSite
    Inherits System.Windows.Forms.Form

End Class
