' Stand-in for the image side of the clipboard, which Mono's Windows Forms doesn't keep: after
' SetImage, ContainsImage says True but GetImage gives Nothing, even in the same process. My.Computer's
' Clipboard is this class here: the image is put on the system clipboard as before, and a copy kept,
' which GetImage gives while the clipboard still holds an image (until another program or Clear
' takes it).
Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly _pressePapiers As New PressePapiersMono()

        Public Shadows ReadOnly Property Clipboard As PressePapiersMono
            Get
                Return _pressePapiers
            End Get
        End Property
    End Class
End Namespace

Public Class PressePapiersMono
    Private Shared _image As Image

    Public Function ContainsImage() As Boolean
        Return System.Windows.Forms.Clipboard.ContainsImage()
    End Function

    Public Function GetImage() As Image
        Dim image As Image = System.Windows.Forms.Clipboard.GetImage()
        If image Is Nothing AndAlso _image IsNot Nothing AndAlso ContainsImage() Then image = New Bitmap(_image)
        Return image
    End Function

    Public Sub SetImage(image As Image)
        System.Windows.Forms.Clipboard.SetImage(image)
        _image = New Bitmap(image)
    End Sub
End Class
