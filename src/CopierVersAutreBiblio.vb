''' <summary>
''' Moves the selected records (or the current one) to another library, where they take the next
''' numbers; the Sequence of both libraries follows.
''' </summary>
Public Class CopierVersAutreBiblio
    Inherits FenetreBibliotheque

    Public Sub New()
        ' The list is shown and no entry label is given, so the base hides the label and entry
        ' box: the window is the list of libraries with OK and Cancel.
        MyBase.New("Transférer vers une autre bibliothèque", True, Nothing)
    End Sub

    Private Sub CopierVersAutreBiblio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The current library is left out of the list, so records cannot be moved to the library
        ' they are already in.
        RemplirListe(Accueil.NOM_WELVIVIA_COURANTE)
    End Sub

    Protected Overrides Function Valider() As Boolean
        Dim cible As String = Choisie()
        If cible Is Nothing Then Return False
        Dim source As String = Accueil.NOM_WELVIVIA_COURANTE
        Dim grille As DataGridView = Accueil.MonnaieDataGridView
        ' Selected rows come first, then the current row alone, then nothing; with nothing, fiches
        ' is empty and Valider returns False, which keeps the window open.
        Dim lignes As IEnumerable(Of DataGridViewRow) = If(grille.SelectedRows.Count > 0, grille.SelectedRows.Cast(Of DataGridViewRow)(),
            If(grille.CurrentRow Is Nothing, Enumerable.Empty(Of DataGridViewRow)(), {grille.CurrentRow}))
        ' Sorting by old number keeps the order in the target: records 7, 3 and 12 moved to a
        ' library whose highest Seq is 20 become 21, 22 and 23.
        Dim fiches = lignes.Select(Function(r) New With {.Seq = CInt(r.Cells("Num").Value), .Titre = Convert.ToString(r.Cells("Titre").Value)}).OrderBy(Function(f) f.Seq).ToList()
        If fiches.Count = 0 Then Return False
        ' Pending edits of the current record are saved before the rows are renumbered in the
        ' database.
        Accueil.SaveEnregistrement()
        ' A library with no record gives no maximum, read as 0, so the first record moved there
        ' becomes 1.
        Dim numero As Integer = CInt(If(Accueil.SequenceTableAdapter.MaxSeq(cible), 0))
        For Each fiche In fiches
            numero += 1
            Accueil.MonnaieTableAdapter.RenumeroterFiche(numero, cible, fiche.Seq, fiche.Titre, source)
        Next
        ' The target's Sequence takes the last number given; the source's takes what ScalarQuery
        ' returns for it, or 0.
        Accueil.SequenceTableAdapter.MettreAJourSequence(numero, cible)
        Accueil.SequenceTableAdapter.MettreAJourSequence(CInt(If(Accueil.MonnaieTableAdapter.ScalarQuery(source), 0)), source)
        Accueil.AfficherTout(False)
        Accueil.maj_total()
        Return True
    End Function
End Class
