''' <summary>
''' The offer of the full edition.
''' </summary>
Public Class Commander
    Inherits System.Windows.Forms.Form

End Class
