''' <summary>
''' A search by ISBN; reached from no control.
''' </summary>
Public Class RechercheISBN
    Inherits System.Windows.Forms.Form

End Class
