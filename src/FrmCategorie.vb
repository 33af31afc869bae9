''' <summary>
''' The list of publishers.
''' </summary>
Public Class FrmCategorie
    Inherits System.Windows.Forms.Form

End Class
