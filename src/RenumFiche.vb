''' <summary>
''' A new number for the current record.
''' </summary>
Public Class RenumFiche
    Inherits System.Windows.Forms.Form

End Class
