''' <summary>
''' The settings of a table print.
''' </summary>
Public Class Options_Impression
    Inherits System.Windows.Forms.Form

End Class
