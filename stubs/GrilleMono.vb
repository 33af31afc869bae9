' Stand-in for gaps of Mono's DataGridView in the main window's grid: its check-box cell shows a
' number (the records' 0 and 1) always unchecked, where .NET's shows a non-zero number checked; and a
' column header can't be dragged onto another (AllowUserToOrderColumns), so no column moves, and a
' column given a DisplayIndex leaves the others where they were. Here a number is shown as a check,
' a header pressed then released over another header takes that one's place, as .NET's drag does,
' without sorting (none is dropped between the frozen columns and the others), and the others move as .NET moves them: the grid then raises
' ColumnDisplayIndexChanged itself. The check
' box of a number is drawn here. And a right-click on one of several selected rows leaves them
' selected, as .NET's grid does, where Mono's, going on with the press, keeps the clicked cell alone.
' A sort asked while the grid has no rows (at the start, or in an empty library) is applied to its
' list, as .NET's grid applies it.
Imports System.ComponentModel

Partial Class Accueil

    Private _colonneSaisie As DataGridViewColumn

    Private Sub GrilleMono_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles MonnaieDataGridView.CellPainting
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Not TypeOf MonnaieDataGridView.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then Return
        If Not (TypeOf e.Value Is Integer OrElse TypeOf e.Value Is Short OrElse TypeOf e.Value Is Long OrElse TypeOf e.Value Is Byte) Then Return
        e.PaintBackground(e.CellBounds, (e.State And DataGridViewElementStates.Selected) <> 0)
        Dim cote As Integer = 13
        Dim zone As New Rectangle(e.CellBounds.X + (e.CellBounds.Width - cote) \ 2, e.CellBounds.Y + (e.CellBounds.Height - cote) \ 2, cote, cote)
        ControlPaint.DrawCheckBox(e.Graphics, zone, If(CLng(e.Value) <> 0, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
        e.Handled = True
    End Sub

    Private Sub GrilleMono_MouseDown(sender As Object, e As MouseEventArgs) Handles MonnaieDataGridView.MouseDown
        _colonneSaisie = Nothing
        Dim cible As DataGridView.HitTestInfo = MonnaieDataGridView.HitTest(e.X, e.Y)
        If e.Button = MouseButtons.Left AndAlso cible.Type = DataGridViewHitTestType.ColumnHeader AndAlso MonnaieDataGridView.AllowUserToOrderColumns Then _colonneSaisie = MonnaieDataGridView.Columns(cible.ColumnIndex)
    End Sub

    ' Mono takes the release of a drag as a click on the header under it, which sorts on that column,
    ' before the release itself: that column doesn't sort then, as no drag sorts in .NET.
    Private _colonneNonTriee As DataGridViewColumn

    Private Sub GrilleMono_ClicDeDepot(sender As Object, e As MouseEventArgs) Handles MonnaieDataGridView.MouseClick
        Dim cible As DataGridView.HitTestInfo = MonnaieDataGridView.HitTest(e.X, e.Y)
        If _colonneSaisie Is Nothing OrElse e.Button <> MouseButtons.Left OrElse cible.Type <> DataGridViewHitTestType.ColumnHeader OrElse cible.ColumnIndex = _colonneSaisie.Index OrElse
            MonnaieDataGridView.Columns(cible.ColumnIndex).SortMode <> DataGridViewColumnSortMode.Automatic Then Return
        _colonneNonTriee = MonnaieDataGridView.Columns(cible.ColumnIndex)
        _colonneNonTriee.SortMode = DataGridViewColumnSortMode.Programmatic
    End Sub

    Private Sub GrilleMono_MouseUp(sender As Object, e As MouseEventArgs) Handles MonnaieDataGridView.MouseUp
        Dim saisie As DataGridViewColumn = _colonneSaisie
        _colonneSaisie = Nothing
        If _colonneNonTriee IsNot Nothing Then _colonneNonTriee.SortMode = DataGridViewColumnSortMode.Automatic
        _colonneNonTriee = Nothing
        ' A press on a header's edge resizes the column (Mono's grid says so until its own release), and is no drag.
        Dim redimensionnement As Boolean = CBool(GetType(DataGridView).GetField("column_resize_active", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(MonnaieDataGridView))
        If saisie Is Nothing OrElse e.Button <> MouseButtons.Left OrElse redimensionnement Then Return
        Dim cible As DataGridView.HitTestInfo = MonnaieDataGridView.HitTest(e.X, e.Y)
        ' The frozen columns and the others are two groups, and no column is dropped from one to the other, as in .NET.
        If cible.Type <> DataGridViewHitTestType.ColumnHeader OrElse cible.ColumnIndex = saisie.Index OrElse MonnaieDataGridView.Columns(cible.ColumnIndex).Frozen <> saisie.Frozen Then Return
        saisie.DisplayIndex = MonnaieDataGridView.Columns(cible.ColumnIndex).DisplayIndex
        ' Mono's grid draws its headers again only when told.
        MonnaieDataGridView.Invalidate()
    End Sub

    ' Mono's DisplayIndex setter moves no other column, as .NET's does: it sorts the columns on their
    ' DisplayIndex, the value given shared with another column, and numbers them again. The columns'
    ' list hands that sort its array here, the value given still held, and it is kept; the columns
    ' are then put as .NET puts them: that column at that place, the others in their order.
    Private _ordreColonnes As List(Of DataGridViewColumn)
    Private _placement As Boolean
    Private ReadOnly _indexDonnes As New Dictionary(Of DataGridViewColumn, Integer)

    Private Class ListeColonnesMono
        Inherits ArrayList

        Private ReadOnly _accueil As Accueil

        Public Sub New(accueil As Accueil, colonnes As ICollection)
            MyBase.New(colonnes)
            _accueil = accueil
        End Sub

        ' Called by Mono's sort of the columns, before it numbers them again.
        Public Overrides Function ToArray(type As Type) As Array
            For Each colonne As DataGridViewColumn In Me
                _accueil._indexDonnes(colonne) = colonne.DisplayIndex
            Next
            Return MyBase.ToArray(type)
        End Function
    End Class

    Private Function OrdreColonnes() As List(Of DataGridViewColumn)
        Return MonnaieDataGridView.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).ToList()
    End Function

    Private Sub GrilleMono_OrdreInitial(sender As Object, e As EventArgs) Handles MyBase.Load
        _ordreColonnes = OrdreColonnes()
        Dim liste As Reflection.FieldInfo = GetType(BaseCollection).GetField("list", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        liste.SetValue(MonnaieDataGridView.Columns, New ListeColonnesMono(Me, CType(liste.GetValue(MonnaieDataGridView.Columns), ICollection)))
    End Sub

    Private Sub GrilleMono_PlacerColonne(sender As Object, e As DataGridViewColumnEventArgs) Handles MonnaieDataGridView.ColumnDisplayIndexChanged
        If _placement Then Return
        Dim avant As List(Of DataGridViewColumn) = _ordreColonnes
        _ordreColonnes = OrdreColonnes()
        Dim valeur As Integer
        If avant Is Nothing OrElse avant.Count <> _ordreColonnes.Count OrElse Not _indexDonnes.TryGetValue(e.Column, valeur) Then Return
        Dim ordre As List(Of DataGridViewColumn) = avant.Where(Function(c) c IsNot e.Column).ToList()
        ordre.Insert(Math.Min(valeur, ordre.Count), e.Column)
        If ordre.SequenceEqual(_ordreColonnes) Then Return
        ' Each column numbered, then Mono's sorted list made again, without ties.
        Dim interne As Reflection.PropertyInfo = GetType(DataGridViewColumn).GetProperty("DisplayIndexInternal", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        For i As Integer = 0 To ordre.Count - 1
            interne.SetValue(ordre(i), i)
        Next
        GetType(DataGridViewColumnCollection).GetMethod("RegenerateSortedList", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(MonnaieDataGridView.Columns, Nothing)
        _ordreColonnes = ordre
        ' Told again, as the grid tells it, for those who read the order (the program saves it).
        _placement = True
        Try
            GetType(DataGridView).GetMethod("OnColumnDisplayIndexChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(MonnaieDataGridView, {e})
        Finally
            _placement = False
        End Try
        MonnaieDataGridView.Invalidate()
    End Sub

    ' A sort asked of the grid while it has no rows (at the start, before the grid is bound, or in an
    ' empty library) is applied to its list, as .NET's grid applies it; Mono's keeps the column without
    ' sorting the list or showing the glyph. It is applied before the grid makes its rows, and before
    ' a new record is added (the list would be sorted at a later sort, under the record being typed).
    Private Sub GrilleMono_TrierListeVide(sender As Object, e As AddingNewEventArgs) Handles MonnaieBindingSource.AddingNew
        If MonnaieDataGridView.RowCount = 0 Then AppliquerTriEnAttente()
    End Sub

    Private Sub GrilleMono_TrierAvantLignes(sender As Object, e As EventArgs) Handles MonnaieDataGridView.HandleCreated
        AppliquerTriEnAttente()
    End Sub

    Private Sub AppliquerTriEnAttente()
        Dim colonne As DataGridViewColumn = MonnaieDataGridView.SortedColumn
        Dim liste As IBindingList = MonnaieBindingSource
        If colonne Is Nothing OrElse colonne.HeaderCell.SortGlyphDirection <> SortOrder.None OrElse Not liste.SupportsSorting Then Return
        ' The list's field of the column (the column itself is bound only once the grid has rows).
        Dim champ As PropertyDescriptor = MonnaieBindingSource.GetItemProperties(Nothing).Find(colonne.DataPropertyName, False)
        If champ Is Nothing Then Return
        Dim sens As ListSortDirection = If(MonnaieDataGridView.SortOrder = SortOrder.Descending, ListSortDirection.Descending, ListSortDirection.Ascending)
        If Not liste.IsSorted OrElse liste.SortProperty Is Nothing OrElse liste.SortProperty.Name <> champ.Name OrElse liste.SortDirection <> sens Then liste.ApplySort(champ, sens)
        colonne.HeaderCell.SortGlyphDirection = MonnaieDataGridView.SortOrder
    End Sub

    ' The rows selected when a right-click on one of them began, kept selected while the grid handles the press.
    Private _lignesDuClicDroit As List(Of DataGridViewRow)
    Private _restauration As Boolean

    Private Sub GrilleMono_ClicDroit(sender As Object, e As MouseEventArgs) Handles MonnaieDataGridView.MouseDown
        _lignesDuClicDroit = Nothing
        If e.Button <> MouseButtons.Right Then Return
        Dim cible As DataGridView.HitTestInfo = MonnaieDataGridView.HitTest(e.X, e.Y)
        Dim lignes As List(Of DataGridViewRow) = MonnaieDataGridView.SelectedCells.Cast(Of DataGridViewCell)().Select(Function(c) c.OwningRow).Distinct().ToList()
        If cible.RowIndex < 0 OrElse lignes.Count < 2 OrElse Not lignes.Any(Function(l) l.Index = cible.RowIndex) Then Return
        _lignesDuClicDroit = lignes
        ' Once Mono's grid is done with the press.
        MonnaieDataGridView.BeginInvoke(New MethodInvoker(Sub()
                                                              RemettreLignes()
                                                              _lignesDuClicDroit = Nothing
                                                          End Sub))
    End Sub

    Private Sub GrilleMono_SelectionChanged(sender As Object, e As EventArgs) Handles MonnaieDataGridView.SelectionChanged
        If _lignesDuClicDroit IsNot Nothing AndAlso Not _restauration Then RemettreLignes()
    End Sub

    Private Sub RemettreLignes()
        If _lignesDuClicDroit Is Nothing Then Return
        _restauration = True
        Try
            For Each ligne As DataGridViewRow In _lignesDuClicDroit
                If ligne.Index >= 0 Then ligne.Selected = True
            Next
        Finally
            _restauration = False
        End Try
    End Sub
End Class
