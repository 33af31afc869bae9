''' <summary>
''' The multi-criteria search: author, genre, rating, year, keywords, publisher, and owned, read,
''' loaned (yes, no or both). An empty criterion matches all (%). OK runs the search on the current
''' library.
''' </summary>
Public Class Filtres
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These combos accept typed text or a suggestion. Filtres_Load fills their lists from the main
    ''' window's reference tables.
    ''' </summary>
    Friend WithEvents ComboAuteur, ComboGenre, ComboAppreciation, ComboEditeur As ComboBox
    Friend WithEvents TextAnnee, TextMotsCles As TextBox
    ''' <summary>
    ''' These three-way choices become value pairs through Bornes in ButtonOK_Click.
    ''' </summary>
    Friend WithEvents ComboPossession, ComboLu, ComboPrete As ComboBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Recherche multicritère"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(380, 370)
        ' y is the top of the next row. The lambda ligne captures it and adds 32 after each label
        ' and control, so rows stack in the order of the calls below.
        Dim y As Integer = 12
        ' ligne returns the control it was given so each call can be cast back and stored in its
        ' field. Example: row 1 sits at y=12, row 2 at 44, and after nine rows y is 300.
        Dim ligne = Function(libelle As String, c As Control) As Control
                        Controls.Add(New Label() With {.Text = libelle, .Bounds = New Rectangle(12, y + 4, 110, 20)})
                        c.Bounds = New Rectangle(130, y, 238, 22)
                        Controls.Add(c)
                        y += 32
                        Return c
                    End Function
        ComboAuteur = CType(ligne("Auteur :", New ComboBox()), ComboBox)
        ComboGenre = CType(ligne("Genre :", New ComboBox()), ComboBox)
        ComboAppreciation = CType(ligne("Appréciation :", New ComboBox()), ComboBox)
        TextAnnee = CType(ligne("Année :", New TextBox()), TextBox)
        TextMotsCles = CType(ligne("Mots clés :", New TextBox()), TextBox)
        ComboEditeur = CType(ligne("Editeur :", New ComboBox()), ComboBox)
        ComboPossession = CType(ligne("Possédé :", New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}), ComboBox)
        ComboLu = CType(ligne("Lu :", New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}), ComboBox)
        ComboPrete = CType(ligne("Prêté :", New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}), ComboBox)
        ' Each three-way combo starts on index 2, "Indifférent", which Bornes turns into both
        ' values.
        For Each choix As ComboBox In {ComboPossession, ComboLu, ComboPrete}
            choix.Items.AddRange(New Object() {"Oui", "Non", "Indifférent"})
            choix.SelectedIndex = 2
        Next
        ' y already points past the last row, so the buttons sit 8 pixels below it (300+8=308).
        ButtonOK = New Button() With {.Text = "Rechercher", .Bounds = New Rectangle(192, y + 8, 90, 26), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(288, y + 8, 80, 26), .DialogResult = DialogResult.Cancel}
        Controls.Add(ButtonOK)
        Controls.Add(ButtonAnnuler)
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Private Sub Filtres_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Lists are cleared, then refilled on each Load, so they are not appended twice. Authors
        ' come from "Pays", genres from "Matière", ratings from "Couleur" and publishers from
        ' "Categorie".
        ComboAuteur.Items.Clear() : ComboAuteur.Items.AddRange(FiltreSimples.ValeursDeLaListe("Pays"))
        ComboGenre.Items.Clear() : ComboGenre.Items.AddRange(FiltreSimples.ValeursDeLaListe("Matière"))
        ComboAppreciation.Items.Clear() : ComboAppreciation.Items.AddRange(FiltreSimples.ValeursDeLaListe("Couleur"))
        ComboEditeur.Items.Clear() : ComboEditeur.Items.AddRange(FiltreSimples.ValeursDeLaListe("Categorie"))
    End Sub

    ''' <summary>An empty criterion matches all.</summary>
    Private Shared Function Critere(texte As String) As String
        ' Trims the text, and blank or whitespace-only text gives "%". Example: "  Zola " gives
        ' "Zola", while "   " gives "%".
        Return If(Trim(texte) = "", "%", Trim(texte))
    End Function

    ''' <summary>The two values a yes/no field may take: yes (1, 1), no (0, 0), either (0, 1).</summary>
    Friend Shared Function Bornes(choix As String) As String()
        ' Any other text, including "Indifférent" or Nothing, falls to {"0","1"}, which admits
        ' both values. The pair is given as strings.
        Select Case choix
            Case "Oui" : Return {"1", "1"}
            Case "Non" : Return {"0", "0"}
            Case Else : Return {"0", "1"}
        End Select
    End Function

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Dim accueil As Accueil = My.Forms.Accueil
        ' The criteria go into main window fields whose names differ from the labels: author in
        ' SPAYS, genre in STHEME, rating in SDESIGNATION, year in SANNEE, keywords in SREF,
        ' publisher in SSTATUT.
        accueil.SPAYS = Critere(ComboAuteur.Text)
        accueil.STHEME = Critere(ComboGenre.Text)
        accueil.SDESIGNATION = Critere(ComboAppreciation.Text)
        accueil.SANNEE = Critere(TextAnnee.Text)
        accueil.SREF = Critere(TextMotsCles.Text)
        accueil.SSTATUT = Critere(ComboEditeur.Text)
        ' Element 0 of each pair goes into the field ending in 1, and element 1 into the field
        ' ending in 2. "Lu" is stored in SDOUBLE1 and SDOUBLE2.
        Dim possession() As String = Bornes(CStr(ComboPossession.SelectedItem))
        accueil.SPOSSESSION1 = possession(0) : accueil.SPOSSESSION2 = possession(1)
        Dim lu() As String = Bornes(CStr(ComboLu.SelectedItem))
        accueil.SDOUBLE1 = lu(0) : accueil.SDOUBLE2 = lu(1)
        Dim prete() As String = Bornes(CStr(ComboPrete.SelectedItem))
        accueil.SPRETE1 = prete(0) : accueil.SPRETE2 = prete(1)
        ' The kind is set to "multi" before the rerun, as FiltreSimples sets "simple".
        accueil.DERNIERE_RECHERCHE = "multi"
        accueil.reappliquerDerniereRecherche()
    End Sub
End Class
