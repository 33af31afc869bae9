Imports System.Drawing
Imports System.IO
Imports System.Reflection

''' <summary>The records of the main window: new, save, delete, duplicate, cover, lend, and the rules they rest on.</summary>
Public Class FichesTests

    ''' <summary>
    ''' Creates a record, focuses the title box before typing in it, and saves. Returns the number
    ''' the ID box holds after the save.
    ''' </summary>
    Private Shared Function NouvelleFiche(accueil As Welvivia.Accueil, titre As String) As Integer
        accueil.NouvelEnregistrement()
        accueil.TextBoxParticularite.Focus()
        accueil.TextBoxParticularite.Text = titre
        accueil.SaveEnregistrement()
        Return CInt(accueil.IDTextBox.Text)
    End Function

    ''' <summary>
    ''' After one saved record, a new unsaved one must be numbered 2, owned, of quantity 1 and
    ''' acquired today. The sequence maximum for the library must already be 2, so the number is
    ''' reserved when the record is created, not when it is saved.
    ''' </summary>
    <Fact>
    Public Sub UneNouvelleFichePrendLeNumeroSuivantEtLesValeursParDefaut()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Premier")
                     accueil.NouvelEnregistrement()
                     Assert.Equal("2", accueil.IDTextBox.Text)
                     Assert.True(accueil.CheckBoxPossession.Checked)
                     Assert.Equal("1", accueil.QuantitéTextBox.Text)
                     ' Only the date part is compared, so any time of day in the box does not
                     ' matter.
                     Assert.Equal(Date.Today, CDate(accueil.TxtBoxDateAcq.Text).Date)
                     Assert.Equal(2, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                 End Sub)
    End Sub

    ''' <summary>
    ''' The second spelling differs from the first only in case. The author list must keep a single
    ''' entry, the first record keeps the first capitalisation, and the total shows 2.
    ''' </summary>
    <Fact>
    Public Sub UnNouvelAuteurEntreUneFoisDansSaListeEtLesTotauxSuivent()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.NouvelEnregistrement()
                     accueil.TextBoxParticularite.Text = "Germinal"
                     accueil.PaysComboBox.Focus()
                     accueil.PaysComboBox.Text = "Émile Zola"
                     accueil.SaveEnregistrement()
                     NouvelleFiche(accueil, "Nana")
                     ' This edits the second record, the one NouvelleFiche just saved and left
                     ' current.
                     accueil.PaysComboBox.Text = "émile zola"
                     accueil.SaveEnregistrement()
                     Assert.Single(accueil.MonnaieDBDataSet.Pays.Rows)
                     Assert.Equal("Émile Zola", Fiches(accueil, "livres demo").Select("Particularite = 'Germinal'")(0)("Pays"))
                     Assert.Equal("2", accueil.ToolStripNbTotal.Text)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Deleting the middle one of three records must leave A and C and keep the sequence maximum at
    ''' 3, so a later record cannot reuse the deleted number. Deleting row 0 afterwards must leave C
    ''' alone.
    ''' </summary>
    <Fact>
    Public Sub SupprimerUneFicheGardeLeDernierNumeroDansSequence()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "A")
                     NouvelleFiche(accueil, "B")
                     NouvelleFiche(accueil, "C")
                     accueil.MonnaieDataGridView.CurrentCell = accueil.MonnaieDataGridView.Rows(1).Cells("Titre")
                     Repondre(DialogResult.Yes)
                     accueil.BindingNavigatorDeleteItem.PerformClick()
                     Dim restes = Fiches(accueil, "livres demo")
                     ' Titles are sorted before the comparison, so the grid's row order does not
                     ' affect the result.
                     Assert.Equal({"A", "C"}, restes.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Particularite"))).OrderBy(Function(t) t).ToArray())
                     Assert.Equal(3, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                     ' The first row, before the one left.
                     accueil.MonnaieDataGridView.CurrentCell = accueil.MonnaieDataGridView.Rows(0).Cells("Titre")
                     Repondre(DialogResult.Yes)
                     accueil.BindingNavigatorDeleteItem.PerformClick()
                     Assert.Equal("C", Fiches(accueil, "livres demo").Rows.Cast(Of DataRow).Single()("Particularite"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Two records, A with a cover. Selecting both and duplicating them from the context menu must
    ''' add two copies, four rows in all. A's copy must carry its image bytes and be numbered after
    ''' 2, and the sequence maximum must rise to 4.
    ''' </summary>
    <Fact>
    Public Sub DupliquerPlusieursFichesLesCopieAvecLeurCouverture()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "A")
                     accueil.AversPictureBox.Image = New Bitmap(20, 30)
                     accueil.SAVE_IMAGE = True
                     accueil.SaveEnregistrement()
                     NouvelleFiche(accueil, "B")
                     ' Both rows selected, then a right-click on one of them opens the menu.
                     Dim grille = accueil.MonnaieDataGridView
                     grille.Rows(0).Selected = True
                     grille.Rows(1).Selected = True
                     ' Display rectangle of column 1 in row 0; the mouse events land 5 pixels
                     ' inside it.
                     Dim cellule = grille.GetCellDisplayRectangle(1, 0, False)
                     ' OnMouseDown and OnMouseUp are protected and are raised in that order
                     ' through reflection. Together they act as a right-click on a selected row,
                     ' which opens the menu.
                     For Each methode In {"OnMouseDown", "OnMouseUp"}
                         GetType(DataGridView).GetMethod(methode, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grille, {New MouseEventArgs(MouseButtons.Right, 1, cellule.X + 5, cellule.Y + 5, 0)})
                     Next
                     Attendre()
                     Repondre(DialogResult.Yes, DialogResult.OK)
                     accueil.DupliquerTSMenu.PerformClick()
                     Dim toutes = Fiches(accueil, "livres demo")
                     Assert.Equal(4, toutes.Rows.Count)
                     ' Seq above 2 picks the copy, since the originals hold 1 and 2.
                     Dim copieA = toutes.Select("Particularite = 'A' AND Seq > 2")
                     Assert.Single(copieA)
                     Assert.IsType(Of Byte())(copieA(0)("Avers"))
                     Assert.Equal(4, accueil.SequenceTableAdapter.MaxSeq("livres demo").Value)
                 End Sub)
    End Sub

    ''' <summary>
    ''' A PNG written to disk is loaded through the cover button, then saved, and everything is
    ''' reloaded. The picture box must show an image and the row must hold bytes in Avers.
    ''' </summary>
    <Fact>
    Public Sub LaCouvertureChargeeDepuisUnFichierRevientApresRechargement()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Illustré")
                     ' A folder of its own: Mono's file window makes a thumbnail of each image it lists.
                     Dim fichier As String = Path.Combine(Directory.CreateDirectory(Path.Combine(DossierDonnees, "Couvertures")).FullName, "couverture-test.png")
                     Using image As New Bitmap(40, 60)
                         image.Save(fichier, Imaging.ImageFormat.Png)
                     End Using
                     ' FileName is preset and the dialog is answered with OK, so the preset file
                     ' is the one loaded.
                     accueil.OpenFileDialog1.FileName = fichier
                     Repondre(DialogResult.OK)
                     accueil.BtAvers.PerformClick()
                     accueil.SaveEnregistrement()
                     accueil.AfficherTout()
                     Assert.NotNull(accueil.AversPictureBox.Image)
                     Assert.IsType(Of Byte())(Fiches(accueil, "livres demo").Rows(0)("Avers"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Lends a record, restarts, then returns it. The lend writes the borrower, the lent flag 1 and
    ''' today's date. After the restart the button reads "Retour prêt", and the return clears the
    ''' flag, date and borrower and leaves the acquisition date unchanged.
    ''' </summary>
    <Fact>
    Public Sub PreterPuisRendreUnLivreApresUnRedemarrage()
        ' Declared outside both sessions, so the date read in the first can be compared in the
        ' second.
        Dim acquisLe As Date
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Prêté")
                     RepondreAvec(Sub(f)
                                      Dim dialogue = CType(f, Welvivia.Preter)
                                      dialogue.ComboEmprunteur.Text = "Paul"
                                  End Sub, DialogResult.OK)
                     accueil.Button4.PerformClick()
                     Dim fiche = Fiches(accueil, "livres demo").Rows(0)
                     Assert.Equal("Paul", fiche("Devises"))
                     Assert.Equal(1, fiche("Prété"))
                     Assert.Equal(Date.Today, CDate(fiche("PrétéLe")).Date)
                     acquisLe = CDate(fiche("DateAcquisition"))
                 End Sub)
        SurFilUI(Sub()
                     Dim accueil = Relancer(premiereActivation:=False)
                     Assert.Equal("Retour prêt", accueil.Button4.Text)
                     Repondre(DialogResult.Yes)
                     accueil.Button4.PerformClick()
                     Dim fiche = Fiches(accueil, "livres demo").Rows(0)
                     Assert.Equal(0, fiche("Prété"))
                     Assert.Equal(DBNull.Value, fiche("PrétéLe"))
                     ' A cleared borrower passes whether stored as DBNull or as an empty string,
                     ' since DBNull's ToString gives an empty string.
                     Assert.Equal("", If(fiche("Devises"), "").ToString())
                     ' The start and the return leave the fields nobody changed as they were.
                     Assert.Equal(acquisLe, CDate(fiche("DateAcquisition")))
                     Assert.Equal(0, accueil.MonnaieDataGridView.Rows(0).Cells("Prété").Value)
                     Assert.Equal("", accueil.DevisesComboBox.Text)
                     Assert.Equal("Prêter", accueil.Button4.Text)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Manual entry is clicked twice before any save. The first blank record must still be saved
    ''' with number 1, the second takes number 2 and the typed title, and no empty row may remain.
    ''' </summary>
    <Fact>
    Public Sub UneDeuxiemeNouvelleFicheAvantEnregistrementGardeLaPremiereNumerotee()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.SaisieManuelleToolStripMenuItem.PerformClick()
                     accueil.SaisieManuelleToolStripMenuItem.PerformClick()
                     accueil.TextBoxParticularite.Text = "Deuxième"
                     accueil.SaveEnregistrement()
                     ' Rows are ordered by Seq and joined as number, library and title. The first
                     ' title is empty, hence the trailing space in its expected string.
                     Assert.Equal({"1 livres demo ", "2 livres demo Deuxième"}, Fiches(accueil, "livres demo").Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("Seq"))).
                                  Select(Function(r) r("Seq").ToString() & " " & r("COL_TYPE").ToString() & " " & r("Particularite").ToString()).ToArray())
                     Assert.False(accueil.Presence_Lignes_Vides())
                 End Sub)
    End Sub

    ''' <summary>
    ''' With no borrower entered, OK must neither close the lend window nor lend the record. A timer
    ''' checks after 1000 ms that the window is still visible, then cancels it so the click can
    ''' return.
    ''' </summary>
    <Fact>
    Public Sub UnPretSansEmprunteurEstRefuseEtLaFenetreResteOuverte()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Prêté")
                     Dim resteOuverte As Boolean
                     Repondre(DialogResult.OK, DialogResult.OK)
                     Dim minuterie As New System.Windows.Forms.Timer() With {.Interval = 1000}
                     AddHandler minuterie.Tick, Sub()
                                                    minuterie.Stop()
                                                    Dim fenetre = Application.OpenForms.OfType(Of Welvivia.Preter)().FirstOrDefault()
                                                    resteOuverte = fenetre IsNot Nothing AndAlso fenetre.Visible
                                                    If fenetre IsNot Nothing Then fenetre.ButtonAnnuler.PerformClick()
                                                End Sub
                     minuterie.Start()
                     accueil.Button4.PerformClick()
                     Assert.True(resteOuverte)
                     Assert.Equal(0, If(Fiches(accueil, "livres demo").Rows(0)("Prété"), 0))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Record 2 is lent in the first session. After the restart, record 1's title is edited and
    ''' saved: the title must change and its borrower column must stay DBNull, so the save does not
    ''' carry record 2's lend over to record 1.
    ''' </summary>
    <Fact>
    Public Sub UnEnregistrementApresRedemarrageNEcritQueCeQuiAChange()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Jamais prêté")
                     NouvelleFiche(accueil, "Prêté")
                     RepondreAvec(Sub(f) CType(f, Welvivia.Preter).ComboEmprunteur.Text = "Jeanne", DialogResult.OK)
                     accueil.Button4.PerformClick()
                 End Sub)
        SurFilUI(Sub()
                     Dim accueil = Relancer(premiereActivation:=False)
                     accueil.NaviguerVersFiche(1)
                     accueil.TextBoxParticularite.Text = "Jamais prêté, relu"
                     accueil.SaveEnregistrement()
                     Dim fiche = Fiches(accueil, "livres demo").Select("Seq = 1")(0)
                     Assert.Equal("Jamais prêté, relu", fiche("Particularite"))
                     Assert.Equal(DBNull.Value, fiche("Devises"))
                 End Sub)
    End Sub

    ''' <summary>
    ''' With STRINGSORT preset, the reapply button must put that string into the binding source's
    ''' Sort. The grid titles must then read in descending order: Zola, Flaubert, Balzac.
    ''' </summary>
    <Fact>
    Public Sub ReappliquerLeDernierTriTrieLaGrilleCommeLaFoisPrecedente()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     NouvelleFiche(accueil, "Balzac")
                     NouvelleFiche(accueil, "Zola")
                     NouvelleFiche(accueil, "Flaubert")
                     accueil.STRINGSORT = "Particularite DESC"
                     accueil.ToolStripButton4.PerformClick()
                     Assert.Equal("Particularite DESC", accueil.MonnaieBindingSource.Sort)
                     Assert.Equal({"Zola", "Flaubert", "Balzac"}, accueil.MonnaieDataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Titre").Value)).ToArray())
                 End Sub)
    End Sub

    ''' <summary>
    ''' Forty-one rows put the database past the evaluation limit. A new-record attempt must then
    ''' open the order window, add nothing and leave STATUTLICENCE at 1.
    ''' </summary>
    <Fact>
    Public Sub AuDelaDe40FichesLaVersionEvaluationRefuseEtProposeLaCommande()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     ' Each insert gives Seq i, the demo library and the title T followed by i,
                     ' with every other column Nothing.
                     For i As Integer = 1 To 41
                         accueil.MonnaieTableAdapter.Insert(i, "livres demo", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, "T" & i, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                     Next
                     accueil.AfficherTout()
                     Dim commandeOuverte As Boolean
                     ' commandeOuverte becomes true only if the window handed to the action is a
                     ' Commander.
                     RepondreAvec(Sub(f) commandeOuverte = TypeOf f Is Welvivia.Commander, DialogResult.Yes, DialogResult.Cancel)
                     accueil.NouvelEnregistrement()
                     Assert.True(commandeOuverte)
                     ' The count stays 41: the refused attempt must not add a row.
                     Assert.Equal(41, accueil.MonnaieTableAdapter.CountDeMonnaie().Value)
                     Assert.Equal(1, accueil.STATUTLICENCE)
                 End Sub)
    End Sub
End Class

''' <summary>The repair that the save starts when the integrity check finds empty or duplicate records.</summary>
Public Class ReparationTests

    ''' <summary>
    ''' Five rows are inserted: two share Seq 1 in the same library, one has Seq 1 in another
    ''' library, and one has no Seq. After the empty rows and then the duplicates are removed, the
    ''' demo library keeps its first Seq 1 row and its Seq 2 row, the other library keeps its row,
    ''' and both checks report nothing.
    ''' </summary>
    <Fact>
    Public Sub LaReparationOteLesDoublonsEnGardantLePlusAncienEtLesFichesSansNumero()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim ajouter = Sub(seq As Integer?, titre As String, bibliotheque As String)
                                       accueil.MonnaieTableAdapter.Insert(seq, bibliotheque, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, titre, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
                                   End Sub
                     ajouter(1, "premier", "livres demo")
                     ' Same Seq and library as the row above but inserted later; this is the row
                     ' the duplicate removal drops.
                     ajouter(1, "copie", "livres demo")
                     ' The same Seq in another library is not a duplicate, so duplicates are
                     ' judged within one library.
                     ajouter(1, "autre bibliothèque", "romans")
                     ajouter(2, "deuxième", "livres demo")
                     ' A null Seq makes this the row the empty-row removal takes out.
                     ajouter(Nothing, "sans numéro", "livres demo")
                     Assert.True(accueil.Presence_Doublons())
                     Assert.True(accueil.Presence_Lignes_Vides())
                     accueil.Suppression_Lignes_vides()
                     accueil.Suppression_Doublons()
                     Assert.Equal({"deuxième", "premier"}, Fiches(accueil, "livres demo").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Particularite"))).OrderBy(Function(t) t).ToArray())
                     Assert.Single(Fiches(accueil, "romans").Rows)
                     Assert.False(accueil.Presence_Doublons())
                     Assert.False(accueil.Presence_Lignes_Vides())
                 End Sub)
    End Sub
End Class
