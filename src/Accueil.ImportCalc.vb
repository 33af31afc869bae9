' Imports a list of books from the first sheet of an Excel or OpenOffice Calc file into the
' current collection, reading the cells through OpenOffice COM automation. The single method lets
' the user pick a file and opens it in a hidden window. It maps the captions in row 1 to 1-based
' column numbers, counts data rows until it meets four blank rows in a row, then reads each row,
' trims and truncates its fields, and inserts the record through MonnaieTableAdapter. Along the
' way, one shared OleDb connection adds unseen author, publisher, genre, collection and
' appreciation values to their lookup tables. A progress form is updated after each row, and at
' the end only the combo lists that received new entries are reloaded before the grid is refilled.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Web.WebView2
Imports Microsoft.Web.WebView2.Core
Imports System.CodeDom.Compiler
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.ComponentModel
Imports Newtonsoft.Json

Partial Public Class Accueil

    ''' <summary>
    ''' The connection is opened before the file dialog. Every exit shown closes it: a cancelled
    ''' dialog, OpenOffice missing, an unreadable file, and the normal end.
    ''' </summary>
    Private Sub ImporterListeDepuisOffice()
        ' Each Col variable holds the 1-based sheet column of a recognised header, or 0 when that
        ' header is absent. Every cell read therefore uses Col - 1, because getcellbyposition
        ' takes zero-based column and row indexes.
        Dim ColTitre, ColAuteur, ColEditeur, ColGenre, ColCollection, ColTome, ColNbTome, ColResume, ColMotsCles, ColParticularite, ColAppreciation, ColNbPages, ColISBN, ColDateAcquisition, ColPrix, ColAnneeParution, ColLien, ColTitreOriginal, ColLu, ColNotes, ColAcheter, ColNbExemplaires, ColPossession, ColImage As Integer
        Dim Titre2 As String = ""
        Dim Auteur2 As String = ""
        Dim Editeur2 As String = ""
        Dim Genre2 As String = ""
        Dim Collection2 As String = ""
        ' The tome, volume count, quantity, possession, read and to-buy values start at "0"
        ' because the insert always passes them through CInt, even when their column is missing
        ' from the sheet.
        Dim Tome2 As String = "0"
        Dim Nbtome2 As String = "0"
        Dim Resume2 As String = ""
        Dim MotsCles2 As String = ""
        Dim Particularit2 As String = ""
        Dim Appreciation2 As String = ""
        Dim NbPages2 As String = ""
        Dim ISBN2 As String = ""
        Dim DateAcquisition2 As String = ""
        Dim Prix2 As String = ""
        Dim AnneeParution2 As String = ""
        Dim Lien2 As String = ""
        Dim TitreOriginal2 As String = ""
        Dim ImageCouverture2 As String = ""
        Dim Quantite2 As String = "0"
        Dim Possession2 As String = "0"
        Dim Lu2 As String = "0"
        Dim Commentaires2 As String = ""
        Dim AAcheter2 As String = "0"
        Dim Poids2 As String = ""
        Dim Ok As Boolean
        Dim Nbl, NumSequence As Integer
        Dim V1, V2, V3, V4 As String
        ' On importe les données depuis la 2ème ligne
        Dim Ligne As Integer = 2
        ' Counts rows whose insert threw. It is subtracted from the processed rows in the final
        ' success message.
        Dim NoErreur As Integer = 0
        Dim ValeurCell As Integer
        Dim ValeurCellString As String
        Dim NbColonnes As Integer

        ' Each flag is set when some row added a new value to the matching lookup table, so that
        ' only those combo lists are reloaded after the loop.
        Dim definitivoInsert As Boolean = False
        Dim definitivoInsertCAT As Boolean = False
        Dim definitivoInsertEtat As Boolean = False
        Dim definitivoInsertMat As Boolean = False
        Dim definitivoInsertCouleur As Boolean = False

        Dim dr As OleDbDataReader

        Dim conn As New OleDbConnection
        conn.ConnectionString = CNXSTRING
        Dim cmd As New OleDbCommand

        conn.Open()

        '-------- Fonction à initialiser à chaque début de la sub --------------
        Dim LibelleMotsCles2 As String = ""
        Dim oki As Boolean = True

        '--------------------------------------------------------------------

        Dim oServiceManager As Object ' com.sun.star.lang.XMultiServiceFactory
        Dim oDesktop As Object ' com.sun.star.frame.XDesktop
        Dim ObjDoc As Object ' com.sun.star.frame.XFrame
        Dim oSheet As Object ' com.sun.star.sheet.XSpreadsheet
        Dim mPropertyValue(-1) As Object

        Dim MonChemin As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        ' The start folder comes from the registry setting CHFE, with My Documents as the
        ' fallback; it is rewritten with the chosen file's folder as soon as a file is picked.
        Dim DefaultFolder = GetSetting("ValvoTix", "ListItem", "CHFE", MonChemin)
        OpenFileDialog1.Title = "Importer une liste de livres depuis un fichier Excel ou Open Office"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.InitialDirectory = DefaultFolder
        OpenFileDialog1.Filter = "Fichier Excel ou OpenOffice calc (*.XLS;*.XLSX;*.ODS)|*.XLS;*.XLSX;*.ODS|All files (*.*)|*.*"
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Dim PathFile As String = OpenFileDialog1.FileName
            SaveSetting("ValvoTix", "ListItem", "CHFE", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName))

            Dim args(-1) As Object

            Try
                ' Connection à OpenOffice
                oServiceManager = CreateObject("com.sun.star.ServiceManager", "")
                oDesktop = oServiceManager.createInstance("com.sun.star.frame.Desktop")
            Catch ex As Exception
                oki = False
            End Try
            If oki = False Then
                MsgBox("Cette fonction nécessite OpenOffice Calc sur votre PC." & vbCrLf & "Vérifiez que l'application est correctement installée.")
                conn.Close()
                Exit Sub
            End If

            '- Contrôle de taille de fichier
            Dim fi As New System.IO.FileInfo(PathFile)
            ' The size check only warns about a long run; the import continues whatever the size.
            Dim tailleDefichier As Integer = fi.Length
            If tailleDefichier > 1000000 Then
                MsgBox("Le fichier est volumineux." & vbCrLf & "L'opération peut prendre plusieurs minutes" & vbCrLf & "Merci de patienter pendant le traitement", MsgBoxStyle.Information, "Information")
            End If

            Try
                ObjDoc = oDesktop.loadComponentFromURL("file:///" & PathFile, "_blank", 0, args)
                ' Hides the OpenOffice window, so the user sees no spreadsheet while cells are
                ' read.
                ObjDoc.CurrentController.Frame.ContainerWindow.setVisible(False)
                oSheet = ObjDoc.Sheets.getByIndex(0)
            Catch ex As Exception
                ' Any failure to load the document, reach its frame or get a sheet ends the import
                ' before any database change.
                MsgBox("format de fichier non valide")
                conn.Close()
                Exit Sub
            End Try

            SaveEnregistrement()

            ' Recherche du champ d'ENTETE -------------------------
            ValeurCell = 0
            ' Scans row 1 from column index 0 and assigns each recognised caption to its Col
            ' variable. For example, "Auteur(s)" in column C (index 2) gives ColAuteur = 3.
            Do
                ValeurCellString = LCase(Trim(oSheet.getcellbyposition(ValeurCell, 0).String))
                ' Blank captions are skipped, so gaps between headers are allowed. The scan stops
                ' once the index reaches 80, so a caption at index 80 or beyond is never seen.
                While ValeurCellString = "" And ValeurCell < 80
                    ValeurCell = ValeurCell + 1
                    ValeurCellString = LCase(Trim(oSheet.getcellbyposition(ValeurCell, 0).String))
                End While
                If ValeurCell >= 80 Then Exit Do

                ' The ElseIf order matters, since each caption takes only the first branch it
                ' matches. The configurable labels are tested first: when a LIBELLE_ value is set,
                ' the caption must contain it in lowercase; when it is empty, the built-in
                ' keywords apply. With LIBELLE_NBPAGES empty, "Nombre de pages" contains "nombre"
                ' and "page" and becomes ColNbPages.
                If If(LIBELLE_MOTSCLES = "", ValeurCellString.Contains("mot") And ValeurCellString.Contains("clé"), ValeurCellString.Contains(LCase(LIBELLE_MOTSCLES))) Then
                    ColMotsCles = ValeurCell + 1
                ElseIf If(LIBELLE_PARTICULARITE = "", ValeurCellString.Contains("particularit"), ValeurCellString.Contains(LCase(LIBELLE_PARTICULARITE))) Then
                    ColParticularite = ValeurCell + 1
                ElseIf If(LIBELLE_APPRECIATION = "", ValeurCellString.Contains("appreciat") Or ValeurCellString.Contains("appréciat"), ValeurCellString.Contains(LCase(LIBELLE_APPRECIATION))) Then
                    ColAppreciation = ValeurCell + 1
                ElseIf If(LIBELLE_NBPAGES = "", (ValeurCellString.Contains("nb") Or ValeurCellString.Contains("nbre") Or ValeurCellString.Contains("nombre")) And ValeurCellString.Contains("page"), ValeurCellString.Contains(LCase(LIBELLE_NBPAGES))) Then
                    ColNbPages = ValeurCell + 1
                ElseIf If(LIBELLE_NOTESPERSO = "", ValeurCellString.Contains("notes"), ValeurCellString.Contains(LCase(LIBELLE_NOTESPERSO))) Then
                    ColNotes = ValeurCell + 1
                ElseIf If(LIBELLE_NBEXEMPLAIRES = "", (ValeurCellString.Contains("nb") Or ValeurCellString.Contains("nbre") Or ValeurCellString.Contains("nombre")) And ValeurCellString.Contains("exemplaire"), ValeurCellString.Contains(LCase(LIBELLE_NBEXEMPLAIRES))) Then
                    ColNbExemplaires = ValeurCell + 1
                ElseIf If(LIBELLE_DATEACQUISITION = "", ValeurCellString.Contains("date") And ValeurCellString.Contains("acquisition"), ValeurCellString.Contains(LCase(LIBELLE_DATEACQUISITION))) Then
                    ColDateAcquisition = ValeurCell + 1
                ElseIf ValeurCellString.Contains("lien") Then
                    ' lien web
                    ColLien = ValeurCell + 1
                ElseIf ValeurCellString = "titre" Then
                    ColTitre = ValeurCell + 1
                ElseIf ValeurCellString = "auteur" Or ValeurCellString = "auteurs" Or ValeurCellString = "auteur(s)" Then
                    ColAuteur = ValeurCell + 1
                ElseIf ValeurCellString = "editeur" Or ValeurCellString = "éditeur" Or ValeurCellString = "edition" Or ValeurCellString = "édition" Or (ValeurCellString.Contains("maison") And ValeurCellString.Contains("dition")) Then
                    ColEditeur = ValeurCell + 1
                ElseIf ValeurCellString.Contains("genre") Then
                    ColGenre = ValeurCell + 1
                ElseIf ValeurCellString.Contains("collection") Then
                    ColCollection = ValeurCell + 1
                ElseIf Trim(ValeurCellString) = "tome" Then
                    ColTome = ValeurCell + 1
                ElseIf (ValeurCellString.Contains("nb") Or ValeurCellString.Contains("nbre") Or ValeurCellString.Contains("nombre")) And ValeurCellString.Contains("tome") Or Trim(ValeurCellString) = "sur" Then
                    ColNbTome = ValeurCell + 1
                ElseIf ValeurCellString.Contains("resum") Or ValeurCellString.Contains("résum") Then
                    ColResume = ValeurCell + 1
                ElseIf ValeurCellString.Contains("isbn") Then
                    ColISBN = ValeurCell + 1
                ElseIf ValeurCellString.Contains("prix") Then
                    ColPrix = ValeurCell + 1
                ElseIf (ValeurCellString.Contains("annee") Or ValeurCellString.Contains("année")) And ValeurCellString.Contains("parution") Then
                    ColAnneeParution = ValeurCell + 1
                ElseIf ValeurCellString.Contains("acheter") Then
                    ColAcheter = ValeurCell + 1
                ElseIf ValeurCellString.Contains("possession") Then
                    ColPossession = ValeurCell + 1
                ElseIf ValeurCellString = "lu" Or ValeurCellString = "livre lu" Then
                    ColLu = ValeurCell + 1
                ElseIf ValeurCellString.Contains("image") Then
                    ColImage = ValeurCell + 1
                End If
                ' If two captions match the same branch, the later column overwrites the earlier
                ' one, so the rightmost wins.
                ValeurCell = ValeurCell + 1
            Loop

            ' When the collection holds exactly one record and its title, author and publisher
            ' cells are empty, that record is deleted and the sequence is reset to 0 so numbering
            ' restarts. Any exception is swallowed so the import still proceeds.
            If MonnaieTableAdapter.CountWelviviaType(NOM_WELVIVIA_COURANTE).Value = 1 Then
                Try
                    If MonnaieDataGridView.CurrentRow.Cells("Titre").Value = "" And MonnaieDataGridView.CurrentRow.Cells("Auteur").Value = "" And MonnaieDataGridView.CurrentRow.Cells("Editeur").Value = "" Then
                        MonnaieBindingSource.RemoveCurrent()
                        Me.Validate()
                        MonnaieBindingSource.EndEdit()
                        MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
                        SequenceTableAdapter.MettreAJourSequence(0, NOM_WELVIVIA_COURANTE)
                    End If
                Catch ex As Exception
                End Try
            End If

            ' The progress form is shown before the row count, which can itself take a while on
            ' large sheets.
            My.Forms.ProgressionImport.Show()
            My.Forms.ProgressionImport.Lb.Text = "Initialisation en cours - Veuillez patienter SVP"
            My.Forms.ProgressionImport.LabelPourcent.Text = "0 %"

            ' The import runs only if at least one listed column was found. A sheet whose only
            ' recognised columns are, say, price or link gets the "no column" message instead.
            If Not (ColTitre = 0 And ColAuteur = 0 And ColEditeur = 0 And ColGenre = 0 And ColCollection = 0 And ColResume = 0 And ColMotsCles = 0 And ColParticularite = 0 And ColAppreciation = 0 And ColNbPages = 0 And ColISBN = 0 And ColTitreOriginal = 0) Then
                ' Recherche du nombre de lignes
                Dim NbLigneTotal As Integer = 0
                Ligne = 2
                ' Counts rows by joining the trimmed text of columns A to H (indexes 0 to 7). The
                ' count ends only at four consecutive blank rows. With data in rows 2 to 10 and
                ' rows 11 to 14 empty, NbLigneTotal becomes 11. A single blank row inside the data
                ' does not stop the count, and that row is imported with empty fields. Text only
                ' beyond column H does not count.
                Do
                    V1 = Trim(oSheet.getcellbyposition(0, Ligne - 1).String) & Trim(oSheet.getcellbyposition(1, Ligne - 1).String) & Trim(oSheet.getcellbyposition(2, Ligne - 1).String) & Trim(oSheet.getcellbyposition(3, Ligne - 1).String) & Trim(oSheet.getcellbyposition(4, Ligne - 1).String) & Trim(oSheet.getcellbyposition(5, Ligne - 1).String) & Trim(oSheet.getcellbyposition(6, Ligne - 1).String) & Trim(oSheet.getcellbyposition(7, Ligne - 1).String)
                    If V1 = "" Then
                        V2 = Trim(oSheet.getcellbyposition(0, Ligne).String) & Trim(oSheet.getcellbyposition(1, Ligne).String) & Trim(oSheet.getcellbyposition(2, Ligne).String) & Trim(oSheet.getcellbyposition(3, Ligne).String) & Trim(oSheet.getcellbyposition(4, Ligne).String) & Trim(oSheet.getcellbyposition(5, Ligne).String) & Trim(oSheet.getcellbyposition(6, Ligne).String) & Trim(oSheet.getcellbyposition(7, Ligne).String)
                        If V2 = "" Then
                            V3 = Trim(oSheet.getcellbyposition(0, Ligne + 1).String) & Trim(oSheet.getcellbyposition(1, Ligne + 1).String) & Trim(oSheet.getcellbyposition(2, Ligne + 1).String) & Trim(oSheet.getcellbyposition(3, Ligne + 1).String) & Trim(oSheet.getcellbyposition(4, Ligne + 1).String) & Trim(oSheet.getcellbyposition(5, Ligne + 1).String) & Trim(oSheet.getcellbyposition(6, Ligne + 1).String) & Trim(oSheet.getcellbyposition(7, Ligne + 1).String)
                            If V3 = "" Then
                                V4 = Trim(oSheet.getcellbyposition(0, Ligne + 2).String) & Trim(oSheet.getcellbyposition(1, Ligne + 2).String) & Trim(oSheet.getcellbyposition(2, Ligne + 2).String) & Trim(oSheet.getcellbyposition(3, Ligne + 2).String) & Trim(oSheet.getcellbyposition(4, Ligne + 2).String) & Trim(oSheet.getcellbyposition(5, Ligne + 2).String) & Trim(oSheet.getcellbyposition(6, Ligne + 2).String) & Trim(oSheet.getcellbyposition(7, Ligne + 2).String)
                                If V4 = "" Then
                                    NbLigneTotal = Ligne
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                    Ligne = Ligne + 1
                Loop

                ' Processes rows 2 up to NbLigneTotal - 1; in the example above, that is 9 rows.
                Ligne = 2
                While Ligne < NbLigneTotal
                    ' The record count is checked again before every row, so the limit stops the
                    ' import partway. The message reports Ligne - 2 rows already handled, and
                    ' MsgBox returns 6 when the user answers Yes.
                    If ComboBoxCategorie.Tag = "0" Or STATUTLICENCE = 1 Then
                        Nbl = MonnaieTableAdapter.CountDeMonnaie().Value
                        If Nbl > 40 Then
                            Dim Reponse As String = MsgBox("La version d'évaluation est limitée à 40 fiches, toutes bibliothèques confondues." & vbCrLf & "Seules les" & Str(Ligne - 2) & " première(s) ligne(s) du fichier ont été importées" & vbCrLf & "Pour enlever cette limitation, vous devez acheter la version complète (nombre de fiches illimité)." & vbCrLf & "Désirez vous acheter la version complète ?", MsgBoxStyle.YesNo, "Version d'évaluation")
                            If Reponse = 6 Then My.Forms.Commander.ShowDialog()
                            Exit While
                        End If
                    End If

                    MonnaieDataGridView.Sort(Num, ListSortDirection.Ascending)

                    ' For this licence status, once the count passes 60 the loop ends unless
                    ' vval() or VCOMP is true.
                    If STATUTLICENCE = 3 Then
                        Nbl = MonnaieTableAdapter.CountDeMonnaie().Value
                        If Nbl > 60 Then
                            If Not vval() Then
                                If Not VCOMP Then
                                    Showmsgpi()
                                    Exit While
                                End If
                            End If
                        End If
                    End If

                    ' Each field is read only when its header was found; otherwise it keeps its
                    ' declared default. Text is trimmed, then cut with Mid to the MaxLength of the
                    ' named form control.
                    If ColTitre > 0 Then
                        Titre2 = Trim(oSheet.getcellbyposition(ColTitre - 1, Ligne - 1).String)
                        Titre2 = Mid(Titre2, 1, TextBoxParticularite.MaxLength)
                    End If
                    If ColAuteur > 0 Then
                        Auteur2 = Trim(oSheet.getcellbyposition(ColAuteur - 1, Ligne - 1).String)
                        ' Author, publisher, genre, collection and appreciation also go through
                        ' RemplacerCrochet and lose every "^" before truncation. These cleaned
                        ' values are the ones looked up and added to the lookup tables below.
                        Auteur2 = RemplacerCrochet(Auteur2)
                        Auteur2 = Replace(Auteur2, "^", "")
                        Auteur2 = Mid(Auteur2, 1, PaysComboBox.MaxLength)
                    End If
                    If ColEditeur > 0 Then
                        Editeur2 = Trim(oSheet.getcellbyposition(ColEditeur - 1, Ligne - 1).String)
                        Editeur2 = RemplacerCrochet(Editeur2)
                        Editeur2 = Replace(Editeur2, "^", "")
                        Editeur2 = Mid(Editeur2, 1, ComboBoxCategorie.MaxLength)
                    End If
                    If ColGenre > 0 Then
                        Genre2 = Trim(oSheet.getcellbyposition(ColGenre - 1, Ligne - 1).String)
                        Genre2 = RemplacerCrochet(Genre2)
                        Genre2 = Replace(Genre2, "^", "")
                        Genre2 = Mid(Genre2, 1, MatièreComboBox.MaxLength)
                    End If
                    If ColCollection > 0 Then
                        Collection2 = Trim(oSheet.getcellbyposition(ColCollection - 1, Ligne - 1).String)
                        Collection2 = RemplacerCrochet(Collection2)
                        Collection2 = Replace(Collection2, "^", "")
                        Collection2 = Mid(Collection2, 1, ComboBoxEtat.MaxLength)
                    End If
                    If ColTome > 0 Then
                        Tome2 = Trim(oSheet.getcellbyposition(ColTome - 1, Ligne - 1).String)
                        ' Val reads the leading number and ignores what follows, so "3e" becomes
                        ' "3" and "abc" becomes "0". That keeps the later CInt from failing.
                        Tome2 = Val(Mid(Tome2, 1, TxtBoxPage.MaxLength)).ToString
                    End If
                    If ColNbTome > 0 Then
                        Nbtome2 = Trim(oSheet.getcellbyposition(ColNbTome - 1, Ligne - 1).String)
                        Nbtome2 = Val(Mid(Nbtome2, 1, txtboxRangee.MaxLength)).ToString
                    End If
                    If ColResume > 0 Then
                        Resume2 = Trim(oSheet.getcellbyposition(ColResume - 1, Ligne - 1).String)
                        Resume2 = Mid(Resume2, 1, NotesTextBox.MaxLength)
                    End If
                    If ColMotsCles > 0 Then
                        MotsCles2 = Trim(oSheet.getcellbyposition(ColMotsCles - 1, Ligne - 1).String)
                        MotsCles2 = Mid(MotsCles2, 1, txtboxNbTirages.MaxLength)
                    End If
                    If ColParticularite > 0 Then
                        Particularit2 = Trim(oSheet.getcellbyposition(ColParticularite - 1, Ligne - 1).String)
                        Particularit2 = Mid(Particularit2, 1, TextBoxGraveur.MaxLength)
                    End If
                    If ColAppreciation > 0 Then
                        Appreciation2 = Trim(oSheet.getcellbyposition(ColAppreciation - 1, Ligne - 1).String)
                        Appreciation2 = RemplacerCrochet(Appreciation2)
                        Appreciation2 = Replace(Appreciation2, "^", "")
                        Appreciation2 = Mid(Appreciation2, 1, CouleurComboBox.MaxLength)
                    End If
                    If ColNbPages > 0 Then
                        NbPages2 = Trim(oSheet.getcellbyposition(ColNbPages - 1, Ligne - 1).String)
                        NbPages2 = Mid(NbPages2, 1, TxtboxDiametre.MaxLength)
                    End If
                    If ColISBN > 0 Then
                        ISBN2 = Trim(oSheet.getcellbyposition(ColISBN - 1, Ligne - 1).String)
                        ' Hyphens and spaces are removed before truncation, so "2-345 678-90" is
                        ' stored as "234567890".
                        ISBN2 = Replace(ISBN2, "-", "")
                        ISBN2 = Replace(ISBN2, " ", "")
                        ISBN2 = Mid(ISBN2, 1, TextBoxClasseur.MaxLength)
                    End If
                    If ColPrix > 0 Then
                        Prix2 = Trim(oSheet.getcellbyposition(ColPrix - 1, Ligne - 1).String)
                        ' Commas become dots, so "12,50" is stored as "12.50".
                        Prix2 = Prix2.Replace(",", ".")
                        Prix2 = Mid(Prix2, 1, ValeurEstimeeTextBox.MaxLength)
                    End If
                    If ColAnneeParution > 0 Then
                        AnneeParution2 = Trim(oSheet.getcellbyposition(ColAnneeParution - 1, Ligne - 1).String)
                        AnneeParution2 = Mid(AnneeParution2, 1, txtBoxPosition.MaxLength)
                    End If
                    If ColLien > 0 Then
                        Lien2 = Trim(oSheet.getcellbyposition(ColLien - 1, Ligne - 1).String)
                        Lien2 = Mid(Lien2, 1, txtboxPoid.MaxLength)
                    End If
                    If ColNotes > 0 Then
                        Commentaires2 = Trim(oSheet.getcellbyposition(ColNotes - 1, Ligne - 1).String)
                        Commentaires2 = Mid(Commentaires2, 1, TextBoxCommentaires.MaxLength)
                    End If
                    If ColLu > 0 Then
                        Lu2 = LCase(Trim(oSheet.getcellbyposition(ColLu - 1, Ligne - 1).String))
                        ' Only "oui", in any case, gives "1". Anything else, including "1" or
                        ' "yes", gives "0". The to-buy and possession columns below follow the
                        ' same rule.
                        If Lu2 = "oui" Then
                            Lu2 = "1"
                        Else
                            Lu2 = "0"
                        End If
                    End If
                    If ColAcheter > 0 Then
                        AAcheter2 = LCase(Trim(oSheet.getcellbyposition(ColAcheter - 1, Ligne - 1).String))
                        If AAcheter2 = "oui" Then
                            AAcheter2 = "1"
                        Else
                            AAcheter2 = "0"
                        End If
                    End If
                    If ColNbExemplaires > 0 Then
                        Quantite2 = Trim(oSheet.getcellbyposition(ColNbExemplaires - 1, Ligne - 1).String)
                        ' Val gives a numeric string so that CInt(Quantite2) succeeds, for example
                        ' "2 ex." becomes "2".
                        Quantite2 = Val(Mid(Quantite2, 1, QuantitéTextBox.MaxLength)).ToString
                    End If
                    If ColPossession > 0 Then
                        Possession2 = LCase(Trim(oSheet.getcellbyposition(ColPossession - 1, Ligne - 1).String))
                        If Possession2 = "oui" Then
                            Possession2 = "1"
                        Else
                            Possession2 = "0"
                        End If
                    End If
                    ' The image path is not truncated. It is used only after the insert, and only
                    ' if that file exists.
                    If ColImage > 0 Then ImageCouverture2 = Trim(oSheet.getcellbyposition(ColImage - 1, Ligne - 1).String)
                    If ColDateAcquisition > 0 Then
                        Try
                            ' The date parsed by Convert.ToDateTime is stored back as a string and
                            ' converted again with CDate at insert. On failure the value is
                            ' Nothing, which VB compares as equal to "", so the row takes the
                            ' no-date insert.
                            DateAcquisition2 = Convert.ToDateTime(Trim(oSheet.getcellbyposition(ColDateAcquisition - 1, Ligne - 1).String))
                        Catch ex As Exception
                            DateAcquisition2 = Nothing
                        End Try
                    End If

                    ' One command object serves every lookup and insert on the shared connection,
                    ' so Parameters is cleared before each use.
                    cmd.Connection = conn
                    cmd.CommandType = CommandType.Text
                    Try
                        If Auteur2 <> "" Then
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Pays", Auteur2)
                            cmd.CommandText = "SELECT * FROM Pays where Pays like ?;"
                            dr = cmd.ExecuteReader
                            ' The reader must be closed before ExecuteNonQuery, because an OleDb
                            ' connection cannot run another command while a data reader is open.
                            ' The INSERT reuses the parameter already bound for the SELECT.
                            If Not dr.HasRows Then
                                definitivoInsert = True
                                dr.Close()
                                cmd.CommandText = "INSERT INTO Pays (Pays) VALUES (?)"
                                cmd.ExecuteNonQuery()
                            Else
                                dr.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If Editeur2 <> "" Then
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Categorie", Editeur2)
                            cmd.CommandText = "SELECT * FROM Categorie where Categorie like ?;"
                            dr = cmd.ExecuteReader
                            If Not dr.HasRows Then
                                definitivoInsertCAT = True
                                dr.Close()
                                cmd.CommandText = "INSERT INTO Categorie (Categorie) VALUES (?)"
                                cmd.ExecuteNonQuery()
                            Else
                                dr.Close()
                            End If
                        End If
                    Catch ex As Exception
                        ' Only a failed publisher lookup or insert is reported, by passing a tag
                        ' and the value to EnvoyerPHP2. Failures in the other lookup blocks are
                        ' ignored, and the row is still inserted either way.
                        EnvoyerPHP2("ERREUR_INSERT_TABLE_EDITEUR", Editeur2)
                    End Try
                    Try
                        If Genre2 <> "" Then
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Matiere", Genre2)
                            cmd.CommandText = "SELECT * FROM Matière where Matière like ?;"
                            dr = cmd.ExecuteReader
                            If Not dr.HasRows Then
                                definitivoInsertMat = True
                                dr.Close()
                                cmd.CommandText = "INSERT INTO Matière (Matière) VALUES (?)"
                                cmd.ExecuteNonQuery()
                            Else
                                dr.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If Collection2 <> "" Then
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Etat", Collection2)
                            cmd.CommandText = "SELECT * FROM Etat where Etat like ?;"
                            dr = cmd.ExecuteReader
                            If Not dr.HasRows Then
                                definitivoInsertEtat = True
                                dr.Close()
                                cmd.CommandText = "INSERT INTO Etat (Etat) VALUES (?)"
                                cmd.ExecuteNonQuery()
                            Else
                                dr.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If Appreciation2 <> "" Then
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@Couleur", Appreciation2)
                            cmd.CommandText = "SELECT * FROM Couleur where Couleur like ?;"
                            dr = cmd.ExecuteReader
                            If Not dr.HasRows Then
                                definitivoInsertCouleur = True
                                dr.Close()
                                cmd.CommandText = "INSERT INTO Couleur (Couleur) VALUES (?)"
                                cmd.ExecuteNonQuery()
                            Else
                                dr.Close()
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' These defaults are applied after the lookups and just before the insert.
                    ' Without a copies column the configured default is used unless it is "None".
                    ' Without a possession column, possession is 1 only when the default is "Oui".
                    If Not (ColNbExemplaires > 0) Then
                        If NBEXEMPLAIRES_DEFAUT <> "None" Then
                            Quantite2 = NBEXEMPLAIRES_DEFAUT
                        Else
                            Quantite2 = "0"
                        End If
                    End If
                    If Not (ColPossession > 0) Then
                        If POSSESSION_DEFAUT = "Oui" Then
                            Possession2 = "1"
                        Else
                            Possession2 = "0"
                        End If
                    End If

                    ' Ligne is advanced before the progress update, so Ligne - 2 is the count of
                    ' rows done. With NbLigneTotal = 12 (10 rows), the first row shows 1 of 10 and
                    ' 10 %.
                    Ligne = Ligne + 1
                    My.Forms.ProgressionImport.Show()
                    My.Forms.ProgressionImport.ProgressBar1.Value = CInt((Ligne - 2) / (NbLigneTotal - 2) * 100)
                    My.Forms.ProgressionImport.Lb.Text = Trim((Ligne - 2).ToString) & " lignes importées sur " & (NbLigneTotal - 2).ToString
                    My.Forms.ProgressionImport.LabelPourcent.Text = Math.Round((Ligne - 2) / (NbLigneTotal - 2) * 100).ToString & " %"
                    My.Forms.ProgressionImport.Select()
                    My.Forms.ProgressionImport.Refresh()

                    Try
                        ' The record number is one more than what ScalarQuery returns for the
                        ' current collection. The query is retried once, and 1 is used if both
                        ' tries throw.
                        NumSequence = MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE) + 1
                    Catch ex As Exception
                        Try
                            NumSequence = MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE) + 1
                        Catch ex2 As Exception
                            NumSequence = 1
                        End Try
                    End Try

                    Ok = True
                    Try
                        ' The dated insert is chosen only when a date was parsed; the other
                        ' adapter method omits the acquisition date. CInt on the numeric strings
                        ' can throw, which lands in the Catch below.
                        If DateAcquisition2 <> "" Then
                            MonnaieTableAdapter.InsertDepuisExcel_1(NumSequence, NOM_WELVIVIA_COURANTE, Titre2, Auteur2, Editeur2, Genre2, Collection2, Resume2, MotsCles2, Particularit2, Appreciation2, NbPages2, ISBN2, CInt(Quantite2), CInt(Possession2), CDate(DateAcquisition2), Prix2, AnneeParution2, Lien2, CInt(Tome2), CInt(Nbtome2), CInt(Lu2), Commentaires2, CInt(AAcheter2))
                        Else
                            MonnaieTableAdapter.InsertDepuisExcel_2SansDate(NumSequence, NOM_WELVIVIA_COURANTE, Titre2, Auteur2, Editeur2, Genre2, Collection2, Resume2, MotsCles2, Particularit2, Appreciation2, NbPages2, ISBN2, CInt(Quantite2), CInt(Possession2), Prix2, AnneeParution2, Lien2, CInt(Tome2), CInt(Nbtome2), CInt(Lu2), Commentaires2, CInt(AAcheter2))
                        End If
                    Catch ex As Exception
                        ' A failed insert counts as an error, and the row's image is skipped.
                        NoErreur = NoErreur + 1
                        Ok = False
                    End Try

                    If Ok Then
                        Try
                            ' The image is attached under the same NumSequence, and only when the
                            ' path points to an existing file; errors are ignored.
                            If ImageCouverture2 <> "" AndAlso My.Computer.FileSystem.FileExists(ImageCouverture2) Then InsertImage(NumSequence, NOM_WELVIVIA_COURANTE, ImageCouverture2)
                        Catch ex As Exception
                        End Try
                    End If
                End While
            Else
                MsgBox("Le fichier ne contient aucune colonne à importer." & vbCrLf & vbCrLf & "-Le tableau doit contenir au moins une colonne ayant pour titre TITRE, AUTEUR, EDITEUR, GENRE, COLLECTION, ou ISBN" & vbCrLf & vbCrLf & "-L'entête (titres des colonnes) doit obligatoirement être située sur la toute première ligne du tableau.")
            End If

            ' After the loop, only lookup lists flagged during the import are reloaded, to show
            ' the new entries.
            My.Forms.ProgressionImport.Close()
            If definitivoInsert Then RafraichirListeAuteur()
            If definitivoInsertCAT Then RafraichirListeEditeur()
            If definitivoInsertMat Then RafraichirListeGenre()
            If definitivoInsertEtat Then RafraichirListeCollection()
            If definitivoInsertCouleur Then RafraichirListeAppreciation()
            Try
                ' Refilling the dataset for the current collection makes the imported rows
                ' visible; a failure here is ignored.
                MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
            Catch ex As Exception
            End Try
            MonnaieTableAdapter.Dispose()
            ' Rows processed minus failures. With 10 rows and 1 failed insert, "9" is reported.
            ' When nothing was processed, Ligne is still 2 and no message appears.
            If Ligne - 2 - NoErreur > 0 Then
                AfficherTout(True)
                MsgBox(Str(Ligne - 2 - NoErreur) & " ligne(s) importée(s) avec succès")
            End If
        End If
        ' This is reached both after an import and after a cancelled dialog, closing the
        ' connection opened before the dialog.
        conn.Close()

    End Sub

End Class
