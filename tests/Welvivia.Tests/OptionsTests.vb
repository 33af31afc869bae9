Imports System.IO
Imports System.Drawing
Imports System.Drawing.Printing

''' <summary>The options window and the printing of the table.</summary>
Public Class OptionsTests

    Private Shared Sub Fiches(accueil As Welvivia.Accueil, nombre As Integer)
        ' Saves nombre records titled "Livre 1" to "Livre n"; for example, 3 gives Livre 1, Livre
        ' 2 and Livre 3.
        EnregistrerFiches(accueil, Enumerable.Range(1, nombre).Select(Function(i) "Livre " & i).ToArray())
    End Sub

    <Fact>
    Public Sub LesOptionsCacheUnChampEtRenommentUnLibelleAnnulerNeChangeRien()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     RepondreAvec(Sub(f)
                                      Dim options = CType(f, Welvivia.Options)
                                      ' Check box 1 maps to grid column 2, to PaysComboBox and to
                                      ' the setting key "HFR 2", as the assertions below show.
                                      options.ChampsAffiches(1).Checked = False
                                      options.Reglages("LIB8").Text = "Thèmes"
                                      options.Reglages("SDEV").Text = "$"
                                  End Sub, DialogResult.OK)
                     accueil.PersonnaliserToolStripMenuItem.PerformClick()
                     Assert.False(accueil.MonnaieDataGridView.Columns(2).Visible)
                     Assert.False(accueil.PaysComboBox.Visible)
                     Assert.Equal("False", GetSetting("RxField", "ListItem", "HFR 2", ""))
                     Assert.Equal("Thèmes", accueil.LIBELLE_MOTSCLES)
                     Assert.Equal("$", accueil.SYMBOLE_DEVISE)
                     ' The check box is set back to True but the answer is Cancel, so the column
                     ' stays hidden and the stored setting keeps "False".
                     RepondreAvec(Sub(f) CType(f, Welvivia.Options).ChampsAffiches(1).Checked = True, DialogResult.Cancel)
                     accueil.PersonnaliserToolStripMenuItem.PerformClick()
                     Assert.False(accueil.MonnaieDataGridView.Columns(2).Visible)
                     Assert.Equal("False", GetSetting("RxField", "ListItem", "HFR 2", ""))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LOngletChoisiParLeMenuMontreSaPage()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim vues As New List(Of String)
                     For Each menu In {accueil.ParametresToolStripMenuItem, accueil.ValeursParDéfautToolStripMenuItem}
                         ' Each menu item opens the Options window. Only the tab pages left
                         ' Visible are joined, so each entry lists exactly the pages that the
                         ' window shows.
                         RepondreAvec(Sub(f) vues.Add(String.Join(",", CType(f, Welvivia.Options).TabControl1.TabPages.Cast(Of Control).Where(Function(p) p.Visible).Select(Function(p) p.Text))), DialogResult.Cancel)
                         menu.PerformClick()
                     Next
                     Assert.Equal({"Paramètres", "Valeurs par défaut"}, vues)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LeTableauSImprimeSurPlusieursPagesChaqueFicheUneFois()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiches(accueil, 35)
                     ' The printer draws the grid of the 35 records onto whatever Graphics it is
                     ' given; here no print job is involved.
                     Dim imprimante As New Welvivia.DataGridViewPrinter(accueil.MonnaieDataGridView, accueil.MyPrintDocument, True, True, "Mes livres",
                                                                       New Font("Tahoma", 18, FontStyle.Bold), Color.Black, True)
                     Dim lignes As New List(Of Integer)
                     ' An 827 by 1169 pixel bitmap serves as the page surface.
                     Using page As New Bitmap(827, 1169), g As Graphics = Graphics.FromImage(page)
                         Dim suite As Boolean = True
                         ' DrawDataGridView returns whether rows remain for another page. The loop
                         ' stops when it returns False, and the cap of 20 pages keeps a call that
                         ' never returns False from looping forever.
                         While suite AndAlso lignes.Count < 20
                             suite = imprimante.DrawDataGridView(g, 20)
                             ' LignesDeLaPage is read after each call, giving the row count of
                             ' that page.
                             lignes.Add(imprimante.LignesDeLaPage)
                         End While
                     End Using
                     Assert.True(lignes.Count > 1)
                     ' A total of exactly 35 means that no record was skipped or drawn twice
                     ' across the pages.
                     Assert.Equal(35, lignes.Sum())
                     ' Every page but the last holds the same number of rows. For example, with 30
                     ' rows on page 1 the pages would hold 30 and then 5.
                     Assert.True(lignes.Take(lignes.Count - 1).All(Function(n) n = lignes(0)))
                 End Sub)
    End Sub

    <Fact>
    Public Sub LApercuDuTableauPasseParLeTitreEtLaTailleChoisis()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiches(accueil, 3)
                     RepondreAvec(Sub(f)
                                      ' avant fills the Options_Impression window, which OK
                                      ' accepts. The Cancel closes the next modal window that the
                                      ' menu opens.
                                      Dim choix = CType(f, Welvivia.Options_Impression)
                                      choix.TextTitre.Text = "Ma bibliothèque"
                                      choix.TaillePolice.Value = 10
                                  End Sub, DialogResult.OK, DialogResult.Cancel)
                     accueil.AperçuAvantImpressionToolStripMenuItem.PerformClick()
                     ' The chosen title is stored under the setting "TIT" and also becomes the
                     ' document name checked below.
                     Assert.Equal("Ma bibliothèque", GetSetting("RxField", "ListItem", "TIT", ""))
                     Assert.Equal(10, accueil.TAILLE_POLICE)
                     Assert.Equal("Ma bibliothèque", accueil.MyPrintDocument.DocumentName)
                     ' PreviewPrintController renders the pages in memory instead of sending them
                     ' to a printer; 3 records must fit on one page.
                     Dim apercu As New PreviewPrintController()
                     accueil.MyPrintDocument.PrintController = apercu
                     accueil.MyPrintDocument.Print()
                     Assert.Single(apercu.GetPreviewPageInfo())
                 End Sub)
    End Sub
    <Fact>
    Public Sub LeTableauImprimeApresSonApercuArriveSurLImprimanteAvecSesCases()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiches(accueil, 3)
                     ' The PDF printer (cups-pdf) writes the jobs into ~/PDF of the home that CUPS knows.
                     Dim dossier As String = "/root/PDF"
                     ' Starts the window one second early so that a PDF stamped within the same
                     ' second as the click still counts.
                     Dim debut As Date = Date.Now.AddSeconds(-1)
                     ' Passes through the preview first: OK to its options window, then Cancel to
                     ' the window that follows.
                     Repondre(DialogResult.OK, DialogResult.Cancel)
                     accueil.AperçuAvantImpressionToolStripMenuItem.PerformClick()
                     ' The print path needs two OKs, one for the options window and one for the
                     ' next modal window.
                     Repondre(DialogResult.OK, DialogResult.OK)
                     accueil.ImprimerToolStripMenuItem.PerformClick()
                     Dim pdf As String = Nothing
                     ' Polls up to 60 times at 500 ms, that is 30 seconds, because the printing
                     ' system writes the file in the background.
                     For essai As Integer = 1 To 60
                         ' Only files written since debut count, so a PDF left by an earlier run
                         ' is ignored.
                         If Directory.Exists(dossier) Then pdf = Directory.GetFiles(dossier, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= debut)
                         If pdf IsNot Nothing Then Exit For
                         Threading.Thread.Sleep(500)
                     Next
                     Assert.NotNull(pdf)
                     ' The page as an image: the table's rows and lines are there, not only its title.
                     Dim image As String = Path.Combine(Path.GetTempPath(), "welvivia-page")
                     ' pdftoppm at 50 dpi with -singlefile writes image & ".png" without a page
                     ' suffix, which is the exact name opened next.
                     Process.Start(New ProcessStartInfo("pdftoppm", "-r 50 -png -singlefile " & pdf & " " & image) With {.UseShellExecute = False}).WaitForExit()
                     Using page As New Bitmap(image & ".png")
                         ' Counts the pixel rows that hold at least one pixel with brightness
                         ' below 0.5. A title alone would ink few rows, so more than 15 means that
                         ' the grid was drawn.
                         Dim lignesEncrees As Integer = Enumerable.Range(0, page.Height).Count(Function(y) Enumerable.Range(0, page.Width).Any(Function(x) page.GetPixel(x, y).GetBrightness() < 0.5))
                         Assert.True(lignesEncrees > 15, lignesEncrees & " inked lines")
                         ' Landscape (the window's default): the table reaches the right margin, its last column printed.
                         Assert.True(page.Width > page.Height)
                         ' Finds the rightmost pixel column holding a dark pixel; beyond 85% of
                         ' the width, the last column of the table reached the page.
                         Dim droite As Integer = Enumerable.Range(0, page.Width).Last(Function(x) Enumerable.Range(0, page.Height).Any(Function(y) page.GetPixel(x, y).GetBrightness() < 0.5))
                         Assert.True(droite > page.Width * 0.85, droite & " of " & page.Width)
                     End Using
                 End Sub)
    End Sub

    <Fact>
    Public Sub LaFicheCouranteSApercoitSurUnePage()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Fiches(accueil, 2)
                     ' avant clicks ButtonApercu inside the Impression window. The preview it
                     ' opens takes the second Cancel from a later tick, and the Impression window
                     ' then takes the first.
                     RepondreAvec(Sub(f) CType(f, Welvivia.Impression).ButtonApercu.PerformClick(), DialogResult.Cancel, DialogResult.Cancel)
                     accueil.ToolStripButton11.PerformClick()
                     Dim apercu As New PreviewPrintController()
                     accueil.pDoc.PrintController = apercu
                     ' Printing pDoc through a preview controller yields one page for the current
                     ' record.
                     accueil.pDoc.Print()
                     Assert.Single(apercu.GetPreviewPageInfo())
                 End Sub)
    End Sub
End Class
