''' <summary>
''' Deletes a library other than the open one, after a confirmation: its Sequence row and its
''' records, as Proposition_Suppression_WelviviaDemo does.
''' </summary>
Public Class SupprimerCollection
    Inherits FenetreBibliotheque

    Public Sub New()
        MyBase.New("Supprimer une bibliothèque", True, Nothing)
    End Sub

    Private Sub SupprimerCollection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RemplirListe(Accueil.NOM_WELVIVIA_COURANTE)
    End Sub

    Protected Overrides Function Valider() As Boolean
        Dim nom As String = Choisie()
        If nom Is Nothing Then Return False
        If MsgBox("Supprimer la bibliothèque """ & nom & """ et toutes ses fiches ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Text) <> MsgBoxResult.Yes Then Return False
        Accueil.SequenceTableAdapter.DeleteWelvivia(nom)
        Accueil.MonnaieTableAdapter.DeleteCollection(nom)
        Accueil.maj_total()
        Return True
    End Function
End Class
