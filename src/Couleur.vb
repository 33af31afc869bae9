''' <summary>
''' The list of ratings.
''' </summary>
Public Class Couleur
    Inherits System.Windows.Forms.Form

End Class
