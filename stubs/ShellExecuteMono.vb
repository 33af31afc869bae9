' Stand-in for shell32's ShellExecute, a Windows DLL that isn't here (its Declare made way for this):
' the file or address is opened with the system's handler, xdg-open. As the API, it doesn't throw:
' it returns a number above 32 once the handler has taken it, else the API's error code, 2 for a
' file that isn't there and 31 (SE_ERR_NOASSOC) when no handler takes it.
Imports System.ComponentModel

Partial Class Accueil

    Private Function ShellExecute(hwnd As Integer, lpOperation As String, lpFile As String, lpParameters As String, lpDirectory As String, nShowCmd As Integer) As Integer
        Const FICHIER_ABSENT As Integer = 2, SANS_ASSOCIATION As Integer = 31
        If String.IsNullOrEmpty(lpFile) Then Return FICHIER_ABSENT
        ' An address (mailto:, http:…) goes to its handler; a path must be there.
        Dim adresse As Boolean = lpFile Like "[A-Za-z]?*:*" AndAlso Not IO.Path.IsPathRooted(lpFile)
        If Not adresse AndAlso Not IO.File.Exists(lpFile) AndAlso Not IO.Directory.Exists(lpFile) Then Return FICHIER_ABSENT
        Dim demarrage As New ProcessStartInfo("xdg-open", """" & lpFile.Replace("""", "\""") & """") With {.UseShellExecute = False}
        If Not String.IsNullOrEmpty(lpDirectory) AndAlso IO.Directory.Exists(lpDirectory) Then demarrage.WorkingDirectory = lpDirectory
        Try
            Using gestionnaire As Process = Process.Start(demarrage)
                If gestionnaire.WaitForExit(5000) AndAlso gestionnaire.ExitCode <> 0 Then Return SANS_ASSOCIATION
            End Using
        Catch ex As Win32Exception
            Return SANS_ASSOCIATION
        End Try
        Return 42
    End Function
End Class
