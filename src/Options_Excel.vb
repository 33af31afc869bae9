''' <summary>
''' The choice of the columns to export to a spreadsheet.
''' </summary>
Public Class Options_Excel
    Inherits System.Windows.Forms.Form

End Class
