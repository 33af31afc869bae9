''' <summary>
''' The list of collections.
''' </summary>
Public Class FrmEtat
    Inherits System.Windows.Forms.Form

End Class
