' Shows a splash screen while the home form initializes, then opens that form modally.
Partial Public Class Accueil

    Public Shared Sub Main()
        Dim formToObtain = New Accueil()
        SplashScreen2.Show()
        ' Processes pending messages so the splash screen paints before the blocking
        ' initialization starts.
        Application.DoEvents()
        My.Forms.Accueil.init_accueil_load()
        SplashScreen2.Close()
        My.Forms.Accueil.ShowDialog()

    End Sub

End Class
