''' <summary>
''' The notice of a new version.
''' </summary>
Public Class MiseAjour
    Inherits System.Windows.Forms.Form

End Class
