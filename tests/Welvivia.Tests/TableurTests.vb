Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>Export to a spreadsheet and import of a list from one, with the Excel stand-in.</summary>
Public Class TableurTests

    ''' <summary>A one-sheet .xlsx workbook of text cells, written as Excel writes one (inline strings).</summary>
    Private Shared Sub EcrireClasseur(fichier As String, lignes As String()())
        ' Builds the sheet XML in one pass: one row element per inner array, with the 1-based row
        ' number in its r attribute, so that the first inner array becomes the header row 1.
        Dim feuille As New StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
        For l As Integer = 0 To lignes.Length - 1
            feuille.Append("<row r=""" & (l + 1) & """>")
            For c As Integer = 0 To lignes(l).Length - 1
                ' Each cell is an inline string addressed by a single letter counted from A.
                ' Column index 2 in row index 0 gives C1. Only one letter is produced, so the
                ' references hold for up to 26 columns. Escape turns characters such as &, < and
                ' quotes into entities, so titles containing them stay well-formed XML.
                feuille.Append("<c r=""" & ChrW(AscW("A"c) + c) & (l + 1) & """ t=""inlineStr""><is><t>" & Security.SecurityElement.Escape(lignes(l)(c)) & "</t></is></c>")
            Next
            feuille.Append("</row>")
        Next
        feuille.Append("</sheetData></worksheet>")
        Const relations As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        ' Maps each package part path to its XML. The parts chain together: _rels/.rels points to
        ' xl/workbook.xml, whose own rels point to worksheets/sheet1.xml. [Content_Types].xml
        ' gives the workbook and sheet parts their spreadsheet content types.
        Dim parties As New Dictionary(Of String, String) From {
            {"[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>"},
            {"_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & relations & "/officeDocument"" Target=""xl/workbook.xml""/></Relationships>"},
            {"xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""" & relations & """><sheets><sheet name=""Feuil1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>"},
            {"xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & relations & "/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>"},
            {"xl/worksheets/sheet1.xml", feuille.ToString()}}
        ' ZipFile.Open in Create mode fails on an existing file, so a workbook left by an earlier
        ' run is removed first.
        If File.Exists(fichier) Then File.Delete(fichier)
        Using archive As ZipArchive = ZipFile.Open(fichier, ZipArchiveMode.Create)
            For Each partie In parties
                ' UTF8Encoding(False) writes no byte-order mark, so the XML declaration is the
                ' first thing in each entry.
                Using ecrivain As New StreamWriter(archive.CreateEntry(partie.Key).Open(), New UTF8Encoding(False))
                    ecrivain.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & partie.Value)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub UneListeExcelDevientDesFichesEnTrouvantLesColonnesParMotOuParLibelle()
        ' The header labels differ from the field names. Titre, Auteur and Nombre de pages are
        ' expected to land in Particularite, Pays and Diametre. Thèmes lands in NbTirage only
        ' because LIBELLE_MOTSCLES is set to that label just below.
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     accueil.LIBELLE_MOTSCLES = "Thèmes"
                     Dim fichier As String = Path.Combine(DossierDonnees, "liste.xlsx")
                     EcrireClasseur(fichier, {
                         ({"Titre", "Auteur", "Thèmes", "Nombre de pages"}),
                         ({"Germinal", "Zola", "mine", "592"}),
                         ({"Dune", "Herbert", "désert", "600"})})
                     RepondreFichier(fichier, DialogResult.OK)
                     accueil.ImporterDepuisExcelToolStripMenuItem.PerformClick()
                     ' The rows are sorted by Seq so that the assertions compare values in the
                     ' order of the sheet's lines.
                     Dim lues = Fiches(accueil, "livres demo").Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("Seq"))).ToList()
                     Assert.Equal({"Germinal", "Dune"}, lues.Select(Function(r) CStr(r("Particularite"))).ToArray())
                     Assert.Equal({"Zola", "Herbert"}, lues.Select(Function(r) CStr(r("Pays"))).ToArray())
                     Assert.Equal({"mine", "désert"}, lues.Select(Function(r) CStr(r("NbTirage"))).ToArray())
                     Assert.Equal({"592", "600"}, lues.Select(Function(r) CStr(r("Diametre"))).ToArray())
                     ' The expected list of Pays values is Herbert then Zola, which is
                     ' alphabetical rather than import order.
                     Assert.Equal({"Herbert", "Zola"}, Welvivia.FiltreSimples.ValeursDeLaListe("Pays"))
                     ' The binding source is expected to see both imported records.
                     Assert.Equal(2, accueil.MonnaieBindingSource.Count)
                 End Sub)
    End Sub

    <Fact>
    Public Sub LExportExcelEcritLesColonnesChoisiesDansLOrdreChoisi()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     EnregistrerFiches(accueil, "Germinal", "Dune")
                     ' The options dialog is answered by code. It checks Titre plus whatever item
                     ' sits at index 0. It then selects index 1 and moves it up.
                     RepondreAvec(Sub(f)
                                      Dim choix = CType(f, Welvivia.Options_Excel)
                                      For i As Integer = 0 To choix.ListeColonnes.Items.Count - 1
                                          ' The expected header, Titre then Num, follows from that
                                          ' move: the checked item at index 1 rises above the one
                                          ' at index 0.
                                          choix.ListeColonnes.SetItemChecked(i, choix.ListeColonnes.Items(i).ToString() = "Titre" OrElse i = 0)
                                      Next
                                      choix.ListeColonnes.SelectedIndex = 1
                                      choix.ButtonMonter.PerformClick()
                                  End Sub, DialogResult.OK)
                     accueil.ToolStripMenuItem11.PerformClick()
                     ' The export is read back as text lines of double-quoted values separated by
                     ' semicolons.
                     Dim lignes = File.ReadAllLines(Microsoft.Office.Interop.Excel.Application.DernierFichier)
                     Assert.Equal("""Titre"";""Num""", lignes(0))
                     ' The Num values 1 and 2 are expected to follow the order in which the two
                     ' records were saved.
                     Assert.Contains("""Germinal"";""1""", lignes)
                     Assert.Contains("""Dune"";""2""", lignes)
                 End Sub)
    End Sub

    <Fact>
    Public Sub DesCouverturesImporteesAvecLaListeRessortentALExport()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim fichier As String = Path.Combine(DossierDonnees, "couvertures.xlsx")
                     Dim lignes As New List(Of String()) From {({"Titre", "Image"})}
                     ' Each title gets its own 300 by 450 PNG in the data folder, and the sheet's
                     ' Image column holds that file's full path.
                     For Each titre In {"Germinal", "Nana", "Dune"}
                         Dim image As String = Path.Combine(DossierDonnees, titre & ".png")
                         Using couverture As New Drawing.Bitmap(300, 450)
                             couverture.Save(image, Drawing.Imaging.ImageFormat.Png)
                         End Using
                         lignes.Add({titre, image})
                     Next
                     EcrireClasseur(fichier, lignes.ToArray())
                     RepondreFichier(fichier, DialogResult.OK)
                     accueil.ImporterDepuisExcelToolStripMenuItem.PerformClick()
                     ' After the import, every record's Avers field must hold a byte array,
                     ' meaning the image file's path was replaced by stored data.
                     Assert.All(Fiches(accueil, "livres demo").Rows.Cast(Of DataRow)(), Sub(r) Assert.IsType(Of Byte())(r("Avers")))
                     RepondreAvec(Sub(f)
                                      Dim choix = CType(f, Welvivia.Options_Excel)
                                      For i As Integer = 0 To choix.ListeColonnes.Items.Count - 1
                                          choix.ListeColonnes.SetItemChecked(i, choix.ListeColonnes.Items(i).ToString() = "Titre" OrElse i = 0)
                                      Next
                                      ' CheckImages asks the export to include the covers as well
                                      ' as the checked columns.
                                      choix.CheckImages.Checked = True
                                  End Sub, DialogResult.OK)
                     accueil.ToolStripMenuItem11.PerformClick()
                     Dim feuille = File.ReadAllLines(Microsoft.Office.Interop.Excel.Application.DernierFichier)
                     For Each numero In {1, 2, 3}
                         ' The covers are expected as JPEG files numbered 1 to 3 in an sc folder
                         ' under the temp path. Each file's full path must appear, in quotes, on
                         ' some line of the exported sheet.
                         Dim couverture As String = Path.Combine(Path.GetTempPath(), "sc", numero & ".jpg")
                         Assert.True(File.Exists(couverture))
                         Assert.Contains(feuille, Function(l) l.Contains("""" & couverture & """"))
                     Next
                 End Sub)
    End Sub

    ''' <summary>A one-table .ods file of text cells, each row ending in repeated empty cells as Calc writes them.</summary>
    Private Shared Sub EcrireOds(fichier As String, lignes As String()())
        Dim contenu As New StringBuilder("<office:document-content xmlns:office=""urn:oasis:names:tc:opendocument:xmlns:office:1.0"" xmlns:table=""urn:oasis:names:tc:opendocument:xmlns:table:1.0"" xmlns:text=""urn:oasis:names:tc:opendocument:xmlns:text:1.0""><office:body><office:spreadsheet><table:table table:name=""Feuille1"">")
        For Each ligne In lignes
            contenu.Append("<table:table-row>")
            For Each valeur In ligne
                contenu.Append("<table:table-cell><text:p>" & Security.SecurityElement.Escape(valeur) & "</text:p></table:table-cell>")
            Next
            ' Every row ends with one empty cell repeated three times, which the import must not
            ' turn into extra values or columns.
            contenu.Append("<table:table-cell table:number-columns-repeated=""3""/></table:table-row>")
        Next
        contenu.Append("</table:table></office:spreadsheet></office:body></office:document-content>")
        If File.Exists(fichier) Then File.Delete(fichier)
        Using archive As ZipArchive = ZipFile.Open(fichier, ZipArchiveMode.Create)
            ' The archive holds only content.xml, with no manifest or mimetype entry, so the
            ' import has to work from that part alone.
            Using ecrivain As New StreamWriter(archive.CreateEntry("content.xml").Open(), New UTF8Encoding(False))
                ecrivain.Write(contenu.ToString())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OpenOfficeCalcImporteUneListeEtExporteLesColonnesChoisies()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim fichier As String = Path.Combine(DossierDonnees, "liste.ods")
                     ' The column order here, Auteur before Titre, is the reverse of the Excel
                     ' test. Titre is still expected in Particularite and Auteur in Pays.
                     EcrireOds(fichier, {({"Auteur", "Titre"}), ({"Zola", "Germinal"}), ({"Herbert", "Dune"})})
                     RepondreFichier(fichier, DialogResult.OK)
                     accueil.ImporterDepuisOpenOfficeCalcToolStripMenuItem.PerformClick()
                     Dim lues = Fiches(accueil, "livres demo").Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("Seq"))).ToList()
                     Assert.Equal({"Germinal", "Dune"}, lues.Select(Function(r) CStr(r("Particularite"))).ToArray())
                     Assert.Equal({"Zola", "Herbert"}, lues.Select(Function(r) CStr(r("Pays"))).ToArray())
                     RepondreAvec(Sub(f)
                                      Dim choix = CType(f, Welvivia.Options_Excel)
                                      For i As Integer = 0 To choix.ListeColonnes.Items.Count - 1
                                          ' Only the Titre and Auteur items are checked, whatever
                                          ' their position in the list.
                                          choix.ListeColonnes.SetItemChecked(i, {"Titre", "Auteur"}.Contains(choix.ListeColonnes.Items(i).ToString()))
                                      Next
                                  End Sub, DialogResult.OK)
                     accueil.ToolStripMenuItem12.PerformClick()
                     Dim lignes = File.ReadAllLines(Welvivia.OpenOffice.Desktop.DernierFichier)
                     ' Three lines are expected: one header and one line per imported record.
                     Assert.Equal(3, lignes.Length)
                     ' The two data lines are joined because the test does not fix which of them
                     ' holds Germinal.
                     Assert.Contains("""Germinal""", lignes(1) & lignes(2))
                     ' After the export, the stored setting read here is expected to be O.
                     Assert.Equal("O", GetSetting("RxField", "ListItem", "TEXP", ""))
                 End Sub)
    End Sub
End Class
