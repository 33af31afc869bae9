''' <summary>
''' Open a library. AppelTextBoxWelviviaCourante is set when the call comes from the library name
''' box of the main window: the window then opens under the box.
''' </summary>
Public Class OuvrirCollection
    Inherits FenetreBibliotheque

    Public AppelTextBoxWelviviaCourante As Boolean

    Public Sub New()
        MyBase.New("Ouvrir une bibliothèque", True, Nothing)
    End Sub

    Private Sub OuvrirCollection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RemplirListe()
        ListeBibliotheques.SelectedItem = Accueil.NOM_WELVIVIA_COURANTE
        If AppelTextBoxWelviviaCourante Then
            AppelTextBoxWelviviaCourante = False
            Dim boite As TextBox = Accueil.TextBoxWelviviaCourante
            StartPosition = FormStartPosition.Manual
            Location = boite.PointToScreen(New Point(0, boite.Height))
        End If
    End Sub

    Private Sub ListeBibliotheques_DoubleClick(sender As Object, e As EventArgs) Handles ListeBibliotheques.DoubleClick
        ButtonOK.PerformClick()
    End Sub

    Protected Overrides Function Valider() As Boolean
        If Choisie() Is Nothing Then Return False
        Ouvrir(Choisie())
        Return True
    End Function
End Class
