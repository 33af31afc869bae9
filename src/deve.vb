''' <summary>
''' The unlock request.
''' </summary>
Public Class deve
    Inherits System.Windows.Forms.Form

End Class
