''' <summary>
''' The simple search.
''' </summary>
Public Class FiltreSimples
    Inherits System.Windows.Forms.Form

End Class
