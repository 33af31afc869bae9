''' <summary>
''' The offer of the Pro edition.
''' </summary>
Public Class VersionPro
    Inherits System.Windows.Forms.Form

End Class
