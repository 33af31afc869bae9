' Stand-in for what Mono's Windows Forms leaves out of ContainerControl.Validate() and of
' BindingSource: Validate is "not yet implemented" there; EndEdit does not pull the bound controls'
' values into the current row as .NET's CurrencyManager does; AddNew does not make the new row the
' current one; the grid loses step with the list. The program always calls Validate just before
' EndEdit, so this Validate does both: the active control's Validating and Validated events, then
' every field of the window written to its row. BindingSourceMono, the records' binding source,
' keeps the current row, the fields and the grid in step.
Imports System.ComponentModel
Imports System.Reflection

Partial Class Accueil

    Public Shadows Function Validate() As Boolean
        Dim c As Control = ActiveControl
        While TypeOf c Is ContainerControl AndAlso CType(c, ContainerControl).ActiveControl IsNot Nothing
            c = CType(c, ContainerControl).ActiveControl
        End While
        If c IsNot Nothing Then
            Dim annulation As New CancelEventArgs()
            GetType(Control).GetMethod("OnValidating", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {annulation})
            If annulation.Cancel Then Return False
            GetType(Control).GetMethod("OnValidated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {EventArgs.Empty})
        End If
        SupprimerLignesRetirees()
        Dim source As BindingSourceMono = CType(MonnaieBindingSource, BindingSourceMono)
        If source.Position >= 0 AndAlso source.Position < source.Count Then source.EcrireChamps(TryCast(source.Current, DataRowView))
        Return True
    End Function

    ' Mono's grid drops a row that the program removes from it (Rows.Remove) without deleting its
    ' record, as .NET's does: those records are deleted before the save. The grid showed the list in
    ' order, so the n-th row left is the n-th record not yet removed.
    Private ReadOnly _indicesRetires As New List(Of Integer)

    Private Sub MonnaieDataGridView_LignesRetirees(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles MonnaieDataGridView.RowsRemoved
        If _drapeauAvantRemaniement.Count > 0 Then Return
        For n As Integer = 0 To e.RowCount - 1
            Dim rang As Integer = e.RowIndex
            Dim index As Integer = 0
            While index < MonnaieBindingSource.Count
                If Not _indicesRetires.Contains(index) Then
                    If rang = 0 Then Exit While
                    rang -= 1
                End If
                index += 1
            End While
            If index < MonnaieBindingSource.Count Then _indicesRetires.Add(index)
        Next
    End Sub

    Private Sub SupprimerLignesRetirees()
        If _indicesRetires.Count = 0 Then Return
        Dim aSupprimer As List(Of DataRowView) = _indicesRetires.Where(Function(i) i < MonnaieBindingSource.Count).Select(Function(i) CType(MonnaieBindingSource(i), DataRowView)).ToList()
        _indicesRetires.Clear()
        Remaniement(True)
        Try
            ' When a row is left, the first one left is the first of the list once the others are deleted.
            MonnaieBindingSource.Position = If(aSupprimer.Count < MonnaieBindingSource.Count, 0, -1)
            MonnaieBindingSource.RaiseListChangedEvents = False
            For Each v As DataRowView In aSupprimer
                v.Delete()
            Next
        Finally
            MonnaieBindingSource.RaiseListChangedEvents = True
            MonnaieBindingSource.ResetBindings(False)
            Remaniement(False)
        End Try
    End Sub

    ' The grid leaves its current row (which saves it) before a new row is added. While the list is
    ' rebuilt under the grid (a row added, a sort, a save), Mono's grid leaves rows that .NET's keeps:
    ' leaving a row then saves nothing, as FLAG_SUP_ADD asks.
    Private _drapeauAvantRemaniement As New Stack(Of Boolean)

    Private Sub QuitterLigneAvantAjout(sender As Object, e As AddingNewEventArgs) Handles MonnaieBindingSource.AddingNew
        MonnaieDataGridView.CurrentCell = Nothing
    End Sub

    Private Sub ValidationMono_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CType(MonnaieBindingSource, BindingSourceMono).MontrerCourante()
    End Sub

    Private Sub Accueil_Remaniement(sender As Object, e As EventArgs) Handles MyBase.Load
        RemoveHandler CType(MonnaieBindingSource, BindingSourceMono).Remaniement, AddressOf Remaniement
        AddHandler CType(MonnaieBindingSource, BindingSourceMono).Remaniement, AddressOf Remaniement
    End Sub

    Private Sub Remaniement(debut As Boolean)
        If debut Then
            _drapeauAvantRemaniement.Push(FLAG_SUP_ADD)
            FLAG_SUP_ADD = True
        ElseIf _drapeauAvantRemaniement.Count > 0 Then
            FLAG_SUP_ADD = _drapeauAvantRemaniement.Pop()
        End If
    End Sub

End Class

''' <summary>
''' A BindingSource whose AddNew gives a new row that the grid shows and that is the current one, as
''' .NET's does. An empty field
''' is shown as .NET shows it: Mono can't put DBNull into a check box or a picture and throws, so each
''' binding formats, and a value it can't show puts the property's default (unchecked, no image).
''' </summary>
Public Class BindingSourceMono
    Inherits BindingSource

    ''' <summary>How each binding of the records was made to write its field.</summary>
    Friend Shared ReadOnly ModesEcriture As New Dictionary(Of Binding, DataSourceUpdateMode)
    ''' <summary>
    ''' The fields that the user or the program changed since their binding last showed the row's
    ''' value, as .NET's bindings know them from their property's change event; the value each
    ''' showed then (Mono's setters leave out change events that .NET's raise: Checked raises no
    ''' CheckStateChanged, an emptied list box's text no SelectedValueChanged); and the bindings
    ''' showing a value now, whose change events don't count.
    ''' </summary>
    Private ReadOnly _modifies As New HashSet(Of Binding)
    Private ReadOnly _montrees As New Dictionary(Of Binding, Object)
    ''' <summary>The bindings whose property has no change event: as in .NET, always written.</summary>
    Private ReadOnly _sansEvenement As New HashSet(Of Binding)
    Private ReadOnly _enAffichage As New HashSet(Of Binding)
    Private _construite As Boolean
    Private _courante As Object
    Private _enEcriture As Boolean

    Private Function Courant() As Object
        Return If(Position >= 0 AndAlso Position < Count, Current, Nothing)
    End Function

    Protected Overrides Sub OnPositionChanged(e As EventArgs)
        If _construite Then _courante = Courant()
        MyBase.OnPositionChanged(e)
    End Sub

    Public Sub New(conteneur As IContainer)
        MyBase.New(conteneur)
        AddHandler CurrencyManager.Bindings.CollectionChanged, AddressOf LiaisonAjoutee
        _construite = True
    End Sub

    ''' <summary>
    ''' A new row, made current. Mono's DataView.AddNew reports its pending row to no one, and the
    ''' grid and the bound fields lose step with the list: the row is added to the table at once
    ''' instead, which every listener hears of, as it hears of .NET's pending row. As .NET's, it
    ''' first ends the edit of the current row with the fields' values.
    ''' </summary>
    Public Overrides Function AddNew() As Object
        Dim vue As DataView = TryCast(List, DataView)
        If vue Is Nothing Then Return MyBase.AddNew()
        EcrireChamps(TryCast(Courant(), DataRowView))
        OnAddingNew(New AddingNewEventArgs())
        Dim ligne As DataRow = vue.Table.NewRow()
        RaiseEvent Remaniement(True)
        Try
            vue.Table.Rows.Add(ligne)
            Dim nouveau As DataRowView = vue.Cast(Of DataRowView)().First(Function(v) v.Row Is ligne)
            Position = vue.Cast(Of DataRowView)().ToList().IndexOf(nouveau)
            Return nouveau
        Finally
            RaiseEvent Remaniement(False)
        End Try
    End Function

    ''' <summary>As .NET's CurrencyManager: a row the list moves stays current; a list read again shows the row now at the current place.</summary>
    Protected Overrides Sub OnListChanged(e As ListChangedEventArgs)
        If Not _construite Then
            MyBase.OnListChanged(e)
            Return
        End If
        Dim courante As Object = _courante
        Dim champs As List(Of KeyValuePair(Of Binding, Object)) = If(_enEcriture, Nothing, LireChamps())
        RaiseEvent Remaniement(True)
        Try
            MyBase.OnListChanged(e)
            If _enEcriture Then Return
            If courante IsNot Nothing AndAlso Not Equals(Courant(), courante) Then
                If e.ListChangedType = ListChangedType.Reset OrElse List.IndexOf(courante) < 0 Then
                    ' As in .NET, a list read again shows the row now at the current place.
                    If Courant() IsNot Nothing Then
                        For Each b As Binding In CurrencyManager.Bindings
                            b.ReadValue()
                        Next
                    End If
                Else
                    ' As in .NET, the current row that the list moved stays current, and its
                    ' fields keep what they show.
                    Position = List.IndexOf(courante)
                    For Each champ In champs
                        TypeDescriptor.GetProperties(champ.Key.Control).Find(champ.Key.PropertyName, True).SetValue(champ.Key.Control, champ.Value)
                    Next
                End If
            End If
            If Count = 0 Then ViderChamps()
            _courante = Courant()
        Finally
            RaiseEvent Remaniement(False)
        End Try
    End Sub

    ''' <summary>As in .NET, an empty list leaves the fields empty.</summary>
    Private Sub ViderChamps()
        For Each b As Binding In CurrencyManager.Bindings
            If b.Control Is Nothing Then Continue For
            Dim propriete As PropertyDescriptor = TypeDescriptor.GetProperties(b.Control).Find(b.PropertyName, True)
            Dim vide As Object
            If propriete.PropertyType Is GetType(String) Then
                vide = ""
            ElseIf propriete.PropertyType Is GetType(Boolean) OrElse propriete.PropertyType Is GetType(CheckState) OrElse Not propriete.PropertyType.IsValueType Then
                vide = If(propriete.PropertyType.IsValueType, Activator.CreateInstance(propriete.PropertyType), Nothing)
            Else
                Continue For
            End If
            _enAffichage.Add(b)
            ' Mono's list box takes no empty value, only an empty text.
            If TypeOf b.Control Is ComboBox Then b.Control.Text = "" Else propriete.SetValue(b.Control, vide)
            _enAffichage.Remove(b)
            ValeurMontree(b)
        Next
    End Sub

    ''' <summary>Raised when the list starts (True) and ends (False) being rebuilt under its listeners.</summary>
    Public Event Remaniement(debut As Boolean)

    Private Sub LiaisonAjoutee(sender As Object, e As CollectionChangeEventArgs)
        Dim b As Binding = TryCast(e.Element, Binding)
        If e.Action <> CollectionChangeAction.Add OrElse b Is Nothing Then Return
        ' Mono's CurrencyManager writes the fields into whatever row a change of the list puts under
        ' them: the fields are written by Validate alone, as the program saves. Set first: the
        ' formatting set below shows the row, which a binding written on change would write back.
        ModesEcriture(b) = b.DataSourceUpdateMode
        b.DataSourceUpdateMode = DataSourceUpdateMode.Never
        b.FormattingEnabled = True
        AddHandler b.Format, AddressOf FormaterCase
        AddHandler b.Format, Sub() _enAffichage.Add(b)
        AddHandler b.BindingComplete, AddressOf LiaisonTerminee
        Dim changement As Reflection.EventInfo = If(b.Control Is Nothing, Nothing, b.Control.GetType().GetEvent(b.PropertyName & "Changed"))
        If changement Is Nothing Then
            _sansEvenement.Add(b)
            _modifies.Add(b)
        Else
            changement.AddEventHandler(b.Control, New EventHandler(Sub()
                                                                      If Not _enAffichage.Contains(b) Then _modifies.Add(b)
                                                                  End Sub))
        End If
    End Sub

    ''' <summary>
    ''' Mono's list boxes select their list's first value after the bindings have shown the row's, when
    ''' the window is made: the row's values are shown again, as .NET's bindings show them last.
    ''' </summary>
    Friend Sub MontrerCourante()
        If Courant() Is Nothing Then Return
        For Each b As Binding In CurrencyManager.Bindings
            If TypeOf b.Control Is ListControl Then b.ReadValue()
        Next
    End Sub

    ''' <summary>
    ''' Writes the fields bound to this source whose value the user or the program changed since
    ''' their binding showed the row's, as .NET's CurrencyManager pulls them at EndCurrentEdit: an
    ''' empty text is the binding's null value when that is "", an empty string in a text column, and
    ''' not written (it doesn't parse) in another column.
    ''' </summary>
    Friend Sub EcrireChamps(ligne As DataRowView)
        If ligne Is Nothing OrElse ligne.Row.RowState = DataRowState.Deleted OrElse ligne.Row.RowState = DataRowState.Detached Then Return
        ' Every field is read before any is written: a written field can move the row in the list.
        Dim champs As List(Of KeyValuePair(Of Binding, Object)) = LireChamps()
        _enEcriture = True
        Try
            For Each champ In champs
                Dim b As Binding = champ.Key
                Dim mode As DataSourceUpdateMode = b.DataSourceUpdateMode
                ModesEcriture.TryGetValue(b, mode)
                If mode = DataSourceUpdateMode.Never Then Continue For
                Dim valeur As Object = champ.Value
                Dim montree As Object = Nothing
                If Not _modifies.Contains(b) AndAlso (Not _montrees.TryGetValue(b, montree) OrElse Equals(valeur, montree)) Then Continue For
                Dim nom As String = b.BindingMemberInfo.BindingField
                Dim type As Type = ligne.Row.Table.Columns(nom).DataType
                Try
                    If valeur Is Nothing OrElse TypeOf valeur Is DBNull OrElse (Equals(valeur, "") AndAlso Equals(b.NullValue, "")) Then
                        ligne(nom) = DBNull.Value
                    ElseIf Equals(valeur, "") Then
                        If type Is GetType(String) Then ligne(nom) = ""
                    ElseIf type.IsInstanceOfType(valeur) Then
                        ligne(nom) = valeur
                    ElseIf TypeDescriptor.GetConverter(valeur).CanConvertTo(type) Then
                        ligne(nom) = TypeDescriptor.GetConverter(valeur).ConvertTo(valeur, type)
                    Else
                        ligne(nom) = Convert.ChangeType(valeur, type)
                    End If
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
                    ' A value the column can't take is not written, as in .NET.
                End Try
            Next
        Finally
            _enEcriture = False
        End Try
        _courante = ligne
        Dim index As Integer = List.IndexOf(ligne)
        If index >= 0 AndAlso index <> Position Then
            RaiseEvent Remaniement(True)
            Try
                Position = index
            Finally
                RaiseEvent Remaniement(False)
            End Try
        End If
    End Sub

    ''' <summary>What each field bound to this source shows.</summary>
    Private Function LireChamps() As List(Of KeyValuePair(Of Binding, Object))
        Dim champs As New List(Of KeyValuePair(Of Binding, Object))
        For Each b As Binding In CurrencyManager.Bindings
            If b.Control IsNot Nothing Then champs.Add(New KeyValuePair(Of Binding, Object)(b, Lire(b)))
        Next
        Return champs
    End Function

    ''' <summary>
    ''' What a field shows. A list box whose text is not its selected value's has no value, as in .NET:
    ''' Mono's keeps its selection when its text is emptied or typed over.
    ''' </summary>
    Private Shared Function Lire(b As Binding) As Object
        Dim boite As ComboBox = TryCast(b.Control, ComboBox)
        If boite IsNot Nothing AndAlso b.PropertyName = "SelectedValue" AndAlso
            (boite.SelectedItem Is Nothing OrElse boite.Text <> boite.GetItemText(boite.SelectedItem)) Then Return Nothing
        Return TypeDescriptor.GetProperties(b.Control).Find(b.PropertyName, True).GetValue(b.Control)
    End Function

    ''' <summary>A number shown in a check box's CheckState: 0 unchecked, any other checked.</summary>
    Private Shared Sub FormaterCase(sender As Object, e As ConvertEventArgs)
        If e.DesiredType Is GetType(CheckState) AndAlso TypeOf e.Value Is Integer Then e.Value = If(CInt(e.Value) = 0, CheckState.Unchecked, CheckState.Checked)
    End Sub

    Private Sub LiaisonTerminee(sender As Object, e As BindingCompleteEventArgs)
        If e.BindingCompleteContext <> BindingCompleteContext.ControlUpdate OrElse e.Binding.Control Is Nothing Then Return
        Dim propriete As PropertyDescriptor = TypeDescriptor.GetProperties(e.Binding.Control).Find(e.Binding.PropertyName, True)
        If e.BindingCompleteState = BindingCompleteState.Exception Then
            ' .NET shows an empty field in a CheckState as Indeterminate.
            propriete.SetValue(e.Binding.Control, If(propriete.PropertyType Is GetType(CheckState), CheckState.Indeterminate,
                                                     If(propriete.PropertyType.IsValueType, Activator.CreateInstance(propriete.PropertyType), Nothing)))
        End If
        ' An empty field shows an empty list box, as in .NET; Mono's keeps a value selected. And a list
        ' box whose text was emptied shows the value selected again, as .NET's, whose emptied text
        ' leaves no value selected; Mono's keeps the selection, and selecting the same value again
        ' changes nothing.
        Dim vue As DataRowView = TryCast(Courant(), DataRowView)
        Dim boite As ComboBox = TryCast(e.Binding.Control, ComboBox)
        If boite IsNot Nothing AndAlso vue IsNot Nothing Then
            Dim valeur As Object = vue(e.Binding.BindingMemberInfo.BindingField)
            If TypeOf valeur Is DBNull Then
                boite.Text = ""
            ElseIf boite.SelectedItem IsNot Nothing AndAlso Equals(boite.SelectedValue, valeur) AndAlso boite.Text <> boite.GetItemText(boite.SelectedItem) Then
                boite.Text = boite.GetItemText(boite.SelectedItem)
            End If
        End If
        _enAffichage.Remove(e.Binding)
        ValeurMontree(e.Binding)
    End Sub

    ''' <summary>The field shows the row's value now: unchanged, unless it has no change event (always written).</summary>
    Private Sub ValeurMontree(b As Binding)
        If Not _sansEvenement.Contains(b) Then _modifies.Remove(b)
        If b.Control IsNot Nothing Then _montrees(b) = Lire(b)
    End Sub
End Class
