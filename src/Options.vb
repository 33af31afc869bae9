''' <summary>
''' The options, one tab each, on the settings the start and initchamp read: 0 the fields shown
''' (HFR n); 1 the currency symbol and the image display (SDEV, MAI, ABI, CFI); 2 the new-record
''' defaults (PoD, PD, DD, CD, DaD); 3 the custom labels (LIB1-5, LIB7, LIB8); 4 the theme (NTH).
''' OK saves them and applies them to the main window; Cancel changes nothing.
''' </summary>
Public Class Options
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    ''' <summary>
    ''' Holds 25 check boxes. Entry i-1 matches grid column i and the setting "HFR" &amp; Str(i).
    ''' </summary>
    Friend ReadOnly ChampsAffiches As New List(Of CheckBox)
    ''' <summary>
    ''' Maps each settings key to its input control. The constructor fills it, Load reads into it
    ''' and OK saves from it.
    ''' </summary>
    Friend ReadOnly Reglages As New Dictionary(Of String, Control)
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    ''' <summary>The settings of tabs 1 to 4: key, label, tab, choices (Nothing: free text), default.</summary>
    Private Shared ReadOnly Definitions As Object(,) = {
        {"SDEV", "Symbole monétaire", 1, Nothing, "€"},
        {"MAI", "Images (0 taille réelle centrée, 1 agrandie)", 1, New String() {"0", "1"}, "0"},
        {"ABI", "Bordure des images", 1, New String() {"false", "true"}, "false"},
        {"CFI", "Fond des images", 1, New String() {"Transparent", "Noir", "Gris", "Blanc"}, "Transparent"},
        {"PoD", "Possession par défaut", 2, New String() {"Oui", "Non"}, "Oui"},
        {"PD", "Nb d'exemplaires par défaut", 2, Nothing, "1"},
        {"DD", "Particularité par défaut", 2, Nothing, "None"},
        {"CD", "Livre à acheter par défaut", 2, New String() {"None", "Oui"}, "None"},
        {"DaD", "Date d'acquisition du jour (O / N)", 2, New String() {"O", "N"}, "O"},
        {"LIB1", "Libellé Nb de pages", 3, Nothing, ""},
        {"LIB2", "Libellé Appréciation", 3, Nothing, ""},
        {"LIB3", "Libellé Date d'acquisition", 3, Nothing, ""},
        {"LIB4", "Libellé Notes perso", 3, Nothing, ""},
        {"LIB5", "Libellé Nb d'exemplaires", 3, Nothing, ""},
        {"LIB7", "Libellé Particularité", 3, Nothing, ""},
        {"LIB8", "Libellé Mots clés", 3, Nothing, ""},
        {"NTH", "Thème (0 à 8)", 4, New String() {"0", "1", "2", "3", "4", "5", "6", "7", "8"}, "0"}}

    Public Sub New()
        Text = "Options"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(560, 480)
        TabControl1 = New TabControl() With {.Bounds = New Rectangle(0, 0, 560, 436)}
        ' Tab 0 holds the field check boxes. Tabs 1 to 4 match the tab number in column 2 of
        ' Definitions.
        For Each titre As String In {"Champs affichés", "Paramètres", "Valeurs par défaut", "Libellés personnalisés", "Thèmes / Couleurs"}
            TabControl1.TabPages.Add(titre)
        Next
        For i As Integer = 1 To 25
            ' Two columns of 13 rows: (i-1)\13 picks the column and (i-1) Mod 13 the row. Example:
            ' i=14 gives x=282, y=10, and i=25 gives x=282, y=340.
            Dim c As New CheckBox() With {.Bounds = New Rectangle(12 + ((i - 1) \ 13) * 270, 10 + ((i - 1) Mod 13) * 30, 260, 24)}
            ChampsAffiches.Add(c)
            TabControl1.TabPages(0).Controls.Add(c)
        Next
        ' rangs counts the rows already placed on each tab. Index 0 stays unused because
        ' Definitions names only tabs 1 to 4.
        Dim rangs(4) As Integer
        For i As Integer = 0 To Definitions.GetUpperBound(0)
            Dim onglet As Integer = CInt(Definitions(i, 2))
            ' Example: CFI is the fourth setting on tab 1, so y=14+3*34=116.
            Dim y As Integer = 14 + rangs(onglet) * 34
            rangs(onglet) += 1
            TabControl1.TabPages(onglet).Controls.Add(New Label() With {.Text = CStr(Definitions(i, 1)) & " :", .Bounds = New Rectangle(12, y + 4, 270, 20)})
            Dim saisie As Control
            ' Nothing in column 3 gives a free text box. A string array gives a fixed drop-down
            ' list of those choices.
            If Definitions(i, 3) Is Nothing Then
                saisie = New TextBox()
            Else
                Dim choix As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
                choix.Items.AddRange(CType(Definitions(i, 3), String()))
                saisie = choix
            End If
            saisie.Bounds = New Rectangle(290, y, 240, 22)
            ' Stored by key so that Load and ButtonOK_Click can reach each control.
            Reglages(CStr(Definitions(i, 0))) = saisie
            TabControl1.TabPages(onglet).Controls.Add(saisie)
        Next
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(392, 444, 75, 28), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(473, 444, 75, 28), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {TabControl1, ButtonOK, ButtonAnnuler})
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    ''' <summary>Each tab shows the settings as they are stored.</summary>
    Private Sub Options_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim grille As DataGridView = My.Forms.Accueil.MonnaieDataGridView
        For i As Integer = 1 To 25
            ' Labels come from grid columns 1 to 25, so column 0 is never offered. Str(i) adds a
            ' leading space ("HFR 1"), and saving uses the same expression, so the keys match.
            ChampsAffiches(i - 1).Text = grille.Columns(i).HeaderText
            ' A missing setting reads as "True", so a field counts as shown by default.
            ChampsAffiches(i - 1).Checked = CBool(GetSetting("RxField", "ListItem", "HFR" & Str(i), CStr(True)))
        Next
        For i As Integer = 0 To Definitions.GetUpperBound(0)
            Dim valeur As String = GetSetting("RxField", "ListItem", CStr(Definitions(i, 0)), CStr(Definitions(i, 4)))
            Dim saisie As Control = Reglages(CStr(Definitions(i, 0)))
            If TypeOf saisie Is ComboBox Then
                Dim choix As ComboBox = CType(saisie, ComboBox)
                ' Looks up the stored value among the choices, ignoring case. Example: "False"
                ' selects "false". An unknown value gives -1 from FindIndex, which Math.Max raises
                ' to 0, the first choice.
                choix.SelectedIndex = Math.Max(0, choix.Items.Cast(Of String)().ToList().FindIndex(Function(v) String.Equals(v, valeur, StringComparison.OrdinalIgnoreCase)))
            Else
                ' A free-text setting shows the stored text, or the default from column 4 when
                ' nothing is stored.
                saisie.Text = valeur
            End If
        Next
    End Sub

    ''' <summary>Saves the settings, then the main window takes them through its own routines.</summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        For i As Integer = 1 To 25
            ' Every check box is saved, checked or not, under the same keys Load reads.
            SaveSetting("RxField", "ListItem", "HFR" & Str(i), CStr(ChampsAffiches(i - 1).Checked))
        Next
        For Each reglage In Reglages
            ' For a drop-down list, Text is the selected choice. A text box is saved as typed, not
            ' trimmed.
            SaveSetting("RxField", "ListItem", reglage.Key, reglage.Value.Text)
        Next
        Dim accueil As Accueil = My.Forms.Accueil
        ' The main window's fields are read back from the stored settings, with the same defaults
        ' as in Definitions.
        accueil.SYMBOLE_DEVISE = GetSetting("RxField", "ListItem", "SDEV", "€")
        accueil.MODE_AFFICHAGE_IMAGE = GetSetting("RxField", "ListItem", "MAI", "0")
        ' CBool reads "false" or "true", the only choices this setting's list offers.
        accueil.AFFICHAGE_BORDURE_IMAGE = CBool(GetSetting("RxField", "ListItem", "ABI", "false"))
        accueil.BACK_COULEUR_IMAGE = GetSetting("RxField", "ListItem", "CFI", "Transparent")
        accueil.POSSESSION_DEFAUT = GetSetting("RxField", "ListItem", "PoD", "Oui")
        accueil.NBEXEMPLAIRES_DEFAUT = GetSetting("RxField", "ListItem", "PD", "1")
        accueil.PARTICULARITE_DEFAUT = GetSetting("RxField", "ListItem", "DD", "None")
        accueil.AACHETER_DEFAUT = GetSetting("RxField", "ListItem", "CD", "None")
        accueil.DATE_DEFAUT = GetSetting("RxField", "ListItem", "DaD", "O")
        accueil.LIBELLE_NBPAGES = GetSetting("RxField", "ListItem", "LIB1", "")
        accueil.LIBELLE_APPRECIATION = GetSetting("RxField", "ListItem", "LIB2", "")
        accueil.LIBELLE_DATEACQUISITION = GetSetting("RxField", "ListItem", "LIB3", "")
        accueil.LIBELLE_NOTESPERSO = GetSetting("RxField", "ListItem", "LIB4", "")
        accueil.LIBELLE_NBEXEMPLAIRES = GetSetting("RxField", "ListItem", "LIB5", "")
        accueil.LIBELLE_PARTICULARITE = GetSetting("RxField", "ListItem", "LIB7", "")
        accueil.LIBELLE_MOTSCLES = GetSetting("RxField", "ListItem", "LIB8", "")
        ' Val reads the leading number, so non-numeric text gives 0 before CInt.
        accueil.NUMERO_THEME = CInt(Val(GetSetting("RxField", "ListItem", "NTH", "0")))
        ' The main window routines run only after all of its fields are set. Change_Theme receives
        ' the NUMERO_THEME just stored, and maj_total runs last.
        accueil.initchamp()
        accueil.LibellePersonnalise()
        accueil.affichage_images()
        accueil.centrer_image()
        accueil.Change_Theme(accueil.NUMERO_THEME)
        accueil.maj_total()
    End Sub

    Private Sub Onglets_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Runs only when the form becomes visible, passing the tab control to
        ' OngletsMono.MontrerOngletChoisi.
        If Visible Then OngletsMono.MontrerOngletChoisi(TabControl1)
    End Sub
End Class
