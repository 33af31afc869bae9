' Saves and creates records in the Monnaie grid of this form, and also keeps the totals current,
' repairs the database, loads the front image and sets up printing. SaveEnregistrement writes each
' combo value to its lookup table and may run Controle_Integrite, which can repair the data and
' end the program. It then writes the dataset through MonnaieTableAdapter, recomputes the footer
' with maj_total and stores the new sequence value. NouvelEnregistrement checks the record-count
' limits, adds a row, advances the per-collection sequence, and fills defaults after
' InitChampsABlanc has blanked the fields. The flags SAVE_IMAGE, LIAISON_IMAGE and ENCREATION
' carry state between these steps and the image handlers.
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class Accueil


    ''' <summary>
    ''' Recomputes the footer from the grid: the collection value is the sum of copies times price,
    ''' and the possessed count is the sum of copies. Val reads only the leading number of each
    ''' cell, and a missing cell value counts as 0. The "Afficher tout" label shows when the grid
    ''' lists fewer rows than the database count for the current collection.
    ''' </summary>
    Sub maj_total()
        Dim total, NBPOSSEDE As Double
        Dim NbExemplaire As Integer
        Dim PRIX As Double
        Dim totalEntier As String
        ' With an empty grid the loop never runs, so the total shown stays "0".
        totalEntier = "0"
        Dim nbrows = MonnaieDataGridView.RowCount

        For j = 0 To nbrows - 1
            Try
                NbExemplaire = Val(MonnaieDataGridView.Rows(j).Cells("NbExemplaires").Value.ToString)
            Catch ex As Exception
                NbExemplaire = 0
            End Try
            Try
                PRIX = Val(MonnaieDataGridView.Rows(j).Cells("Prix").Value.ToString)
            Catch ex As Exception
                PRIX = 0.00
            End Try
            Try
                total += NbExemplaire * PRIX
            Catch ex As Exception
                total = 0.00
            End Try
            Try
                NBPOSSEDE += NbExemplaire
            Catch ex As Exception
                NBPOSSEDE = 0.00
            End Try

            Try
                ' The spaces in the pattern are literal group separators, and Trim strips the ones
                ' left over on short values, so 1234.5 shows as "1 234.50".
                totalEntier = Trim(total.ToString("### ### ##0.00 "))
            Catch ex As Exception
                totalEntier = ""
            End Try
        Next

        Try
            ToolStripTbTotalCollection.Text = totalEntier & " " & SYMBOLE_DEVISE
            ToolStripNbTotal.Text = nbrows
            ToolStripNbPossede.Text = NBPOSSEDE
        Catch ex As Exception

        End Try
        ' The string is compared with nbrows below, and Visual Basic converts it to a number for
        ' that test; if the count query fails, the value stays 0 and the label is hidden.
        Dim COUNTDEMANDE As String = 0
        Try
            COUNTDEMANDE = MonnaieTableAdapter.CountWelviviaType(NOM_WELVIVIA_COURANTE)
        Catch ex As Exception

        End Try
        If nbrows < COUNTDEMANDE Then
            LabelAfficherTout.Visible = True
        Else
            LabelAfficherTout.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by the save button, the Enregistrer menu and the summary menu. It pushes each lookup
    ''' combo's text into its table, optionally checks integrity, writes the dataset, then restores
    ''' the image binding and repairs images.
    ''' </summary>
    Sub SaveEnregistrement()
        Dim NOUVEAU2, NOUVEAU3, NOUVEAU4, NOUVEAU7, NOUVEAU8 As Boolean
        ' Clears the creation flag that NouvelEnregistrement sets, so a save always ends the
        ' new-record state.
        ENCREATION = False

        NOUVEAU2 = False
        NOUVEAU3 = False
        NOUVEAU4 = False
        NOUVEAU7 = False
        NOUVEAU8 = False

        'REMPLISSAGE DU PARTICULARITE
        Dim LongPArticualrite = TextBoxParticularite.Text
        If LongPArticualrite.ToString.Length = 0 Then
            ' Writing a space and then an empty string forces two text changes, so bindings and
            ' handlers register an edit even though the field stays empty.
            TextBoxParticularite.Text = " "
            TextBoxParticularite.Text = ""
        End If


        Dim tempComboBoxCategorie, tempPaysComboBox, tempMatièreComboBox, tempComboBoxEtat, tempDevisesComboBox, tempCouleurComboBox As String
        'On masque quand le combo est visible et on bloque le mask
        If ComboBoxCategorie.Visible = False Then ComboBoxCategorie.Visible = True : NOUVEAU2 = True
        tempComboBoxCategorie = ComboBoxCategorie.Text
        'On le remplit en cas de creation
        If Not tempComboBoxCategorie = "" Then
            ' The captured text is written back only when the update helper returns True; an empty
            ' combo skips the helper entirely.
            If MettreAjourTableCategorie(tempComboBoxCategorie) Then
                ComboBoxCategorie.Text = tempComboBoxCategorie
            End If
        End If
        If NOUVEAU2 = True Then ComboBoxCategorie.Visible = False

        If PaysComboBox.Visible = False Then PaysComboBox.Visible = True : NOUVEAU3 = True
        tempPaysComboBox = PaysComboBox.Text
        'On le remplit en cas de creation
        If Not tempPaysComboBox = "" Then
            If MettreAjourTablePays(tempPaysComboBox) Then
                PaysComboBox.Text = tempPaysComboBox
            End If
        End If
        If NOUVEAU3 = True Then PaysComboBox.Visible = False

        If MatièreComboBox.Visible = False Then MatièreComboBox.Visible = True : NOUVEAU4 = True
        tempMatièreComboBox = MatièreComboBox.Text
        'On le remplit en cas de creation
        If Not tempMatièreComboBox = "" Then
            If MettreAjourTableMatiere(tempMatièreComboBox) Then
                MatièreComboBox.Text = tempMatièreComboBox
            End If
        End If
        If NOUVEAU4 = True Then MatièreComboBox.Visible = False

        If ComboBoxEtat.Visible = False Then ComboBoxEtat.Visible = True : NOUVEAU7 = True
        tempComboBoxEtat = ComboBoxEtat.Text
        'On le remplit en cas de creation
        If Not tempComboBoxEtat = "" Then
            If MettreAjourTableEtat(tempComboBoxEtat) Then
                ComboBoxEtat.Text = tempComboBoxEtat
            End If
        End If
        If NOUVEAU7 = True Then ComboBoxEtat.Visible = False

        ' The currency combo is not toggled for visibility, unlike the other lookup combos.
        tempDevisesComboBox = DevisesComboBox.Text
        'On le remplit en cas de creation
        If Not tempDevisesComboBox = "" Then
            If MettreAjourTableDevise(tempDevisesComboBox) Then
                DevisesComboBox.Text = tempDevisesComboBox
            End If
        End If

        If CouleurComboBox.Visible = False Then CouleurComboBox.Visible = True : NOUVEAU8 = True
        tempCouleurComboBox = CouleurComboBox.Text
        'On le remplit en cas de creation
        If Not tempCouleurComboBox = "" Then
            If MettreAjourTableAppreciation(tempCouleurComboBox) Then
                CouleurComboBox.Text = tempCouleurComboBox
            End If
        End If
        If NOUVEAU8 = True Then CouleurComboBox.Visible = False

        'VERIFICATION DE CONGRUENCE

        If DEMARRAGE = False Then
            ' The integrity check runs only after startup, with more than one grid row, and when
            ' the first row has an empty Num. A failed check ends the program inside
            ' Controle_Integrite, so the Exit Sub here also stops the save.
            If MonnaieDataGridView.RowCount > 1 Then
                If MonnaieDataGridView.Rows(0).Cells("Num").Value.ToString = "" Then
                    If Not Controle_Integrite() Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        Dim NOT_SORTED_BY_NUM As Boolean

        Try
            ' Despite its name, the flag is True when the grid is sorted by Num, and also when no
            ' column is sorted (SortedColumn is Nothing and the access throws).
            NOT_SORTED_BY_NUM = MonnaieDataGridView.SortedColumn.Name = "Num"
        Catch ex As Exception
            NOT_SORTED_BY_NUM = True
        End Try
        ' The image binding is removed only when no new image was chosen and the grid is sorted by
        ' a column other than Num; LIAISON_IMAGE then tells the code after the save to re-add it.
        If SAVE_IMAGE = False And Not NOT_SORTED_BY_NUM Then
            AversPictureBox.DataBindings.Clear()
            LIAISON_IMAGE = False
        End If




        ' If any step here throws, the steps after it are skipped, so totals and sequence are then
        ' not refreshed, and the error is shown. A row already renumbered or moved in the database
        ' by another step (a concurrency violation) is left to the refill that follows that step.
        Try

            ' Validate and EndEdit commit pending control and row edits to the dataset before
            ' Update sends them to the database.
            Me.Validate()
            Me.MonnaieBindingSource.EndEdit()
            Me.MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
            maj_total()
            ' ScalarQuery's result for the current collection becomes the stored sequence value,
            ' so the next new record numbers from it.
            Dim NewID As Integer = Me.MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE)

            Me.SequenceTableAdapter.MettreAJourSequence(NewID, NOM_WELVIVIA_COURANTE)

        Catch ex As DBConcurrencyException
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
        End Try


        If LIAISON_IMAGE = False Then
            ' The binding is rebuilt with formatting enabled so the Avers column converts to an
            ' Image for the picture box.
            Dim relation As System.Windows.Forms.Binding = New System.Windows.Forms.Binding("Image", MonnaieBindingSource, "Avers", True)
            AversPictureBox.DataBindings.Add(relation)
            LIAISON_IMAGE = True
        End If

        ' Reset so the next save treats the image as unchanged unless BtAvers_Click sets the flag
        ' again.
        SAVE_IMAGE = False
        Reparation_Images()

    End Sub

    ''' <summary>
    ''' Returns True when neither empty sequences nor duplicate sequences exist, and reports a false
    ''' alarm. Otherwise it reports the problem, deletes empty rows and then duplicates, tells the
    ''' user, sets RESTAURE_EXIT, closes the form and ends the process, so the False result is never
    ''' seen by the caller.
    ''' </summary>
    Function Controle_Integrite() As Boolean
        Controle_Integrite = True
        Dim LignesVides As Boolean = Presence_Lignes_Vides()
        Dim Doublons As Boolean = Presence_Doublons()
        If LignesVides Or Doublons Then
            EnvoyerPHP2("PB_INTEGRITE_REDEMARRAGE", "LigneVides:" & LignesVides & "|Doublons: " & Doublons & "|Nb_fiches_grille:" & MonnaieDataGridView.RowCount)
            Controle_Integrite = False
            Dim NBLIGNESTOTALES = 0
            If Doublons Then
                Try
                    ' On failure the count is read once more; a second failure is not caught here.
                    NBLIGNESTOTALES = MonnaieTableAdapter.CountDeMonnaie
                Catch ex As Exception
                    NBLIGNESTOTALES = MonnaieTableAdapter.CountDeMonnaie
                End Try
            End If
            MsgBox("Le logiciel a rencontré une erreur, et va réparer automatiquement les données", MsgBoxStyle.Critical, "Redemarrage nécessaire")
            If LignesVides Then
                Suppression_Lignes_vides()
                System.Windows.Forms.Application.DoEvents()
            End If
            If Doublons Then
                ' Above 600 rows the ReparationEnCours form is shown and DoEvents lets it paint
                ' before the long duplicate removal blocks the UI thread.
                If NBLIGNESTOTALES > 600 Then
                    LAB1 = "Réparation en cours"
                    LAB2 = "Veuillez patienter pendant que le système répare la base"
                    ReparationEnCours.Show()
                    System.Windows.Forms.Application.DoEvents()
                End If
                Suppression_Doublons()
                If ReparationEnCours.Visible Then ReparationEnCours.Close()

            End If
            MsgBox("La base de données a été réparée avec succès" & vbCrLf & "La prise en compte nécessite de fermer le logiciel", MsgBoxStyle.Information, "Redemarrage nécessaire")
            RESTAURE_EXIT = True
            Me.Close()
            End
        Else
            EnvoyerPHP2("FAUSSE_ALERTE_PB_INTEGRITE", CStr(MonnaieDataGridView.RowCount))
        End If

    End Function

    ''' <summary>
    ''' True when at least one Monnaie row has a null Seq. Opening the connection is retried once,
    ''' and a failed query is swallowed, so the function then returns its default False.
    ''' </summary>
    Function Presence_Lignes_Vides() As Boolean
        Dim myConnection As New OleDb.OleDbConnection
        myConnection.ConnectionString = CNXSTRING
        'BASE ACCES
        Dim mySqlComm As New OleDbCommand
        Try
            myConnection.Open()
        Catch ex As Exception
            myConnection.Open()
        End Try
        With mySqlComm
            .Connection = myConnection
            .CommandType = CommandType.Text
            .CommandText = "SELECT Count(*) FROM Monnaie WHERE Seq IS NULL"
            Try

                ' Execute query.
                Dim varCount As Integer = Convert.ToInt32(.ExecuteScalar())
                .Dispose()
                If varCount > 0 Then
                    Presence_Lignes_Vides = True
                End If
            Catch ex As Exception
            End Try

        End With
        myConnection.Close()
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the count of the first group whose Seq and COL_TYPE pair occurs more
    ''' than once. With no such group it returns Nothing, Convert.ToInt32 turns that into 0, and the
    ''' result is False. For example, two rows with Seq 5 in the same COL_TYPE give 2, so the result
    ''' is True.
    ''' </summary>
    Function Presence_Doublons() As Boolean
        Dim myConnection As New OleDb.OleDbConnection
        myConnection.ConnectionString = CNXSTRING
        'BASE ACCES
        Dim mySqlComm As New OleDbCommand
        Try
            myConnection.Open()
        Catch ex As Exception
            myConnection.Open()
        End Try
        With mySqlComm
            .Connection = myConnection
            .CommandType = CommandType.Text
            .CommandText = "select count(Seq), Seq,COL_TYPE  FROM Monnaie WHERE COL_TYPE is not null GROUP BY Seq,COL_TYPE HAVING COUNT (Seq)>1;"
            Try
                Dim varCount As Integer = Convert.ToInt32(.ExecuteScalar())
                .Dispose()
                If varCount > 0 Then
                    Presence_Doublons = True
                End If
            Catch ex As Exception
            End Try

        End With
        myConnection.Close()
    End Function


    Private Sub MonnaieBindingNavigatorSaveItem_Click(sender As Object, e As EventArgs) Handles MonnaieBindingNavigatorSaveItem.Click
        ' Saving an empty grid is refused with a hint; the menu save below has no such guard.
        If MonnaieDataGridView.RowCount = 0 Then
            MsgBox("Vous devez d'abord créer un enregistrement." & vbCrLf & "Pour cela utilisez le bouton + de la barre de menu.", MsgBoxStyle.Information)
            Exit Sub
        Else
            SaveEnregistrement()
        End If
    End Sub

    Private Sub EnregistrerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnregistrerToolStripMenuItem.Click
        SaveEnregistrement()
    End Sub


    Private Sub PaysToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Pays.ShowDialog()
    End Sub


    Private Sub RefreshToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub


    Private Sub DeviseToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Devises.ShowDialog()
    End Sub

    Private Sub BtAvers_Click(sender As Object, e As EventArgs)
        Dim Resizeimage As Single
        ' Height-to-width ratio of the target box, compared with the image's ratio to pick which
        ' side limits the scaling.
        Dim RefRatio As Single = AversPictureBox.Height / AversPictureBox.Width
        Dim CurrentRatio As Single
        Dim Modifié As Boolean = False
        Dim NOUVEAU_RATIO As Decimal = 1

        Dim DefautPath As String
        DefautPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        DefautPath = DefautPath & "\MesLivres\Livres"

        Dim LastSelectedImageDir As String
        ' The dialog starts in the folder last used; the default under LocalApplicationData
        ' applies until a file has been chosen once.
        LastSelectedImageDir = GetSetting("ValvoTix", "ListItem", "CHIM", DefautPath)

        OpenFileDialog1.InitialDirectory = LastSelectedImageDir
        OpenFileDialog1.Filter = "Images (*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG;*.TIFF)|*.BMP;*.JPG;*.JPEG;*.GIF;*.PNG;*.TIFF|All files (*.*)|*.*"

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim bmp As Bitmap = Image.FromFile(OpenFileDialog1.FileName)
            Dim bmpwidth As Integer = bmp.Width
            Dim bmpheight As Integer = bmp.Height

            CurrentRatio = bmpheight / bmpwidth
            ' A taller-shaped image larger than the box is scaled to the box height. For example,
            ' with a box 100 wide and 200 high (ratio 2), a 300 by 900 image (ratio 3) gets a
            ' scale of 200/900, about 0.22, and becomes about 67 by 200. NOUVEAU_RATIO is 1, so it
            ' does not change the result.
            If CurrentRatio >= RefRatio And bmpheight * NOUVEAU_RATIO > AversPictureBox.Height Then
                Resizeimage = AversPictureBox.Height / bmpheight * NOUVEAU_RATIO
                Modifié = True
            End If
            If CurrentRatio < RefRatio And bmpwidth * NOUVEAU_RATIO > AversPictureBox.Width Then
                Resizeimage = AversPictureBox.Width / bmpwidth * NOUVEAU_RATIO
                Modifié = True
            End If
            ' Images that already fit are loaded again at full size, unscaled.
            If Modifié = True Then
                bmp = bmp.GetThumbnailImage(bmpwidth * Resizeimage, bmpheight * Resizeimage, Nothing, Nothing)
            Else
                bmp = Image.FromFile(OpenFileDialog1.FileName)
            End If
            AversPictureBox.Image = bmp
            ' Marks the image as changed, so SaveEnregistrement keeps the picture box binding in
            ' place during the save.
            SAVE_IMAGE = True
            SaveSetting("ValvoTix", "ListItem", "CHIM", System.IO.Path.GetDirectoryName(OpenFileDialog1.FileName))

        End If

    End Sub

    Private Sub MatièreToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub CouleurToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub NouveauToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouveauToolStripMenuItem.Click

    End Sub

    Private Sub DateToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub AnnéeTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' Control characters such as Backspace (codes below 32) and the digits 0 to 9 (codes 48 to
        ' 57) pass; any other key is swallowed and triggers a message.
        If Asc(e.KeyChar) < 32 Then

            e.Handled = False

        ElseIf Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Then

            e.Handled = False

        Else

            ' Rejette tout autre caractère non numérique…
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If

    End Sub

    Private Sub CbTriPays_SelectedIndexChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub CbTriDevises_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub BtReset_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub DBCompletToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DBFiltréToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub TableauRécapitulatifToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableauRécapitulatifToolStripMenuItem.Click
        ' Stops when ControlEvalTropdeFiches returns True; otherwise saves first, so the summary
        ' form opens after pending edits are written.
        If ControlEvalTropdeFiches() Then Exit Sub
        ORIGINE_LANCRECAP = "Menu_ligne"
        SaveEnregistrement()
        FrmRecap = Recap
        FrmRecap.Show()
        ' A minimized summary window is maximized; an open one is brought to the front.
        If FrmRecap.WindowState = FormWindowState.Minimized Then
            FrmRecap.WindowState = FormWindowState.Maximized
        Else
            FrmRecap.BringToFront()
        End If
    End Sub

    Private Sub MyPrintDocument_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles MyPrintDocument.PrintPage
        ' DrawDataGridView returns True while grid rows remain, and HasMorePages then makes the
        ' print engine raise PrintPage again for the next page.
        Dim More As Boolean = MyDataGridViewPrinter.DrawDataGridView(e.Graphics, TAILLE_POLICE)
        If More = True Then
            e.HasMorePages = True
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels the print dialog. Otherwise it copies the chosen printer
    ''' and page settings into MyPrintDocument, sets 40 hundredths of an inch on each margin, and
    ''' builds the grid printer with the title in bold 18-point Tahoma.
    ''' </summary>
    Private Function SetupThePrinting(ByVal paysage As Boolean) As Boolean

        ' The title comes from a saved setting and falls back to the current collection name.
        Dim NomCat As String = GetSetting("RxField", "ListItem", "TIT", NOM_WELVIVIA_COURANTE)
        Dim MyPrintDialog As PrintDialog = New PrintDialog()

        MyPrintDialog.AllowCurrentPage = False
        MyPrintDialog.AllowPrintToFile = False
        MyPrintDialog.AllowSelection = False
        MyPrintDialog.AllowSomePages = False
        MyPrintDialog.PrintToFile = False
        MyPrintDialog.ShowHelp = False
        MyPrintDialog.ShowNetwork = False

        MyPrintDialog.PrinterSettings.DefaultPageSettings.Landscape = paysage

        If Not (MyPrintDialog.ShowDialog() = DialogResult.OK) Then Return False

        MyPrintDocument.DocumentName = NomCat
        MyPrintDocument.PrinterSettings = MyPrintDialog.PrinterSettings
        MyPrintDocument.DefaultPageSettings = MyPrintDialog.PrinterSettings.DefaultPageSettings
        MyPrintDocument.DefaultPageSettings.Margins = New Margins(40, 40, 40, 40)

        ' MyDataGridViewPrinter must be built here before printing starts, because the PrintPage
        ' handler draws through it.
        MyDataGridViewPrinter = New DataGridViewPrinter(MonnaieDataGridView, MyPrintDocument, True, True, NomCat, New Font("Tahoma", 18, FontStyle.Bold, GraphicsUnit.Point), Color.Black, True)

        Return True
    End Function

    Private Sub PrintPreviewToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub PrintToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub SQLQueryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SQLQueryToolStripMenuItem.Click
        Sauvegarde.TabControl1.SelectTab(0)
        Sauvegarde.ShowDialog()


    End Sub

    Private Sub QuitterToolStripMenuItem1_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub SurLeNetToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub


    Private Sub BindingNavigatorAddNewItem_Click(sender As Object, e As EventArgs) Handles BindingNavigatorAddNewItem.Click

    End Sub


    ''' <summary>
    ''' Blanks the entry fields for a new record. Each hidden control is shown briefly so its reset
    ''' applies, and then restored to its previous visibility. The space-then-empty writes force a
    ''' text change even on a field that is already empty.
    ''' </summary>
    Private Sub InitChampsABlanc()
        'SUPPRESSION DES CHAMPS
        MatièreComboBox.Text = ""
        TextBoxParticularite.Text = " "
        TextBoxParticularite.Text = ""
        PaysComboBox.Text = ""

        txtboxNbTirages.Text = " "
        txtboxNbTirages.Text = ""
        ComboBoxCategorie.Text = ""
        CouleurComboBox.Text = ""
        txtBoxPosition.Text = " "
        txtBoxPosition.Text = ""
        ComboBoxEtat.Text = ""

        Dim DefautVisiteCC = CouleurComboBox.Visible
        CouleurComboBox.Visible = True
        CouleurComboBox.Text = ""
        CouleurComboBox.Visible = DefautVisiteCC

        Dim DefautVisiteTB = txtboxNbTirages.Visible
        txtboxNbTirages.Visible = True
        txtboxNbTirages.Text = " "
        txtboxNbTirages.Text = ""
        txtboxNbTirages.Visible = DefautVisiteTB

        Dim DefautVisiteBP = txtBoxPosition.Visible
        txtBoxPosition.Visible = True
        txtBoxPosition.Text = " "
        txtBoxPosition.Text = ""
        txtBoxPosition.Visible = DefautVisiteBP

        Dim DefautVisiteCBP = CheckBoxPossession.Visible
        CheckBoxPossession.Visible = True
        CheckBoxPossession.CheckState = CheckState.Unchecked
        CheckBoxPossession.Checked = False
        CheckBoxPossession.Visible = DefautVisiteCBP


        Dim defaultvisibleCBP = CheckBoxPercee.Visible
        CheckBoxPercee.Visible = True
        CheckBoxPercee.CheckState = CheckState.Unchecked
        CheckBoxPercee.Checked = False
        CheckBoxPercee.Visible = defaultvisibleCBP

        CheckBoxPercee.CheckState = CheckState.Unchecked
        CheckBoxPercee.Checked = False

        CheckBoxPossession.CheckState = CheckState.Unchecked
        CheckBoxPossession.Checked = False

        CheckBoxAacheter.CheckState = CheckState.Unchecked
        CheckBoxAacheter.Checked = False

        CheckBoxPrétéCaché.CheckState = CheckState.Unchecked
        CheckBoxPrétéCaché.Checked = False

    End Sub

    ''' <summary>
    ''' Adds a record after the licence count checks. It advances the per-collection sequence by
    ''' one, shows that number as the ID, blanks the fields and applies the configured defaults,
    ''' then sets ENCREATION until the next save.
    ''' </summary>
    Sub NouvelEnregistrement()
        Dim COUNTDEMANDE, nbrows As Integer
        Dim NewSeq As String
        Dim NextSequence As Integer

        Try
            ' The count query and the grid row count are each retried once, and fall back to 0 if
            ' both attempts fail.
            COUNTDEMANDE = MonnaieTableAdapter.CountDeMonnaie

        Catch ex As Exception
            Try
                COUNTDEMANDE = MonnaieTableAdapter.CountDeMonnaie
            Catch ex2 As Exception
                COUNTDEMANDE = 0
            End Try

        End Try

        Try
            nbrows = MonnaieDataGridView.RowCount
        Catch ex As Exception
            Try
                nbrows = MonnaieDataGridView.RowCount
            Catch ex2 As Exception
                nbrows = 0
            End Try
        End Try


        If ComboBoxCategorie.Tag = "0" Or STATUTLICENCE = 1 Then
            ' The expression reduces to a limit of 40: the check trips when either the database
            ' count or the grid rows exceed 40, for example 41 rows. Choosing Yes opens the
            ' Commander dialog, and no record is added in either case.
            If COUNTDEMANDE > 27 + COUNTDEMANDE + 13 - COUNTDEMANDE Or nbrows > 27 + COUNTDEMANDE + 13 - COUNTDEMANDE Then
                Dim RéponseMSG As String = MsgBox(PrintSc("yX p^nqfbe ^'éo]jrTkchj cpg ccferéb Xe hhi`oX [_ _eaeXj.") & vbCrLf & vbCrLf _
                    & PrintSc("Cfok aliXm_k _cqg\ fbigqTkchj, tlhj ^^rcw TZb^pco _X p^nqfbe ]hinièg\ ^hjr iX eif^pb W\ `b_fbf \mm eji\dcmé.") & vbCrLf & vbCrLf _
                       & PrintSc("Ffoa]gqXq-phqq ^V__map iT m_kogla ZifljèqX d[bjrbaXhm ?"), MsgBoxStyle.YesNo, PrintSc("I\llemk W'ém[eq_q\fh"))
                If RéponseMSG = vbYes Then

                    Commander.ShowDialog()
                End If
                Exit Sub
            End If
        End If

        ' Sorting by Num ascending before AddNew fixes the grid order that the new row joins.
        MonnaieDataGridView.Sort(Num, ComponentModel.ListSortDirection.Ascending)

        'Limite de fiches non déclarée
        If STATUTLICENCE = 3 Then
            ' Above 60 records with STATUTLICENCE 3, when both vval() and VCOMP are False,
            ' Showmsgpi runs and no record is added.
            If nbrows > 60 Or COUNTDEMANDE > 60 Then

                If Not vval() Then

                    If Not VCOMP Then
                        Showmsgpi()
                        Exit Sub
                    End If
                End If
            End If
        End If

        MonnaieBindingSource.AddNew()
        NewSeq = ""

        Try

            NewSeq = SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE).ToString

            ' An empty maximum means the collection has no sequence row yet; one is created
            ' starting at 0, NewSeq stays empty, and Val("") gives 0.
            If NewSeq = "" Then
                Try
                    SequenceTableAdapter.CreerNewCollection(0, NOM_WELVIVIA_COURANTE, "")
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            Try
                NewSeq = SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE).ToString
            Catch ex2 As Exception
                NewSeq = "0"
            End Try

        End Try

        ' For example, a maximum of 41 stores 42 as the new sequence and shows 42 in IDTextBox; a
        ' new collection gives 1.
        NextSequence = Val(NewSeq)


        Try
            SequenceTableAdapter.MettreAJourSequence(NextSequence + 1, NOM_WELVIVIA_COURANTE)
        Catch ex As Exception
            Try
                SequenceTableAdapter.MettreAJourSequence(NextSequence + 1, NOM_WELVIVIA_COURANTE)
            Catch ex2 As Exception

            End Try
        End Try


        IDTextBox.Text = NextSequence + 1
        ' Blanking runs after the ID is set, and the defaults below then overwrite the blanked
        ' checkboxes and fields.
        InitChampsABlanc()

        TextBoxWelviviaCourante.Text = NOM_WELVIVIA_COURANTE
        If POSSESSION_DEFAUT = "Oui" Then
            CheckBoxPossession.CheckState = CheckState.Checked
            CheckBoxPossession.Checked = True
        Else
            CheckBoxPossession.CheckState = CheckState.Unchecked
            CheckBoxPossession.Checked = False
        End If
        CheckBoxPercee.CheckState = CheckState.Unchecked
        CheckBoxPercee.Checked = False
        CheckBoxPrétéCaché.CheckState = CheckState.Unchecked
        CheckBoxPrétéCaché.Checked = False
        ' "None" marks a default that is not set, so the field is left blank.
        If NBEXEMPLAIRES_DEFAUT <> "None" Then QuantitéTextBox.Text = NBEXEMPLAIRES_DEFAUT
        If PARTICULARITE_DEFAUT <> "None" Then TextBoxGraveur.Text = PARTICULARITE_DEFAUT
        If AACHETER_DEFAUT = "Oui" Then
            CheckBoxAacheter.CheckState = CheckState.Checked
            CheckBoxAacheter.Checked = True
        Else
            CheckBoxAacheter.CheckState = CheckState.Unchecked
            CheckBoxAacheter.Checked = False
        End If

        If DATE_DEFAUT = "O" Then
            Try
                TxtBoxDateAcq.Text = DateTime.Now
                DateTimePicker1.Text = DateTime.Now
            Catch ex As Exception

            End Try

        End If

        TextBoxParticularite.Focus()
        ' Set last, after the defaults are written, so any handlers that fire while the fields
        ' fill still see the record as not in creation.
        ENCREATION = True
    End Sub
End Class
