''' <summary>
''' The columns to export to a spreadsheet and their order (COLONNES_A_EXPORTER and ORDRE_EXCEL, by
''' export position), with or without the covers and their height; then the export to Excel or to
''' OpenOffice Calc, as TABLEUR_IMP says.
''' </summary>
Public Class Options_Excel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each item is a Colonne; its position in this list becomes its export position in
    ''' ButtonOK_Click, and its check state decides whether that column is exported.
    ''' </summary>
    Friend WithEvents ListeColonnes As CheckedListBox
    Friend WithEvents ButtonMonter, ButtonDescendre As Button
    Friend WithEvents CheckImages As CheckBox
    Friend WithEvents HauteurImages As NumericUpDown
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Exporter la liste"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(400, 420)
        ListeColonnes = New CheckedListBox() With {.Bounds = New Rectangle(12, 12, 270, 320), .CheckOnClick = True}
        ButtonMonter = New Button() With {.Text = "Monter", .Bounds = New Rectangle(292, 12, 96, 28)}
        ButtonDescendre = New Button() With {.Text = "Descendre", .Bounds = New Rectangle(292, 46, 96, 28)}
        CheckImages = New CheckBox() With {.Text = "Avec les couvertures, hauteur :", .Bounds = New Rectangle(12, 344, 200, 22)}
        ' Cover height for the Excel export, from 30 to 300 and 100 by default; it reaches
        ' Export_excel together with CheckImages and is never passed to the OpenOffice path.
        HauteurImages = New NumericUpDown() With {.Bounds = New Rectangle(216, 344, 60, 22), .Minimum = 30, .Maximum = 300, .Value = 100}
        ButtonOK = New Button() With {.Text = "Exporter", .Bounds = New Rectangle(232, 380, 75, 28), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(313, 380, 75, 28), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ListeColonnes, ButtonMonter, ButtonDescendre, CheckImages, HauteurImages, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    ''' <summary>A grid column in the list: its index and header.</summary>
    Private Class Colonne
        ''' <summary>
        ''' The grid column's Index rather than its DisplayIndex, so the export points at the data
        ''' column whatever order the grid shows.
        ''' </summary>
        Public Index As Integer
        Public Titre As String

        ''' <summary>
        ''' The CheckedListBox displays each item through ToString, so the user sees the header
        ''' text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Titre
        End Function
    End Class

    ''' <summary>The grid's columns in their display order, checked as the fields shown are.</summary>
    Private Sub Options_Excel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim accueil As Accueil = My.Forms.Accueil
        Text = If(accueil.TABLEUR_IMP = "Open", "Exporter vers OpenOffice Calc", "Exporter vers Excel")
        ListeColonnes.Items.Clear()
        ' Sorting on DisplayIndex makes the list start in the order the grid shows; each column
        ' starts checked only if it is visible, so hidden columns start unexported.
        For Each c As DataGridViewColumn In accueil.MonnaieDataGridView.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(x) x.DisplayIndex)
            ListeColonnes.Items.Add(New Colonne With {.Index = c.Index, .Titre = c.HeaderText}, c.Visible)
        Next
    End Sub

    ''' <summary>
    ''' Moves the selected item one step: sens -1 goes up, +1 goes down. With five items, item 0 and
    ''' sens -1 exits, as does item 4 and +1; item 2 and +1 goes to position 3. The check state is
    ''' read before RemoveAt and set again after Insert, because the reinserted item would otherwise
    ''' come back unchecked. The selection follows the item, so repeated clicks keep moving the same
    ''' one.
    ''' </summary>
    Private Sub Deplacer(sens As Integer)
        Dim i As Integer = ListeColonnes.SelectedIndex
        If i < 0 OrElse i + sens < 0 OrElse i + sens >= ListeColonnes.Items.Count Then Exit Sub
        Dim element As Object = ListeColonnes.Items(i)
        Dim coche As Boolean = ListeColonnes.GetItemChecked(i)
        ListeColonnes.Items.RemoveAt(i)
        ListeColonnes.Items.Insert(i + sens, element)
        ListeColonnes.SetItemChecked(i + sens, coche)
        ListeColonnes.SelectedIndex = i + sens
    End Sub

    Private Sub ButtonMonter_Click(sender As Object, e As EventArgs) Handles ButtonMonter.Click
        Deplacer(-1)
    End Sub

    Private Sub ButtonDescendre_Click(sender As Object, e As EventArgs) Handles ButtonDescendre.Click
        Deplacer(1)
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim accueil As Accueil = My.Forms.Accueil
        ' For the list [Titre (Index 2), Auteur (Index 0)], ORDRE_EXCEL(0) = 2 and ORDRE_EXCEL(1)
        ' = 0. Both arrays must hold at least as many entries as the grid has columns.
        For position As Integer = 0 To ListeColonnes.Items.Count - 1
            accueil.ORDRE_EXCEL(position) = CType(ListeColonnes.Items(position), Colonne).Index
            accueil.COLONNES_A_EXPORTER(position) = ListeColonnes.GetItemChecked(position)
        Next
        ' The dialog is hidden first, so it is off screen while the export runs.
        Hide()
        If accueil.TABLEUR_IMP = "Open" Then
            accueil.Export_OpenOffice()
        Else
            accueil.Export_excel(CheckImages.Checked, CInt(HauteurImages.Value))
        End If
    End Sub
End Class
