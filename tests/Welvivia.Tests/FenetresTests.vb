Imports System.Drawing
Imports System.IO
Imports System.Reflection

''' <summary>The cover mosaic, the image files and the unlock request.</summary>
Public Class FenetresTests

    ''' <summary>
    ''' Creates and saves one record with a title and an author. With avecCouverture, a blank 30 by
    ''' 40 bitmap goes into the cover box and SAVE_IMAGE is set, so the save also writes the image.
    ''' </summary>
    Private Shared Sub Fiche(accueil As Welvivia.Accueil, titre As String, auteur As String, Optional avecCouverture As Boolean = False)
        accueil.NouvelEnregistrement()
        accueil.TextBoxParticularite.Text = titre
        accueil.PaysComboBox.Text = auteur
        If avecCouverture Then
            accueil.AversPictureBox.Image = New Bitmap(30, 40)
            accueil.SAVE_IMAGE = True
        End If
        accueil.SaveEnregistrement()
    End Sub

    ''' <summary>
    ''' Three records, only one with a cover, still give three thumbnails. After a search on the
    ''' author field, only the one matching record is left, and the window title names the searched
    ''' value.
    ''' </summary>
    <Fact>
    Public Sub LaMosaiqueMontreLesFichesDeLaGrilleEtSuitLaRecherche()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "Germinal", "Zola", True)
                     Fiche(accueil, "Nana", "Zola")
                     Fiche(accueil, "Dune", "Herbert")
                     accueil.CouverturesMosaïqueToolStripMenuItem.PerformClick()
                     Dim recap = accueil.FrmRecap
                     Assert.Equal(3, recap.Vignettes.Controls.Count)
                     ' The search window gets its field and value before OK. The search runs
                     ' through the menu item, and Afficher then redraws the summary from the
                     ' filtered data.
                     RepondreAvec(Sub(f)
                                      Dim recherche = CType(f, Welvivia.FiltreSimples)
                                      recherche.ComboChamp.SelectedItem = "Auteur"
                                      recherche.ComboValeur.Text = "Herbert"
                                  End Sub, DialogResult.OK)
                     accueil.ParChampsToolStripMenuItem.PerformClick()
                     recap.Afficher()
                     Assert.Single(recap.Vignettes.Controls)
                     Assert.Contains("Herbert", recap.Text)
                     ' One click on the plus button must bring the cover height to 160.
                     recap.ButtonPlus.PerformClick()
                     Assert.Equal(160, recap.HauteurCouverture)
                 End Sub)
    End Sub

    ''' <summary>
    ''' The summary window is opened in table mode and left open. Choosing the mosaic menu item must
    ''' then switch that same window to covers mode, which the title prefix shows.
    ''' </summary>
    <Fact>
    Public Sub LaFenetreDesCouverturesLaisseeOuverteSuitLeModeDuMenu()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "Germinal", "Zola")
                     accueil.TableauRécapitulatifToolStripMenuItem.PerformClick()
                     Attendre()
                     accueil.Activate()
                     Attendre()
                     accueil.CouverturesMosaïqueToolStripMenuItem.PerformClick()
                     Attendre()
                     Assert.StartsWith("Couvertures - ", accueil.FrmRecap.Text)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Record 2 is current while the first thumbnail is clicked, so the click must move the grid
    ''' and the form to record 1. The activation sequence reproduces a click that first brings the
    ''' summary window to the front.
    ''' </summary>
    <Fact>
    Public Sub UnClicSurUneCouvertureQuiActiveLaFenetreOuvreSaFiche()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "Germinal", "Zola", True)
                     Fiche(accueil, "Dune", "Herbert", True)
                     accueil.TableauRécapitulatifToolStripMenuItem.PerformClick()
                     Attendre()
                     Dim recap = accueil.FrmRecap
                     ' Record 1's cover, while record 2, the last saved, is shown.
                     Dim couverture = recap.Vignettes.Controls(0).Controls.OfType(Of PictureBox)().Single()
                     ' The main window active, then the click on the cover activates the summary.
                     accueil.Activate()
                     Attendre()
                     recap.Activate()
                     Attendre()
                     ' The thumbnail must still exist after the activations; otherwise the click
                     ' below would act on a disposed control.
                     Assert.False(couverture.IsDisposed)
                     ' OnClick is protected, so it is called through reflection to raise the Click
                     ' event as a mouse click would.
                     GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(couverture, {EventArgs.Empty})
                     Assert.Equal(1, CInt(accueil.MonnaieDataGridView.CurrentRow.Cells("Num").Value))
                     Assert.Equal("Germinal", accueil.TextBoxParticularite.Text)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Two records, only the first with a cover. The chosen folder must then hold exactly one file,
    ''' 1.jpg, and nothing for the record without an image.
    ''' </summary>
    <Fact>
    Public Sub UnFichierImageParFicheQuiAUneCouverture()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiche(accueil, "Germinal", "Zola", True)
                     Fiche(accueil, "Nana", "Zola")
                     Dim dossier As String = Path.Combine(DossierDonnees, "Images")
                     ' The folder is typed into the generator window and its button pressed.
                     ' Cancel and OK are the answers for the windows that come after.
                     RepondreAvec(Sub(f)
                                      CType(f, Welvivia.GenererImages).TextDossier.Text = dossier
                                      CType(f, Welvivia.GenererImages).ButtonGenerer.PerformClick()
                                  End Sub, DialogResult.Cancel, DialogResult.OK)
                     accueil.GénérerFichierImageToolStripMenuItem.PerformClick()
                     Assert.Equal({"1.jpg"}, Directory.GetFiles(dossier).Select(Function(f) Path.GetFileName(f)).ToArray())
                 End Sub)
    End Sub

    ''' <summary>
    ''' A wrong code goes through the unlock window with the request button pressed first. After a
    ''' rerun of the load logic, STATUTLICENCE must stay 1 and the title must still say évaluation.
    ''' </summary>
    <Fact>
    Public Sub UnCodeDeDeverrouillageFauxLaisseLaCopieEnEvaluation()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     RepondreAvec(Sub(f)
                                      ' "Demander le code" hands the request to the system's mail handler, and the window stays.
                                      CType(f, Welvivia.deve).ButtonDemander.PerformClick()
                                      CType(f, Welvivia.deve).TextCode.Text = "12345-67890"
                                  End Sub, DialogResult.OK)
                     accueil.DéverrouillageToolStripMenuItem.PerformClick()
                     ' AR is checked once right after the click and again after the wait, where it
                     ' must be empty.
                     Assert.Equal("12345-67890", accueil.AR)
                     Attendre()
                     Assert.Equal("", accueil.AR)
                     ' OnLoad is protected, so reflection reruns the form's load handling without
                     ' showing the window again.
                     GetType(Form).GetMethod("OnLoad", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(accueil, {EventArgs.Empty})
                     Assert.Equal(1, accueil.STATUTLICENCE)
                     Assert.Contains("évaluation", accueil.Text)
                 End Sub)
    End Sub
End Class
