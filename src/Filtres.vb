''' <summary>
''' The multi-criteria search.
''' </summary>
Public Class Filtres
    Inherits System.Windows.Forms.Form

End Class
