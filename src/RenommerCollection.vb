''' <summary>
''' Renames a library: its Sequence row and its records, as Renommer_Welvivia_Demo does.
''' </summary>
Public Class RenommerCollection
    Inherits FenetreBibliotheque

    Public Sub New()
        MyBase.New("Renommer une bibliothèque", True, "Nouveau nom :")
    End Sub

    Private Sub RenommerCollection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RemplirListe()
        ListeBibliotheques.SelectedItem = Accueil.NOM_WELVIVIA_COURANTE
        ' The entry starts empty, so a new name must always be typed.
        TextSaisie.Text = ""
    End Sub

    ''' <summary>
    ''' Checks run in order: a library must be chosen, then the name must be non-empty and not
    ''' already in use. Each failure returns False and changes nothing.
    ''' </summary>
    Protected Overrides Function Valider() As Boolean
        Dim ancien As String = Choisie()
        Dim nom As String = Trim(TextSaisie.Text)
        If ancien Is Nothing Then Return False
        If nom = "" OrElse Existe(nom) Then
            Refuser(If(nom = "", "Donnez le nouveau nom.", "La bibliothèque """ & nom & """ existe déjà."))
            Return False
        End If
        ' The current record is saved before the Sequence row and the records are renamed.
        Accueil.SaveEnregistrement()
        Accueil.SequenceTableAdapter.RenommerSequence(nom, "", ancien)
        Accueil.MonnaieTableAdapter.RenommerCollection(nom, ancien)
        ' When the renamed library is the open one, it is reopened under the new name so
        ' NOM_WELVIVIA_COURANTE follows.
        If ancien = Accueil.NOM_WELVIVIA_COURANTE Then Ouvrir(nom)
        Return True
    End Function
End Class
