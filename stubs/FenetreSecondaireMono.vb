' Stand-in for a gap of Mono's Windows Forms: while a modal window is up (here the main window,
' shown with ShowDialog), a window shown beside it with Show opens under it, can't be brought in
' front of it, and its Close is ignored (Mono closes no other window while a modal one is active).
' The program's windows shown that way (the cover summary, the progress windows) derive from this
' form: the modal window is made its owner, so it shows above it as it would on Windows, and its
' Close does what Form.Close does when Mono would ignore it.
Public Class FenetreSecondaireMono
    Inherits Form

    Private Sub FenetreSecondaireMono_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim modale As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot Me AndAlso f.Modal AndAlso f.Visible)
        If Owner Is Nothing AndAlso modale IsNot Nothing Then Owner = modale
    End Sub

    Public Shadows Sub Close()
        Dim active As Form = ActiveForm
        If active Is Nothing OrElse active Is Me OrElse Not active.Modal Then
            MyBase.Close()
            Return
        End If
        Dim fermeture As New FormClosingEventArgs(CloseReason.UserClosing, False)
        OnFormClosing(fermeture)
        If fermeture.Cancel Then Return
        OnFormClosed(New FormClosedEventArgs(CloseReason.UserClosing))
        Dispose()
    End Sub
End Class
