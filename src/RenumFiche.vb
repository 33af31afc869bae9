''' <summary>
''' A new number for the current record, refused when the library already uses it.
''' </summary>
Public Class RenumFiche
    Inherits FenetreBibliotheque

    Public Sub New()
        MyBase.New("Renuméroter la fiche", False, "Nouveau numéro :")
    End Sub

    Private Sub RenumFiche_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starts from the record's present number.
        TextSaisie.Text = Accueil.IDTextBox.Text
    End Sub

    Protected Overrides Function Valider() As Boolean
        Dim numero As Integer
        ' TryParse rejects text that is not an integer or that overflows, and numbers under 1 are
        ' refused: "0" and "-3" fail, "12" passes.
        If Not Integer.TryParse(Trim(TextSaisie.Text), numero) OrElse numero < 1 Then
            Refuser("Le numéro doit être un nombre entier positif.")
            Return False
        End If
        Dim bibliotheque As String = Accueil.NOM_WELVIVIA_COURANTE
        ' A null count is read as 0, that is, the number is free.
        If Accueil.MonnaieTableAdapter.CountNumero(numero, bibliotheque).GetValueOrDefault() > 0 Then
            Refuser("Le numéro " & numero & " est déjà utilisé dans cette bibliothèque.")
            Return False
        End If
        Accueil.SaveEnregistrement()
        Accueil.MonnaieTableAdapter.RenumeroterFiche(numero, bibliotheque, CInt(Accueil.IDTextBox.Text), Accueil.TextBoxParticularite.Text, bibliotheque)
        ' The sequence only rises: with MaxSeq 40, a new number 55 sets it to 55 and 12 leaves it
        ' alone; a null MaxSeq counts as 0.
        If numero > CInt(If(Accueil.SequenceTableAdapter.MaxSeq(bibliotheque), 0)) Then Accueil.SequenceTableAdapter.MettreAJourSequence(numero, bibliotheque)
        ' The grid is reloaded before navigating, so the record is found under its new number.
        Accueil.AfficherTout(False)
        Accueil.NaviguerVersFiche(numero)
        Return True
    End Function
End Class
