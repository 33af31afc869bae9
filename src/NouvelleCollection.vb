''' <summary>
''' A new library: a name, refused when empty or already used; it is created and opened.
''' </summary>
Public Class NouvelleCollection
    Inherits FenetreBibliotheque

    Public Sub New()
        MyBase.New("Nouvelle bibliothèque", False, "Nom :")
    End Sub

    Private Sub NouvelleCollection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextSaisie.Text = ""
    End Sub

    Protected Overrides Function Valider() As Boolean
        Dim nom As String = Trim(TextSaisie.Text)
        If nom = "" Then
            Refuser("Donnez un nom à la bibliothèque.")
            Return False
        End If
        If Existe(nom) Then
            Refuser("La bibliothèque """ & nom & """ existe déjà.")
            Return False
        End If
        Accueil.SequenceTableAdapter.CreerNewCollection(0, nom, "")
        Ouvrir(nom)
        Return True
    End Function
End Class
