' Stand-in for what Mono's Windows Forms leaves out of a window's activation: when a dialog closes
' or another window of the program is left, Mono makes the main window the active one again
' (Form.ActiveForm) but raises its Activated event only the first time, where Windows raises it each
' time. On each idle pass the active window is compared with the last one that was not Nothing:
' when the main window is back after another window of the program, its Activated is raised. An
' Activated that Mono raises itself counts as seen, so none is raised twice.
Partial Class Accueil

    Private _derniereFenetreActive As Form

    Private Sub ActivationMono_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler Application.Idle, AddressOf ActivationMono_Idle
    End Sub

    Private Sub ActivationMono_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler Application.Idle, AddressOf ActivationMono_Idle
    End Sub

    Private Sub ActivationMono_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        _derniereFenetreActive = Me
    End Sub

    Private Sub ActivationMono_Idle(sender As Object, e As EventArgs)
        Dim active As Form = Form.ActiveForm
        If active Is Nothing OrElse active Is _derniereFenetreActive Then Return
        Dim retour As Boolean = active Is Me AndAlso _derniereFenetreActive IsNot Nothing
        _derniereFenetreActive = active
        If retour Then OnActivated(EventArgs.Empty)
    End Sub
End Class
