' Imports a list of books from the first worksheet of an Excel workbook into the current
' collection's table, one record per data row. After the user picks a file, Excel is started
' through COM interop and row 1 is scanned to map header names to fields. Then the last data row
' is found and each row's cells are read and normalised. New author, publisher, genre, collection
' and appreciation values are added to their lookup tables through an OleDb connection, and the
' record is inserted through the table adapter, with its image if given. The thread culture is
' en-US from the start until the end, and the OleDb connection stays open throughout.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.IO
Imports System.Threading

Partial Public Class Accueil

    ''' <summary>
    ''' Does the whole import in one call. It returns without importing if the dialog is cancelled,
    ''' Excel cannot be started or the workbook cannot be opened. Otherwise it reads every data row,
    ''' tries one insert per row into the current collection, and finally reports how many inserts
    ''' succeeded.
    ''' </summary>
    Private Sub ImporterListeDepuisExcel()

        'Numéros des colonnes du fichier Excel
        Dim ColTitre, ColAuteur, ColEditeur, ColGenre, ColCollection, ColTome As Integer
        Dim ColSurTome, ColResume, ColMotsCles, ColParticularite, ColAppreciation, ColNbPages As Integer
        Dim ColISBN, ColDateAcquisition, ColPrix, ColAnneeParution, ColLien, ColVlu As Integer
        Dim ColLu, ColNotes, ColAcheter, ColNbExemplaires, ColPossession, ColImage As Integer

        ' Per-row values are kept as text and passed as text to the insert queries. A field whose
        ' column is absent is never reassigned, so tome, total tomes, read flag and wish-list flag
        ' stay at "0" and the text fields stay "" for every row. Copies and possession get their
        ' defaults further down.
        Dim Titretmp As String = ""
        Dim Auteurtmp As String = ""
        Dim Editeurtmp As String = ""
        Dim Genretmp As String = ""
        Dim Collectiontmp As String = ""
        Dim Tometmp As String = "0"
        Dim SurTometmp As String = "0"
        Dim SynopsisTmp As String = ""
        Dim KeywordTmp As String = ""
        Dim ParticulariteTmp As String = ""
        Dim AppreciationTmp As String = ""
        Dim NbPagesTmp As String = ""
        Dim ISBNTmp As String = ""
        Dim LieuAcquisitionTmp As String = ""
        Dim ImageTmp As String = ""
        Dim DateAcquisitionTmp As String = ""
        Dim PrixAcquisitionTmp As String = ""
        Dim AnneeParutionTmp As String = ""
        Dim LienTmp As String = ""
        Dim ExemplairesTmp As String = "0"
        Dim StockTmp As String = "0"
        Dim VluTmp As String = "0"
        Dim CommentaireTmp As String = ""
        Dim ListeDeSouhaitTmp As String = "0"
        Dim PartenaireTmp As String = ""
        ' Compt counts rows whose insert threw. ImportOK decides whether the current row's image
        ' is stored.
        Dim ImportOK As Boolean
        Dim i, Iligne As Integer
        ' These hold the joined text of columns 1 to 8 for the current row and the three rows
        ' after it, used only to find where the data ends.
        Dim mm, BB As String
        Dim CC, DD As String
        Dim Compt As Integer = 0
        Dim Ligne As Integer = 2
        Dim Col As Integer
        Dim tmp As String
        ' Each flag is set when the import adds a value to a lookup table, so that only the
        ' matching drop-down lists are reloaded at the end.
        Dim NewPays As Boolean = False
        Dim NewCategorie As Boolean = False
        Dim NewGenre As Boolean = False
        Dim NewCollection As Boolean = False
        Dim NewAppreciation As Boolean = False
        Dim myReader As OleDbDataReader
        ' The connection is opened before the file dialog and stays open for the whole import. One
        ' command object reuses it for all lookup-table queries.
        Dim myConnection As New OleDbConnection
        myConnection.ConnectionString = CNXSTRING

        Dim myCommandInsert As New OleDbCommand
        myConnection.Open()

        Dim usCulture As CultureInfo
        usCulture = CultureInfo.CreateSpecificCulture("en-US")
        ' The whole import runs under en-US so that numbers and dates read from cells become
        ' text with "." decimals and month/day order. The price, tome and date conversions
        ' below rely on this. Every way out of this method sets the culture to fr-FR
        ' afterwards and closes the connection, so any new early exit must do the same.
        Thread.CurrentThread.CurrentCulture = usCulture

        Dim MesDocuments As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The folder of the last imported file is read back from the saved settings so the dialog
        ' opens there. My Documents is the value used when nothing has been saved yet.
        Dim PathForChoix As String = GetSetting("ValvoTix", "ListItem", "CHFE", MesDocuments)

        OpenFileDialog1.Title = "Importer une liste de livres depuis un fichier Excel"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.InitialDirectory = PathForChoix
        OpenFileDialog1.Filter = "Fichier Excel (*.XLS;*.XLSX)|*.XLS;*.XLSX" + "|All files (*.*)|*.*"
        ' Cancelling the dialog skips everything down to the final connection close and culture
        ' reset.
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim ExcelFile As String = OpenFileDialog1.FileName
            ' The folder of the chosen file is saved for the next time the dialog opens.
            SaveSetting("ValvoTix", "ListItem", "CHFE", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName))

            Dim xlApp As Excel.Application
            Try
                ' Excel is started through COM interop. A failed start is tried once more before
                ' the user is told to check or repair the installation and the method leaves.
                xlApp = New Excel.ApplicationClass
            Catch ex As Exception
                Try
                    xlApp = New Excel.ApplicationClass
                Catch ex2 As Exception
                    MsgBox("Vérifiez si Excel est correctement installé sur votre PC." + vbCrLf + vbCrLf +
                           "Si oui, il est probablement nécessaire de réparer votre suite Office" + vbCrLf +
                           "par le panneau de configuration de Windows, rubrique 'Programmes et fonctionnalités' :" + vbCrLf +
                           "-Cliquez sur le nom 'Microsoft Office', puis sur 'Modifier'." + vbCrLf +
                           "-Cliquez sur l'option 'Réparer', puis sur 'Continuer'.", vbOKOnly + vbInformation, "Excel ne répond pas")

                    usCulture = CultureInfo.CreateSpecificCulture("fr-FR")
                    Thread.CurrentThread.CurrentCulture = usCulture
                    myConnection.Close()
                    Exit Sub
                End Try
            End Try

            ' Large files only trigger a warning. A file over 1,000,000 bytes still imports; the
            ' user is just told it may take minutes.
            Dim fInfo As New IO.FileInfo(ExcelFile)
            Dim Taille As Integer = fInfo.Length
            If Taille > 1000000 Then
                MsgBox("Le fichier est volumineux." + vbCrLf + "L'opération peut prendre plusieurs minutes" + vbCrLf + "Merci de patienter pendant le traitement", vbInformation, "Information")
            End If


            Dim xlWorkBook As Excel.Workbook
            Try

                ' If the workbook cannot be opened, the method leaves after quitting the Excel
                ' instance started above.
                xlWorkBook = xlApp.Workbooks.Open(ExcelFile)
            Catch ex As Exception
                MsgBox("Format de fichier non valide (un fichier excel au format XLS ou XLSX requis)" + vbCrLf + "ou Excel incorrectement installé (module manquant)")

                usCulture = CultureInfo.CreateSpecificCulture("fr-FR")
                Thread.CurrentThread.CurrentCulture = usCulture
                xlApp.Quit()
                myConnection.Close()
                Exit Sub
            End Try
            ' Only the first worksheet is read; other sheets in the workbook are ignored.
            Dim xlWorksheet As Excel.Worksheet = xlWorkBook.Worksheets(1)

            xlApp.Visible = False

            ' SaveEnregistrement is called before the import touches the grid or the table.
            SaveEnregistrement()

            'Récupération de l'emplacement de la valeur titre, auteur, particularité etc  
            'Dans le fichier Excel (ou est-ce que ces valeurs sont stockées)
            Col = 1
            ' Walks row 1 left to right. Blank headers are skipped, and the scan ends once the
            ' column index reaches 80, so only columns 1 to 79 can be mapped. Each header is
            ' tested against the fields in the order below. The first test that matches assigns
            ' the column and jumps to x, so one header never fills two fields. If two columns
            ' match the same field, the later column wins.
            Do
                ' Trim turns a numeric header into text, and an empty cell gives "", so it counts
                ' as blank.
                tmp = LCase(Trim(xlWorksheet.Cells(1, Col).value))
                Do While tmp = "" And Col < 80
                    Col += 1
                    tmp = LCase(Trim(xlWorksheet.Cells(1, Col).value))
                Loop
                If Col >= 80 Then Exit Do
                'Mots clés
                If (LIBELLE_MOTSCLES = "") Then
                    If tmp.Contains("mot") And tmp.Contains("clé") Then
                        ColMotsCles = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_MOTSCLES)) Then
                        ColMotsCles = Col : GoTo x
                    End If
                End If
                'Particularité
                If (LIBELLE_PARTICULARITE = "") Then
                    If tmp.Contains("particularit") Then
                        ColParticularite = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_PARTICULARITE)) Then
                        ColParticularite = Col : GoTo x
                    End If
                End If
                'Appréciation
                If (LIBELLE_APPRECIATION = "") Then
                    If tmp.Contains("appreciat") Or tmp.Contains("appréciat") Then
                        ColAppreciation = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_APPRECIATION)) Then
                        ColAppreciation = Col : GoTo x
                    End If
                End If
                ' Nombre de pages
                If (LIBELLE_NBPAGES = "") Then
                    ' The page test runs before the copies and tome tests. "Nombre de pages" maps
                    ' here, while "Nombre de tomes" has no "page" and goes on.
                    If (tmp.Contains("nb") Or tmp.Contains("nbre") Or tmp.Contains("nombre")) And tmp.Contains("page") Then
                        ColNbPages = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_NBPAGES)) Then
                        ColNbPages = Col : GoTo x
                    End If
                End If

                ' "notes" = Commentaire
                If (LIBELLE_NOTESPERSO = "") Then
                    If tmp.Contains("notes") Then
                        ColNotes = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_NOTESPERSO)) Then
                        ColNotes = Col : GoTo x
                    End If
                End If
                ' Nombre d'exemplaires
                If (LIBELLE_NBEXEMPLAIRES = "") Then
                    If (tmp.Contains("nb") Or tmp.Contains("nbre") Or tmp.Contains("nombre")) And tmp.Contains("exemplaire") Then
                        ColNbExemplaires = Col : GoTo x
                    End If
                Else
                    If tmp.Contains(LCase(LIBELLE_NBEXEMPLAIRES)) Then
                        ColNbExemplaires = Col : GoTo x
                    End If
                End If
                ' Date d'acquisition
                If (LIBELLE_DATEACQUISITION = "") Then
                    ' A header needs both "date" and "acquisition". "Date de parution" does not
                    ' match here and is left for the year-of-publication test, which needs
                    ' "parution" with "annee" or "année".
                    If tmp.Contains("date") And tmp.Contains("acquisition") Then
                        ColDateAcquisition = Col : GoTo x
                    End If
                Else
                    If (tmp.Contains(LCase(LIBELLE_DATEACQUISITION))) Then
                        ColDateAcquisition = Col : GoTo x
                    End If
                End If
                ' Any header containing "lien" is the link column. This test has no custom label
                ' and runs before every fixed-name test below.
                If tmp.Contains("lien") Then
                    ColLien = Col : GoTo x
                End If
                ' Title and author need the exact header after trimming and lowercasing. "Titre"
                ' matches but "Titre du livre" does not.
                If tmp = "titre" Then
                    'Titre
                    ColTitre = Col
                    GoTo x
                End If
                If tmp = "auteur" Or tmp = "auteurs" Or tmp = "auteur(s)" Then
                    'Auteur
                    ColAuteur = Col
                    GoTo x
                End If
                ' And binds tighter than Or here, so "maison" and "dition" must both appear.
                ' "Maison d'édition" matches that way, as do the four exact spellings.
                If tmp = "editeur" Or tmp = "éditeur" Or tmp = "edition" Or tmp = "édition" Or tmp.Contains("maison") And tmp.Contains("dition") Then
                    'Editeur
                    ColEditeur = Col
                    GoTo x
                End If
                If tmp.Contains("genre") Then
                    'Genre
                    ColGenre = Col
                    GoTo x
                End If
                If tmp.Contains("collection") Then
                    'Collection
                    ColCollection = Col
                    GoTo x
                End If
                ' Only an exact "tome" is the volume number. "Nombre de tomes" fails this test and
                ' becomes the total-volumes column in the next one, as does a header that is just
                ' "sur".
                If Trim(tmp) = "tome" Then
                    'Noter le tome
                    ColTome = Col
                    GoTo x
                End If
                If (tmp.Contains("nb") Or tmp.Contains("nbre") Or tmp.Contains("nombre")) And tmp.Contains("tome") Or Trim(tmp) = "sur" Then
                    'Le nombre total de tome
                    ColSurTome = Col
                    GoTo x
                End If

                If tmp.Contains("resum") Or tmp.Contains("résum") Then
                    'Résumé
                    ColResume = Col
                    GoTo x
                End If

                If (tmp.Contains("isbn")) Then
                    'ISBN
                    ColISBN = Col
                    GoTo x
                End If

                If tmp.Contains("prix") Then
                    'price
                    ColPrix = Col
                    GoTo x
                End If

                If (tmp.Contains("annee") Or tmp.Contains("année")) And tmp.Contains("parution") Then
                    'Date parution
                    ColAnneeParution = Col
                    GoTo x
                End If

                If tmp.Contains("acheter") Then
                    ColAcheter = Col
                    GoTo x
                End If

                If tmp.Contains("possession") Then
                    ColPossession = Col
                    GoTo x
                End If

                ' Exact match only. A substring test on "lu" would also catch headers such as
                ' "valeur".
                If tmp = "lu" Or tmp = "livre lu" Then
                    ColLu = Col
                    GoTo x
                End If

                If tmp.Contains("image") Then
                    ColImage = Col
                    GoTo x
                End If


' Every header, matched or not, ends here and the scan moves to the next column. Unmatched headers
' are ignored.
x:                  Col += 1
            Loop


            'On affiche la progression de l'import. 
            'Traitement 0%
            ProgressionImport.Show()
            ' The progress window is shown at 0 % while the grid is prepared and the end row is
            ' found.
            ProgressionImport.Lb.Text = "Initialisation en cours - Veuillez patienter SVP"
            ProgressionImport.LabelPourcent.Text = "0 %"
            ' gèrer le cas d'une fiche vide contenue dans l'application elle même
            If MonnaieTableAdapter.CountWelviviaType(NOM_WELVIVIA_COURANTE).Value = 1 Then
                Try
                    If MonnaieDataGridView.CurrentRow.Cells("Titre").Value = "" And MonnaieDataGridView.CurrentRow.Cells("Auteur").Value = "" And MonnaieDataGridView.CurrentRow.Cells("Editeur").Value = "" Then
                        MonnaieBindingSource.RemoveCurrent()
                        Validate()
                        MonnaieBindingSource.EndEdit()
                        MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
                        SequenceTableAdapter.MettreAJourSequence(0, NOM_WELVIVIA_COURANTE)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' At least one of these twelve columns must be present. A sheet with only price,
            ' dates, link, notes, copies, possession, wish list, volume or image columns gets the
            ' message instead. Closing Excel and restoring the culture still run after the If.
            If ColTitre = 0 And ColAuteur = 0 And ColEditeur = 0 And ColGenre = 0 And ColCollection = 0 And ColResume = 0 And ColMotsCles = 0 And ColParticularite = 0 And ColAppreciation = 0 And ColNbPages = 0 And ColISBN = 0 And ColLu = 0 Then
                MsgBox("Le fichier ne contient aucune colonne à importer." + vbCrLf + vbCrLf + "-Le tableau doit comporter au moins une colonne ayant pour titre TITRE, AUTEUR, EDITEUR, GENRE, COLLECTION, ou ISBN" + vbCrLf + vbCrLf + "-L'entête (titres des colonnes) doit obligatoirement être située sur la toute première ligne du tableau.")
            Else
                Dim j As Integer = 0
                Ligne = 2
                ' Finds the end of the data. Starting at row 2, a row ends the data only when it
                ' and the next three rows are all blank in columns 1 to 8; j is that first blank
                ' row. If rows 2 to 10 hold data and rows 11 to 14 are blank, j is 11 and rows 2
                ' to 10 are read. Text beyond column 8 does not count when testing for blanks.
                Do
                    mm = Trim(xlWorksheet.Cells(Ligne, 1).value) + Trim(xlWorksheet.Cells(Ligne, 2).value) + Trim(xlWorksheet.Cells(Ligne, 3).value) + Trim(xlWorksheet.Cells(Ligne, 4).value) + Trim(xlWorksheet.Cells(Ligne, 5).value) + Trim(xlWorksheet.Cells(Ligne, 6).value) + Trim(xlWorksheet.Cells(Ligne, 7).value) + Trim(xlWorksheet.Cells(Ligne, 8).value)
                    If mm = "" Then
                        BB = Trim(xlWorksheet.Cells(Ligne + 1, 1).value) + Trim(xlWorksheet.Cells(Ligne + 1, 2).value) + Trim(xlWorksheet.Cells(Ligne + 1, 3).value) + Trim(xlWorksheet.Cells(Ligne + 1, 4).value) + Trim(xlWorksheet.Cells(Ligne + 1, 5).value) + Trim(xlWorksheet.Cells(Ligne + 1, 6).value) + Trim(xlWorksheet.Cells(Ligne + 1, 7).value) + Trim(xlWorksheet.Cells(Ligne + 1, 8).value)
                        If BB = "" Then
                            CC = Trim(xlWorksheet.Cells(Ligne + 2, 1).value) + Trim(xlWorksheet.Cells(Ligne + 2, 2).value) + Trim(xlWorksheet.Cells(Ligne + 2, 3).value) + Trim(xlWorksheet.Cells(Ligne + 2, 4).value) + Trim(xlWorksheet.Cells(Ligne + 2, 5).value) + Trim(xlWorksheet.Cells(Ligne + 2, 6).value) + Trim(xlWorksheet.Cells(Ligne + 2, 7).value) + Trim(xlWorksheet.Cells(Ligne + 2, 8).value)
                            If CC = "" Then
                                DD = Trim(xlWorksheet.Cells(Ligne + 3, 1).value) + Trim(xlWorksheet.Cells(Ligne + 3, 2).value) + Trim(xlWorksheet.Cells(Ligne + 3, 3).value) + Trim(xlWorksheet.Cells(Ligne + 3, 4).value) + Trim(xlWorksheet.Cells(Ligne + 3, 5).value) + Trim(xlWorksheet.Cells(Ligne + 3, 6).value) + Trim(xlWorksheet.Cells(Ligne + 3, 7).value) + Trim(xlWorksheet.Cells(Ligne + 3, 8).value)
                                If DD = "" Then
                                    j = Ligne
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                    Ligne += 1
                Loop

                Ligne = 2
                ' Reads rows 2 to j - 1. If j is 2, the loop does not run and nothing is imported.
                Do While Ligne < j
                    ' When ComboBoxCategorie.Tag is "0" or STATUTLICENCE is 1, the count from
                    ' CountDeMonnaie is taken before each row. The loop stops once that count is
                    ' above 40. The message reports Ligne - 2, the number of rows handled before
                    ' this one.
                    If ComboBoxCategorie.Tag = "0" Or STATUTLICENCE = 1 Then
                        i = MonnaieTableAdapter.CountDeMonnaie
                        'Si version gratuite est limitée à 40 fiches
                        If i > 40 Then
                            Dim msg As String = MsgBox("La version d'évaluation est limitée à 40 fiches, toutes bibliothèques confondues." + vbCrLf + "Seules les" + Str(Ligne - 2) + " première(s) ligne(s) du fichier ont été importées" + vbCrLf + "Pour enlever cette limitation, vous devez acheter la version complète (nombre de fiches illimité)." + vbCrLf + "Désirez vous acheter la version complète ?", vbYesNo, "Version d'évaluation")
                            If msg = vbYes Then Commander.ShowDialog()
                            Exit Do
                        End If
                    End If

                    ' The grid is sorted ascending on the Num column before each row is read.
                    MonnaieDataGridView.Sort(Num, System.ComponentModel.ListSortDirection.Ascending)

                    ' When STATUTLICENCE is 3, a count above 60 stops the loop and calls
                    ' Showmsgpi, but only when vval() and VCOMP are both False.
                    If STATUTLICENCE = 3 Then
                        'cette section est exectuée pour la version comp
                        i = MonnaieTableAdapter.CountDeMonnaie
                        If i > 60 Then
                            'Si la licence n'est pas VIP ou COMPETITION alors
                            'limitation à 60 fiches
                            If vval() = False Then
                                If VCOMP = False Then
                                    Showmsgpi()
                                    Exit Do
                                End If
                            End If
                        End If
                    End If


                    ' Every text field is trimmed and cut to the MaxLength of the form control the
                    ' code pairs with it. With a MaxLength of 50, a 70-character title keeps its
                    ' first 50 characters.
                    If ColTitre > 0 Then
                        Titretmp = Trim(xlWorksheet.Cells(Ligne, ColTitre).value)
                        Titretmp = Mid(Titretmp, 1, TextBoxParticularite.MaxLength)
                    End If

                    If ColAuteur > 0 Then

                        Auteurtmp = Trim(xlWorksheet.Cells(Ligne, ColAuteur).value)
                        ' Author, publisher, genre, collection and appreciation also go through
                        ' RemplacerCrochet and lose every "^" before truncation. These cleaned
                        ' values are the ones looked up in the reference tables below.
                        Auteurtmp = RemplacerCrochet(Auteurtmp)
                        Auteurtmp = Replace(Auteurtmp, "^", "")
                        Auteurtmp = Mid(Auteurtmp, 1, PaysComboBox.MaxLength)
                    End If

                    If ColEditeur > 0 Then
                        Editeurtmp = Trim(xlWorksheet.Cells(Ligne, ColEditeur).value)
                        Editeurtmp = RemplacerCrochet(Editeurtmp)
                        Editeurtmp = Replace(Editeurtmp, "^", "")
                        Editeurtmp = Mid(Editeurtmp, 1, ComboBoxCategorie.MaxLength)
                    End If

                    If ColGenre > 0 Then
                        Genretmp = Trim(xlWorksheet.Cells(Ligne, ColGenre).value)
                        Genretmp = RemplacerCrochet(Genretmp)
                        Genretmp = Replace(Genretmp, "^", "")
                        Genretmp = Mid(Genretmp, 1, MatièreComboBox.MaxLength)
                    End If

                    If ColCollection > 0 Then
                        Collectiontmp = Trim(xlWorksheet.Cells(Ligne, ColCollection).value)
                        Collectiontmp = RemplacerCrochet(Collectiontmp)
                        Collectiontmp = Replace(Collectiontmp, "^", "")
                        Collectiontmp = Mid(Collectiontmp, 1, ComboBoxEtat.MaxLength)
                    End If

                    If ColTome > 0 Then
                        Tometmp = Trim(xlWorksheet.Cells(Ligne, ColTome).value)
                        ' Val reads the leading number and ignores the rest. "3 bis" gives "3",
                        ' while "" or "abc" gives "0". Tome and total tomes are therefore always
                        ' numeric text.
                        Tometmp = Val(Mid(Tometmp, 1, TxtBoxPage.MaxLength)).ToString
                    End If

                    If ColSurTome > 0 Then
                        SurTometmp = Trim(xlWorksheet.Cells(Ligne, ColSurTome).value)
                        SurTometmp = Val(Mid(SurTometmp, 1, txtboxRangee.MaxLength)).ToString
                    End If

                    If ColResume > 0 Then
                        SynopsisTmp = Trim(xlWorksheet.Cells(Ligne, ColResume).value)
                        SynopsisTmp = Mid(SynopsisTmp, 1, NotesTextBox.MaxLength)
                    End If

                    If ColMotsCles > 0 Then
                        'mots clés
                        KeywordTmp = Trim(xlWorksheet.Cells(Ligne, ColMotsCles).value)
                        KeywordTmp = Mid(KeywordTmp, 1, txtboxNbTirages.MaxLength)
                    End If

                    If ColParticularite > 0 Then
                        'particularité
                        ParticulariteTmp = Trim(xlWorksheet.Cells(Ligne, ColParticularite).value)
                        ParticulariteTmp = Mid(ParticulariteTmp, 1, TextBoxGraveur.MaxLength)
                    End If

                    If ColAppreciation > 0 Then
                        AppreciationTmp = Trim(xlWorksheet.Cells(Ligne, ColAppreciation).value)
                        AppreciationTmp = RemplacerCrochet(AppreciationTmp)
                        AppreciationTmp = Replace(AppreciationTmp, "^", "")
                        AppreciationTmp = Mid(AppreciationTmp, 1, CouleurComboBox.MaxLength)
                    End If

                    If ColNbPages > 0 Then
                        'nombre de pages
                        NbPagesTmp = Trim(xlWorksheet.Cells(Ligne, ColNbPages).value)
                        NbPagesTmp = Mid(NbPagesTmp, 1, TxtboxDiametre.MaxLength)
                    End If

                    If ColISBN > 0 Then
                        'isbn
                        ISBNTmp = Trim(xlWorksheet.Cells(Ligne, ColISBN).value)
                        ' Dashes and spaces are removed before truncation, so "978-2-07-036822-8"
                        ' becomes "9782070368228".
                        ISBNTmp = Replace(ISBNTmp, "-", "")
                        ISBNTmp = Replace(ISBNTmp, " ", "")
                        ISBNTmp = Mid(ISBNTmp, 1, TextBoxClasseur.MaxLength)
                    End If

                    If ColPrix > 0 Then
                        'Prix acquisition
                        PrixAcquisitionTmp = Trim(xlWorksheet.Cells(Ligne, ColPrix).value)
                        ' A price typed as text with a French comma is converted: "12,50" becomes
                        ' "12.50". Numeric cells already give "." under en-US.
                        PrixAcquisitionTmp = PrixAcquisitionTmp.Replace(",", ".") 'La culture est en-US pendant l'import
                        PrixAcquisitionTmp = Mid(PrixAcquisitionTmp, 1, ValeurEstimeeTextBox.MaxLength)
                    End If

                    If ColAnneeParution > 0 Then
                        'Année de parution
                        AnneeParutionTmp = Trim(xlWorksheet.Cells(Ligne, ColAnneeParution).value)
                        AnneeParutionTmp = Mid(AnneeParutionTmp, 1, txtBoxPosition.MaxLength)
                    End If

                    If ColLien > 0 Then
                        'Lien
                        LienTmp = Trim(xlWorksheet.Cells(Ligne, ColLien).value)
                        LienTmp = Mid(LienTmp, 1, txtboxPoid.MaxLength)
                    End If

                    If ColNotes > 0 Then
                        'commentaire
                        CommentaireTmp = Trim(xlWorksheet.Cells(Ligne, ColNotes).value)
                        CommentaireTmp = Mid(CommentaireTmp, 1, TextBoxCommentaires.MaxLength)
                    End If

                    If ColLu > 0 Then
                        'Cette ligne récupère la valeur lue pour la consolider 
                        'dans la base Access
                        VluTmp = LCase(Trim(xlWorksheet.Cells(Ligne, ColLu).value))
                        ' The read flag is "1" only for "oui" in any letter case. Anything else,
                        ' including an empty cell, stores "0". The wish-list and possession flags
                        ' below follow the same rule.
                        If VluTmp = "oui" Then
                            VluTmp = "1"
                        Else
                            VluTmp = "0"
                        End If
                    End If

                    If ColAcheter > 0 Then
                        ListeDeSouhaitTmp = LCase(Trim(xlWorksheet.Cells(Ligne, ColAcheter).value))
                        If ListeDeSouhaitTmp = "oui" Then
                            ListeDeSouhaitTmp = "1"
                        Else
                            ListeDeSouhaitTmp = "0"
                        End If
                    End If

                    If ColNbExemplaires > 0 Then
                        ExemplairesTmp = Trim(xlWorksheet.Cells(Ligne, ColNbExemplaires).value)
                        ' The number of copies goes through Val like the tome, so "2 ex." gives
                        ' "2".
                        ExemplairesTmp = Val(Mid(ExemplairesTmp, 1, QuantitéTextBox.MaxLength)).ToString
                    End If


                    If ColPossession > 0 Then
                        'possession 
                        StockTmp = LCase(Trim(xlWorksheet.Cells(Ligne, ColPossession).value))
                        If StockTmp = "oui" Then
                            StockTmp = "1"
                        Else
                            StockTmp = "0"
                        End If
                    End If

                    If ColImage > 0 Then
                        ' The image text is treated as a file path. It is used only after a
                        ' successful insert and only if that file exists.
                        ImageTmp = Trim(xlWorksheet.Cells(Ligne, ColImage).value)
                    End If


                    If ColDateAcquisition > 0 Then
                        'Date acquisition
                        Try
                            ' The cell text is parsed under en-US, then the resulting date is
                            ' turned back into en-US text by the assignment. An empty cell gives
                            ' "", which cannot be parsed, so the catch sets Nothing and the row
                            ' goes through the insert without a date.
                            DateAcquisitionTmp = Convert.ToDateTime(Trim(xlWorksheet.Cells(Ligne, ColDateAcquisition).value))
                        Catch ex As Exception
                            DateAcquisitionTmp = Nothing
                        End Try

                    End If

                    'Ajoute dans les tables de référence les valeurs qui n'y existent pas encore
                    myCommandInsert.Connection = myConnection
                    ' The command is rebound to the shared connection on every row and serves all
                    ' five lookup checks below.
                    myCommandInsert.CommandType = CommandType.Text

                    ' All five lookups follow one pattern. A single parameter fills the ? in both
                    ' the SELECT and the INSERT, so the INSERT reuses it without being re-added.
                    ' The reader is closed before ExecuteNonQuery because ADO.NET refuses a
                    ' command on a connection with an open reader. Errors are swallowed, so a
                    ' failed lookup does not stop the row's insert.
                    Try
                        ' Authors go to table Pays, publishers to Categorie, genres to Matière,
                        ' collections to Etat and appreciations to Couleur. An empty value is not
                        ' looked up.
                        If Not Auteurtmp = "" Then
                            myCommandInsert.Parameters.Clear()
                            myCommandInsert.Parameters.AddWithValue("@Valeur", Auteurtmp)
                            myCommandInsert.CommandText = "SELECT * FROM Pays where Pays like ?;"
                            myReader = myCommandInsert.ExecuteReader
                            If Not myReader.HasRows Then
                                NewPays = True
                                myReader.Close()


                                myCommandInsert.CommandText = "INSERT INTO Pays (Pays) VALUES (?)"
                                myCommandInsert.ExecuteNonQuery()
                            Else
                                myReader.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If Not Editeurtmp = "" Then
                            myCommandInsert.Parameters.Clear()
                            myCommandInsert.Parameters.AddWithValue("@Valeur", Editeurtmp)

                            myCommandInsert.CommandText = "SELECT * FROM Categorie where Categorie like ?;"
                            myReader = myCommandInsert.ExecuteReader
                            If Not myReader.HasRows Then
                                NewCategorie = True
                                myReader.Close()

                                myCommandInsert.CommandText = "INSERT INTO Categorie (Categorie) VALUES (?)"
                                myCommandInsert.ExecuteNonQuery()
                            Else
                                myReader.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If Not Genretmp = "" Then
                            myCommandInsert.Parameters.Clear()
                            myCommandInsert.Parameters.AddWithValue("@Valeur", Genretmp)

                            myCommandInsert.CommandText = "SELECT * FROM Matière where Matière like ?;"
                            myReader = myCommandInsert.ExecuteReader
                            If Not myReader.HasRows Then
                                NewGenre = True
                                myReader.Close()

                                myCommandInsert.CommandText = "INSERT INTO Matière (Matière) VALUES (?)"
                                myCommandInsert.ExecuteNonQuery()
                            Else
                                myReader.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If Not Collectiontmp = "" Then
                            myCommandInsert.Parameters.Clear()
                            myCommandInsert.Parameters.AddWithValue("@Valeur", Collectiontmp)

                            myCommandInsert.CommandText = "SELECT * FROM Etat where Etat like ?;"
                            myReader = myCommandInsert.ExecuteReader
                            If Not myReader.HasRows Then
                                NewCollection = True
                                myReader.Close()

                                myCommandInsert.CommandText = "INSERT INTO Etat (Etat) VALUES (?)"
                                myCommandInsert.ExecuteNonQuery()
                            Else
                                myReader.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try


                    Try
                        If Not AppreciationTmp = "" Then
                            myCommandInsert.Parameters.Clear()
                            myCommandInsert.Parameters.AddWithValue("@Valeur", AppreciationTmp)

                            myCommandInsert.CommandText = "SELECT * FROM Couleur where Couleur like ?;"
                            myReader = myCommandInsert.ExecuteReader
                            If Not myReader.HasRows Then
                                NewAppreciation = True
                                myReader.Close()

                                myCommandInsert.CommandText = "INSERT INTO Couleur (Couleur) VALUES (?)"
                                myCommandInsert.ExecuteNonQuery()
                            Else
                                myReader.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try


                    'Valeur par défaut quand pas de valeur en colonne
                    If ColNbExemplaires <= 0 Then
                        'Nb Exemplaire
                        If Not NBEXEMPLAIRES_DEFAUT = "None" Then
                            ' Without a copies column, every row gets NBEXEMPLAIRES_DEFAUT, or "0"
                            ' when that setting is "None".
                            ExemplairesTmp = NBEXEMPLAIRES_DEFAUT
                        Else
                            ExemplairesTmp = "0"
                        End If
                    End If
                    ' Without a possession column, every row gets "1" only when POSSESSION_DEFAUT
                    ' is exactly "Oui", and "0" otherwise.
                    If ColPossession <= 0 Then
                        'Possession
                        If POSSESSION_DEFAUT = "Oui" Then
                            StockTmp = "1"
                        Else
                            StockTmp = "0"
                        End If
                    End If

                    ' Ligne is advanced before the insert. From here on, Ligne - 2 counts the rows
                    ' handled so far, this one included.
                    Ligne += 1

                    'On affiche la progression de l'import 
                    ProgressionImport.Show()
                    ' All three displays share one ratio. With j = 12, after the first row Ligne
                    ' is 3, so the bar is 1 / 10 × 100 = 10, the label reads "1 lignes importées
                    ' sur 10" and the percentage shows "10 %". j - 2 is at least 1 inside this
                    ' loop.
                    ProgressionImport.ProgressBar1.Value = ((((Ligne - 2) / (j - 2)) * 100))
                    ProgressionImport.Lb.Text = Trim((Ligne - 2).ToString) + " lignes importées sur " + (j - 2).ToString
                    ProgressionImport.LabelPourcent.Text = Math.Round((Ligne - 2) / (j - 2) * 100) & " %"
                    ProgressionImport.Select()

                    ProgressionImport.Refresh()

                    Try
                        ' The record number is one more than the value ScalarQuery returns for the
                        ' current collection. The query is tried twice, and 1 is used if both
                        ' attempts throw.
                        Iligne = MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE) + 1
                    Catch ex As Exception
                        Try
                            Iligne = MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE) + 1
                        Catch ex2 As Exception
                            Iligne = 1
                        End Try
                    End Try

                    ImportOK = True
                    Try
                        ' A Nothing string equals "" in VB comparison, so a date that failed to
                        ' parse also takes the insert without a date.
                        If DateAcquisitionTmp <> "" Then
                            ' The two insert queries take the same values in the same order,
                            ' except that this one also takes the acquisition date.
                            MonnaieTableAdapter.InsertDepuisExcel_1(Iligne, NOM_WELVIVIA_COURANTE, Titretmp, Auteurtmp, Editeurtmp, Genretmp,
                                                                Collectiontmp, SynopsisTmp, KeywordTmp, ParticulariteTmp, AppreciationTmp, NbPagesTmp,
                                                                ISBNTmp, ExemplairesTmp, StockTmp,
                                                                DateAcquisitionTmp, PrixAcquisitionTmp, AnneeParutionTmp, LienTmp,
                                                                Tometmp, SurTometmp, VluTmp, CommentaireTmp, ListeDeSouhaitTmp)

                        Else
                            MonnaieTableAdapter.InsertDepuisExcel_2SansDate(Iligne, NOM_WELVIVIA_COURANTE, Titretmp, Auteurtmp, Editeurtmp, Genretmp, Collectiontmp,
                                                                SynopsisTmp, KeywordTmp, ParticulariteTmp, AppreciationTmp, NbPagesTmp, ISBNTmp,
                                                                ExemplairesTmp, StockTmp, PrixAcquisitionTmp, AnneeParutionTmp, LienTmp,
                                                                Tometmp, SurTometmp, VluTmp, CommentaireTmp, ListeDeSouhaitTmp)
                        End If
                    Catch ex As Exception
                        'Cet erreur de bord pourrait arriver avec des fichiers mal formattés 
                        Compt = Compt + 1
                        ' A failed insert counts against the success total and skips the image
                        ' step for this row. The loop then moves on to the next row.
                        ImportOK = False
                    End Try
                    If ImportOK = True Then
                        'On insert en base l'image qui existerait dans la fiche à importer
                        Try
                            If Not ImageTmp = "" Then
                                If My.Computer.FileSystem.FileExists(ImageTmp) Then
                                    ' The image file is stored against the same record number and
                                    ' collection as the inserted row. Any error here is ignored.
                                    InsertImage(Iligne, NOM_WELVIVIA_COURANTE, ImageTmp)
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                Loop

            End If


            ' The progress window is closed on both paths: the rows were imported, or no column
            ' was found.
            ProgressionImport.Close()

            'Cette ligne est obligatoire pour la refermeture de fichier Excel
            xlWorkBook.Close(, , )

            ' Excel is released and quit on both paths, so the instance started above does not
            ' outlive the method.
            xlWorksheet = Nothing
            xlApp.Quit()
            xlApp = Nothing

            'Raffraichit les listes si  élément nouveau a été ajouté
            If NewPays = True Then RafraichirListeAuteur()
            ' Each drop-down list is reloaded only if the import added a value to its lookup
            ' table.
            If NewCategorie = True Then RafraichirListeEditeur()
            If NewGenre = True Then RafraichirListeGenre()
            If NewCollection = True Then RafraichirListeCollection()
            If NewAppreciation = True Then RafraichirListeAppreciation()

            Try
                ' The grid's table is refilled for the current collection so the new rows appear.
                ' A failure here is ignored.
                MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
            Catch ex As Exception
            End Try
            MonnaieTableAdapter.Dispose()

            ' Ligne - 2 rows were handled and Compt of them failed. If j is 12 and two inserts
            ' threw, Ligne is 12 and the message reports 8. After the no-column message Ligne is
            ' still 2, so nothing is shown.
            If Ligne - 2 - Compt > 0 Then
                AfficherTout(True)
                MsgBox(Str(Ligne - 2 - Compt) + " ligne(s) importée(s) avec succès")
            End If
        End If
        ' Reached on every path that does not leave early, including a cancelled dialog.
        myConnection.Close()
        ' fr-FR is set whatever culture was active before the method started.
        usCulture = CultureInfo.CreateSpecificCulture("fr-FR")
        Thread.CurrentThread.CurrentCulture = usCulture
    End Sub

End Class
