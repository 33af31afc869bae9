' Stand-in for gaps of Mono's DataGridView in the main window's grid: its check-box cell shows a
' number (the records' 0 and 1) always unchecked, where .NET's shows a non-zero number checked; and a
' column header can't be dragged onto another (AllowUserToOrderColumns), so no column moves, and a
' column given a DisplayIndex leaves the others where they were. Here a number is shown as a check,
' a header pressed then released over another header takes that one's place, as .NET's drag does,
' without sorting, and the others move as .NET moves them: the grid then raises
' ColumnDisplayIndexChanged itself. The check
' box of a number is drawn here. And a right-click on one of several selected rows leaves them
' selected, as .NET's grid does, where Mono's, going on with the press, keeps the clicked cell alone.
' A sort asked while the grid has no rows is applied to its list, as .NET's grid applies it.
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
        ' A press on a header's edge resizes the column, and is no drag.
        If e.Button = MouseButtons.Left AndAlso cible.Type = DataGridViewHitTestType.ColumnHeader AndAlso MonnaieDataGridView.Cursor IsNot Cursors.SizeWE AndAlso
            MonnaieDataGridView.AllowUserToOrderColumns Then _colonneSaisie = MonnaieDataGridView.Columns(cible.ColumnIndex)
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
        If saisie Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
        Dim cible As DataGridView.HitTestInfo = MonnaieDataGridView.HitTest(e.X, e.Y)
        If cible.Type <> DataGridViewHitTestType.ColumnHeader OrElse cible.ColumnIndex = saisie.Index Then Return
        saisie.DisplayIndex = MonnaieDataGridView.Columns(cible.ColumnIndex).DisplayIndex
        ' Mono's grid draws its headers again only when told.
        MonnaieDataGridView.Invalidate()
    End Sub

    ' Mono's DisplayIndex setter moves no other column, as .NET's does: it sorts the columns on their
    ' DisplayIndex, the value given shared with another column, and numbers them again. The value
    ' given is found again here, the sort that Mono made being made with each value (the lowest, where
    ' two give the same order), and the columns are put as .NET puts them: that column at that place,
    ' the others in their order.
    Private _ordreColonnes As List(Of DataGridViewColumn)
    Private _placement As Boolean

    Private Function OrdreColonnes() As List(Of DataGridViewColumn)
        Return MonnaieDataGridView.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(c) c.DisplayIndex).ToList()
    End Function

    ' The order that Mono's setter gives when the column takes that value in the order before.
    Private Function TriMono(avant As List(Of DataGridViewColumn), colonne As DataGridViewColumn, valeur As Integer) As List(Of DataGridViewColumn)
        Dim liste As New List(Of DataGridViewColumn)(MonnaieDataGridView.Columns.Cast(Of DataGridViewColumn)())
        liste.Sort(Comparer(Of DataGridViewColumn).Create(Function(a, b) If(a Is colonne, valeur, avant.IndexOf(a)).CompareTo(If(b Is colonne, valeur, avant.IndexOf(b)))))
        Return liste
    End Function

    Private Sub GrilleMono_OrdreInitial(sender As Object, e As EventArgs) Handles MyBase.Load
        _ordreColonnes = OrdreColonnes()
    End Sub

    Private Sub GrilleMono_PlacerColonne(sender As Object, e As DataGridViewColumnEventArgs) Handles MonnaieDataGridView.ColumnDisplayIndexChanged
        If _placement Then Return
        Dim avant As List(Of DataGridViewColumn) = _ordreColonnes
        _ordreColonnes = OrdreColonnes()
        If avant Is Nothing OrElse avant.Count <> _ordreColonnes.Count Then Return
        Dim valeur As Integer = Enumerable.Range(0, avant.Count).Where(Function(k) TriMono(avant, e.Column, k).SequenceEqual(_ordreColonnes)).DefaultIfEmpty(-1).First()
        If valeur < 0 Then Return
        Dim ordre As List(Of DataGridViewColumn) = avant.Where(Function(c) c IsNot e.Column).ToList()
        ordre.Insert(valeur, e.Column)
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

    ' A sort asked of the grid while it has no rows is applied to its list, as .NET's grid does; Mono's
    ' leaves it, and the list is sorted at a later sort, under a new record being typed.
    Private Sub GrilleMono_TrierListeVide(sender As Object, e As AddingNewEventArgs) Handles MonnaieBindingSource.AddingNew
        Dim colonne As DataGridViewColumn = MonnaieDataGridView.SortedColumn
        Dim gestionnaire As CurrencyManager = CType(BindingContext(MonnaieBindingSource), CurrencyManager)
        Dim liste As IBindingList = TryCast(gestionnaire.List, IBindingList)
        If MonnaieDataGridView.RowCount > 0 OrElse colonne Is Nothing OrElse Not colonne.IsDataBound OrElse liste Is Nothing OrElse Not liste.SupportsSorting Then Return
        Dim sens As ListSortDirection = If(MonnaieDataGridView.SortOrder = SortOrder.Descending, ListSortDirection.Descending, ListSortDirection.Ascending)
        If liste.IsSorted AndAlso liste.SortProperty IsNot Nothing AndAlso liste.SortProperty.Name = colonne.DataPropertyName AndAlso liste.SortDirection = sens Then Return
        liste.ApplySort(gestionnaire.GetItemProperties()(colonne.DataPropertyName), sens)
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
