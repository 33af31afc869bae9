''' <summary>
''' Writing the covers to image files.
''' </summary>
Public Class GenererImages
    Inherits System.Windows.Forms.Form

End Class
