''' <summary>
''' The splash window: the program's name and version, shown while the start prepares the main
''' window.
''' </summary>
Public Class SplashScreen2
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelTitre As Label
    Friend WithEvents LabelVersion As Label

    ''' <summary>
    ''' Borderless, centred and kept off the taskbar; both labels span the full 420-pixel client
    ''' width with centred text, so the title and version line stay centred whatever their length.
    ''' </summary>
    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        BackColor = Color.White
        ClientSize = New Size(420, 160)
        LabelTitre = New Label() With {.Text = "Mes Livres", .Font = New Font("Microsoft Sans Serif", 20.0!, FontStyle.Bold),
                                       .AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter, .Bounds = New Rectangle(0, 30, 420, 50)}
        LabelVersion = New Label() With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleCenter, .Bounds = New Rectangle(0, 90, 420, 30)}
        Controls.Add(LabelTitre)
        Controls.Add(LabelVersion)
    End Sub

    ''' <summary>
    ''' The version is read through My.Forms.Accueil at load time, so showing the splash creates the
    ''' default main-window instance if none exists yet. Until then LabelVersion is empty.
    ''' </summary>
    Private Sub SplashScreen2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelVersion.Text = "Version " & My.Forms.Accueil.VERSION_COURANTE & " - Chargement en cours..."
    End Sub
End Class
