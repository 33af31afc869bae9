''' <summary>
''' The simple search: one field among those ReappliquerFiltreSimple knows and its value (a list's
''' values where the field has a list, Oui/Non for the yes/no fields; % stands for any text). OK
''' runs the search on the current library.
''' </summary>
Public Class FiltreSimples
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComboChamp lists the keys of Listes in their declared order. The field handler below looks
    ''' up Listes by the selected item, so the box must hold only those keys.
    ''' </summary>
    Friend WithEvents ComboChamp As ComboBox
    Friend WithEvents ComboValeur As ComboBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    ''' <summary>The fields, with the list of values of each (Nothing: free text).</summary>
    Private Shared ReadOnly Listes As New Dictionary(Of String, String) From {
        {"Auteur", "Pays"}, {"Genre", "Matière"}, {"Possession", Nothing}, {"Editeur", "Categorie"},
        {"N° ISBN", Nothing}, {"Titre", Nothing}, {"Livre lu", Nothing}, {"Année", Nothing}}

    Public Sub New()
        Text = "Recherche simple"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(360, 130)
        Controls.Add(New Label() With {.Text = "Champ :", .Bounds = New Rectangle(12, 16, 80, 20)})
        ' DropDownList keeps the field to one of the Listes keys. Listes(champ) in the field
        ' handler relies on this, because the indexer would throw on any other text.
        ComboChamp = New ComboBox() With {.Bounds = New Rectangle(100, 12, 248, 22), .DropDownStyle = ComboBoxStyle.DropDownList}
        ComboChamp.Items.AddRange(Listes.Keys.ToArray())
        Controls.Add(New Label() With {.Text = "Valeur :", .Bounds = New Rectangle(12, 50, 80, 20)})
        ' ComboValeur starts editable. The field handler switches it between a fixed Oui/Non list
        ' and free text with suggestions.
        ComboValeur = New ComboBox() With {.Bounds = New Rectangle(100, 46, 248, 22)}
        ' Both buttons carry a DialogResult, so a click closes the dialog when it is shown
        ' modally, after ButtonOK_Click has run the search.
        ButtonOK = New Button() With {.Text = "Rechercher", .Bounds = New Rectangle(172, 92, 90, 26), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(268, 92, 80, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ComboChamp, ComboValeur, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    ''' <summary>The values of a reference list of the main window, sorted.</summary>
    Friend Shared Function ValeursDeLaListe(table As String) As String()
        ' Takes column 0 of the named table of the main window's data set, drops DBNull cells,
        ' converts the rest to strings and sorts them. Example: "Italie", DBNull, "France" gives
        ' {"France", "Italie"}. Filtres uses it too.
        Return My.Forms.Accueil.MonnaieDBDataSet.Tables(table).Rows.Cast(Of DataRow)().
            Where(Function(r) Not TypeOf r(0) Is DBNull).Select(Function(r) CStr(r(0))).OrderBy(Function(v) v).ToArray()
    End Function

    Private Sub FiltreSimples_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Moving from no selection to index 0 raises SelectedIndexChanged, which fills ComboValeur
        ' for "Auteur" when the dialog opens.
        ComboChamp.SelectedIndex = 0
    End Sub

    Private Sub ComboChamp_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboChamp.SelectedIndexChanged
        ' Items and text are cleared first so no value of the previous field stays in the box.
        ComboValeur.Items.Clear()
        ComboValeur.Text = ""
        Dim champ As String = CStr(ComboChamp.SelectedItem)
        ' The two yes/no fields get a fixed Oui/Non list with Oui preselected, so no other text
        ' can be entered for them.
        If champ = "Possession" OrElse champ = "Livre lu" Then
            ComboValeur.DropDownStyle = ComboBoxStyle.DropDownList
            ComboValeur.Items.AddRange(New Object() {"Oui", "Non"})
            ComboValeur.SelectedIndex = 0
        Else
            ' Other fields take typed text, such as a pattern with %. A field mapped to Nothing
            ' ("Titre", "Année", "N° ISBN") gets no suggestions.
            ComboValeur.DropDownStyle = ComboBoxStyle.DropDown
            ' Example: "Genre" maps to the table "Matière", whose sorted values become the
            ' suggestions.
            If Listes(champ) IsNot Nothing Then ComboValeur.Items.AddRange(ValeursDeLaListe(Listes(champ)))
        End If
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim accueil As Accueil = My.Forms.Accueil
        accueil.CHAMPS_FILTRE = CStr(ComboChamp.SelectedItem)
        ' The raw text is handed over as it is: it is not trimmed, and an empty box is not turned
        ' into %, unlike the criteria of Filtres.
        accueil.VALEUR_FILTRE = ComboValeur.Text
        ' The kind is set to "simple" before reappliquerDerniereRecherche is called. Filtres sets
        ' "multi" the same way.
        accueil.DERNIERE_RECHERCHE = "simple"
        accueil.reappliquerDerniereRecherche()
    End Sub
End Class
