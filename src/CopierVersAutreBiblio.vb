''' <summary>
''' Moving records to another library.
''' </summary>
Public Class CopierVersAutreBiblio
    Inherits System.Windows.Forms.Form

End Class
