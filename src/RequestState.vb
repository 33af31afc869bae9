''' <summary>
''' Holds one HttpWebRequest reference, which is Nothing until something assigns it.
''' </summary>
Public Class RequestState
    Public Request As System.Net.HttpWebRequest

    Public Sub New()
        Request = Nothing
    End Sub
End Class
