''' <summary>
''' The printing of record sheets.
''' </summary>
Public Class Impression
    Inherits System.Windows.Forms.Form

End Class
