''' <summary>
''' The list of borrowers.
''' </summary>
Public Class Devises
    Inherits System.Windows.Forms.Form

End Class
