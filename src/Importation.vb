''' <summary>
''' The book read from a bookshop page: each field with the check box that says whether it goes
''' into the new record.
''' </summary>
Public Class Importation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the cover read from the page. It reaches the main window only if CheckImage is
    ''' checked.
    ''' </summary>
    Friend WithEvents PictureBoxLivre As PictureBox
    Friend WithEvents TxtTitre, TxtAuteur, TextEditeur, TextCollection, TextParution, txtNbPages, TextISBN, txtgenre, TextPrix, TextURL, txtdescription As TextBox
    Friend WithEvents CheckTitre, CheckAuteur, CheckEditeur, CheckCollection, CheckDateParution, CheckNbPages, CheckISBN, CheckGenre, CheckPrix, CheckLien, CheckResume, CheckImage As CheckBox
    Friend WithEvents ButtonImporter As Button
    Friend WithEvents ButtonAnnuler As Button

    Public Sub New()
        Text = "Importation de la fiche"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(620, 470)
        ' Each label i gets a check box and a text box on row i at y=12+30i. Example: "Résumé"
        ' (i=10) sits at y=312.
        Dim libelles() As String = {"Titre", "Auteur", "Editeur", "Collection", "Parution", "Nb pages", "ISBN", "Genre", "Prix", "Lien", "Résumé"}
        Dim zones(libelles.Length - 1) As TextBox
        Dim cases(libelles.Length - 1) As CheckBox
        For i As Integer = 0 To libelles.Length - 1
            ' Boxes start checked, so every field is imported unless the user unchecks it.
            cases(i) = New CheckBox() With {.Text = libelles(i), .Checked = True, .Bounds = New Rectangle(12, 12 + i * 30, 100, 22)}
            zones(i) = New TextBox() With {.Bounds = New Rectangle(116, 12 + i * 30, 330, 22)}
            Controls.Add(cases(i))
            Controls.Add(zones(i))
        Next
        ' Fields are bound by their position in libelles, so reordering libelles means changing
        ' these assignments too.
        TxtTitre = zones(0) : TxtAuteur = zones(1) : TextEditeur = zones(2) : TextCollection = zones(3) : TextParution = zones(4)
        txtNbPages = zones(5) : TextISBN = zones(6) : txtgenre = zones(7) : TextPrix = zones(8) : TextURL = zones(9) : txtdescription = zones(10)
        CheckTitre = cases(0) : CheckAuteur = cases(1) : CheckEditeur = cases(2) : CheckCollection = cases(3) : CheckDateParution = cases(4)
        CheckNbPages = cases(5) : CheckISBN = cases(6) : CheckGenre = cases(7) : CheckPrix = cases(8) : CheckLien = cases(9) : CheckResume = cases(10)
        ' The summary box is the last row (y=312). At 80 high it ends at 392, above the buttons at
        ' 430.
        txtdescription.Multiline = True
        txtdescription.Height = 80
        TextPrix.MaxLength = 50
        PictureBoxLivre = New PictureBox() With {.Bounds = New Rectangle(460, 12, 148, 200), .SizeMode = PictureBoxSizeMode.Zoom, .BorderStyle = BorderStyle.FixedSingle}
        CheckImage = New CheckBox() With {.Text = "Image", .Checked = True, .Bounds = New Rectangle(460, 218, 148, 22)}
        Controls.Add(PictureBoxLivre)
        Controls.Add(CheckImage)
        ' ButtonImporter carries DialogResult OK, but no AcceptButton is set. Only ButtonAnnuler
        ' is bound, as CancelButton.
        ButtonImporter = New Button() With {.Text = "Importer", .Bounds = New Rectangle(432, 430, 85, 28), .DialogResult = DialogResult.OK}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(523, 430, 85, 28), .DialogResult = DialogResult.Cancel}
        Controls.Add(ButtonImporter)
        Controls.Add(ButtonAnnuler)
        CancelButton = ButtonAnnuler
    End Sub

    ''' <summary>A new record of the current library from the checked fields, saved.</summary>
    Private Sub ButtonImporter_Click(sender As Object, e As EventArgs) Handles ButtonImporter.Click
        Dim accueil As Accueil = My.Forms.Accueil
        ' NouvelEnregistrement starts a record. If ENCREATION is still False afterwards, nothing
        ' is copied and nothing is saved.
        accueil.NouvelEnregistrement()
        If Not accueil.ENCREATION Then Exit Sub
        ' Each tuple pairs a check box, the imported text and the main window control that
        ' receives it. Targets do not follow the labels: title goes to TextBoxParticularite,
        ' author to PaysComboBox, date to txtBoxPosition, pages to TxtboxDiametre, ISBN to
        ' TextBoxClasseur and link to txtboxPoid.
        Dim champs As New List(Of Tuple(Of CheckBox, TextBox, Control)) From {
            Tuple.Create(CheckTitre, TxtTitre, CType(accueil.TextBoxParticularite, Control)),
            Tuple.Create(CheckAuteur, TxtAuteur, CType(accueil.PaysComboBox, Control)),
            Tuple.Create(CheckEditeur, TextEditeur, CType(accueil.ComboBoxCategorie, Control)),
            Tuple.Create(CheckCollection, TextCollection, CType(accueil.ComboBoxEtat, Control)),
            Tuple.Create(CheckDateParution, TextParution, CType(accueil.txtBoxPosition, Control)),
            Tuple.Create(CheckNbPages, txtNbPages, CType(accueil.TxtboxDiametre, Control)),
            Tuple.Create(CheckISBN, TextISBN, CType(accueil.TextBoxClasseur, Control)),
            Tuple.Create(CheckGenre, txtgenre, CType(accueil.MatièreComboBox, Control)),
            Tuple.Create(CheckPrix, TextPrix, CType(accueil.ValeurEstimeeTextBox, Control)),
            Tuple.Create(CheckResume, txtdescription, CType(accueil.NotesTextBox, Control)),
            Tuple.Create(CheckLien, TextURL, CType(accueil.txtboxPoid, Control))}
        For Each champ In champs
            ' Only checked fields are copied, trimmed. Unchecked targets keep whatever
            ' NouvelEnregistrement left in them.
            If champ.Item1.Checked Then champ.Item3.Text = Trim(champ.Item2.Text)
        Next
        If CheckImage.Checked AndAlso PictureBoxLivre.Image IsNot Nothing Then
            ' New Bitmap makes a separate image, so the main window does not share the object that
            ' Reset_Champs later drops from PictureBoxLivre.
            accueil.AversPictureBox.Image = New Bitmap(PictureBoxLivre.Image)
            ' SAVE_IMAGE is raised together with the image so that the main window knows to save
            ' the picture.
            accueil.SAVE_IMAGE = True
        End If
        ' The record is saved once, after every field and the image are in place.
        accueil.SaveEnregistrement()
    End Sub

    ''' <summary>Empties every field and checks every box before a page is read.</summary>
    Public Sub Reset_Champs()
        ' All text boxes and check boxes, CheckImage included, are direct children of the form, so
        ' this loop reaches each of them.
        For Each c As Control In Controls
            If TypeOf c Is TextBox Then c.Text = ""
            If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = True
        Next
        ' The cover is cleared so a page without an image does not keep the previous book's
        ' picture.
        PictureBoxLivre.Image = Nothing
    End Sub
End Class
