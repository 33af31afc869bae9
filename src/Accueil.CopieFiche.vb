' Duplicates collection records and applies the user's field layout on the main form. The layout
' routine reads column visibility, order and width from the VB application settings store and
' shows or hides the matching grid columns and form controls. A single copy works through the
' bound form: it snapshots the current fields, adds a new bound row, restores the fields and saves
' through the table adapter. A multi-row copy bypasses the binding and inserts each selected grid
' row with an OleDb command, then reloads the grid. Both copy paths draw new Seq values from the
' sequence table, and both enforce the evaluation-mode record limits before copying.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Office.Interop
Partial Public Class Accueil

    ''' <summary>
    ''' Filters keystrokes for a numeric amount: control characters such as Backspace pass, digits,
    ''' comma and period pass, and anything else is cancelled with a message. Typing "12,5" stores
    ''' "12.5"; a second separator, or one typed into an empty box, is refused.
    ''' </summary>
    Private Sub ValeurFacialeTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs)

        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False
        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")

        End If
        ' The comma is converted before the check below, so that check only ever needs to look for
        ' "." in the existing text.
        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = "."
        End If
        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, TextBox).Text.IndexOf(".") >= 0 Or CType(sender, TextBox).Text = "") Then
            e.Handled = True
        End If

    End Sub

    Private Sub ValeurFacialeTextBox_TextChanged(sender As System.Object, e As System.EventArgs)

    End Sub


    Private Sub Button13_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Valeur_facialeTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Rebuilds the visible layout from saved settings. VVR(i) drives both grid column i and its
    ''' matching form controls, so a column index and its controls must stay paired. Flags 16 and 17
    ''' affect only the grid and the export list.
    ''' </summary>
    Sub initchamp()

        Dim VVR(31) As Boolean
        Dim i As Integer
        Dim j As Integer


        ' Column 0 is always exported whatever the settings say.
        COLONNES_A_EXPORTER(0) = True

        For i = 1 To 25
            ' Str(i) yields " 1" with a leading space for positive numbers, so the key read is
            ' "HFR 1". Any code that writes these keys must build them the same way. A missing key
            ' defaults to visible.
            VVR(i) = GetSetting("RxField", "ListItem", "HFR" & Str(i), CStr(True))
            MonnaieDataGridView.Columns(i).Visible = VVR(i)
            COLONNES_A_EXPORTER(i) = VVR(i)

        Next
        TextBoxParticularite.Visible = VVR(1)
        Label14.Visible = VVR(1)
        PaysComboBox.Visible = VVR(2)
        PaysLabel.Visible = VVR(2)
        Button6.Visible = VVR(2)
        ComboBoxCategorie.Visible = VVR(3)
        Label12.Visible = VVR(3)
        Button9.Visible = VVR(3)
        txtBoxPosition.Visible = VVR(4)
        Label11.Visible = VVR(4)
        MatièreComboBox.Visible = VVR(5)
        MatièreLabel.Visible = VVR(5)
        Button12.Visible = VVR(5)
        CheckBoxPossession.Visible = VVR(6)
        QuantitéTextBox.Visible = VVR(7)
        Label22.Visible = VVR(7)
        CheckBoxPercee.Visible = VVR(8)

        ComboBoxEtat.Visible = VVR(9)
        Label15.Visible = VVR(9)
        Button10.Visible = VVR(9)
        TxtBoxPage.Visible = VVR(10)
        Label9.Visible = VVR(10)
        txtboxRangee.Visible = VVR(11)
        Label10.Visible = VVR(11)
        CouleurComboBox.Visible = VVR(12)
        EpoqueLabel.Visible = VVR(12)
        Button11.Visible = VVR(12)
        TextBoxCommentaires.Visible = VVR(13)
        Label18.Visible = VVR(13)
        CheckBoxAacheter.Visible = VVR(14)
        GroupBoxJoursPret.Visible = VVR(15)
        TxtBoxDateAcq.Visible = VVR(18)
        Label13.Visible = VVR(18)
        DateTimePicker1.Visible = VVR(18)
        ValeurEstimeeTextBox.Visible = VVR(19)
        Label21.Visible = VVR(19)
        PictureBox1.Visible = VVR(19)
        txtboxNbTirages.Visible = VVR(20)
        Label6.Visible = VVR(20)
        TextBoxClasseur.Visible = VVR(21)
        Label20.Visible = VVR(21)


        TxtboxDiametre.Visible = VVR(22)
        Label7.Visible = VVR(22)
        TextBoxGraveur.Visible = VVR(23)
        Label16.Visible = VVR(23)

        ' Flag 24 also sets LIEN_VISIBLE for other code. txtboxPoid is hidden in both branches;
        ' only the link box and its "+" edit button follow the flag.
        LIEN_VISIBLE = VVR(24)

        If LIEN_VISIBLE = False Then
            txtboxPoid.Visible = False
            txtLien.Visible = False
            ButtonEditer.Visible = False
        Else
            ButtonEditer.Visible = True
            txtboxPoid.Visible = False
            txtLien.Visible = True
            ButtonEditer.Text = "+"
        End If

        NotesTextBox.Visible = VVR(25)
        NotesLabel.Visible = VVR(25)

        ' i is 26 after the loop above, so q holds indexes 0 to 26. A missing POS key defaults to
        ' the column's own index, which keeps the designer order.
        Dim q(i) As Integer
        For i = 1 To MonnaieDataGridView.ColumnCount - 1
            q(i) = GetSetting("RxField", "ListItem", "POS" & Str(i), Str(i))
        Next


        ' The outer loop walks target positions in ascending order, so columns are placed from
        ' left to right. Each assignment is therefore made after every lower position has been
        ' set. Columns whose flag is off, including any past index 25 where VVR stays False, keep
        ' their current DisplayIndex.
        For i = 1 To MonnaieDataGridView.ColumnCount - 1
            For j = 1 To MonnaieDataGridView.ColumnCount - 1
                If (i = q(j) And VVR(j)) Then
                    MonnaieDataGridView.Columns(j).DisplayIndex = q(j)
                End If
            Next
        Next
        Dim LAR(31) As String
        Dim larg As Integer
        Dim F As String
        ' Width keys use the column name rather than the index, e.g. "LAR-Num". A missing, zero or
        ' non-numeric value (Val gives 0) leaves the designer width.
        For i = 0 To MonnaieDataGridView.ColumnCount - 1
            F = "LAR-" & MonnaieDataGridView.Columns(i).Name
            larg = Val(GetSetting("RxField", "ListItem", F, "0"))
            If larg > 0 Then MonnaieDataGridView.Columns(i).Width = larg
        Next

    End Sub

    ''' <summary>
    ''' Re-applies the saved layout on demand, e.g. after the options dialog has changed the
    ''' settings.
    ''' </summary>
    Private Sub Button13_Click_1(sender As Object, e As EventArgs)
        initchamp()
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
    End Sub


    ''' <summary>
    ''' Each list-editing menu saves the current record before opening its modal dialog, so pending
    ''' edits are not lost if the dialog changes the lists the form's combo boxes draw from.
    ''' </summary>
    Private Sub PaysToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PaysToolStripMenuItem1.Click
        SaveEnregistrement()
        Pays.ShowDialog()
    End Sub


    Private Sub DeviseToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles DeviseToolStripMenuItem1.Click
        SaveEnregistrement()
        Devises.ShowDialog()
    End Sub

    Private Sub MatièreToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MatièreToolStripMenuItem1.Click
        SaveEnregistrement()
        Matière.ShowDialog()
    End Sub

    Private Sub CouleurToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CouleurToolStripMenuItem1.Click
        SaveEnregistrement()
        Couleur.ShowDialog()
    End Sub


    Private Sub CatégorieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CatégorieToolStripMenuItem.Click
        SaveEnregistrement()
        FrmCategorie.ShowDialog()
    End Sub


    Private Sub EtatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EtatToolStripMenuItem.Click
        SaveEnregistrement()
        FrmEtat.ShowDialog()
    End Sub

    ''' <summary>
    ''' The filter dialogs first ask ControlEvalTropdeFiches and open nothing when it returns True.
    ''' </summary>
    Private Sub FiltresCumulatifsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiltresCumulatifsToolStripMenuItem.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        SaveEnregistrement()
        Filtres.ShowDialog()
    End Sub


    Private Sub ParChampsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParChampsToolStripMenuItem.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        SaveEnregistrement()
        FiltreSimples.ShowDialog()
    End Sub

    ''' <summary>
    ''' The three settings menus open the same default Options instance, each preselecting a
    ''' different tab (0, 1 or 2).
    ''' </summary>
    Private Sub PersonnaliserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PersonnaliserToolStripMenuItem.Click
        Options.TabControl1.SelectTab(0)
        Options.ShowDialog()
    End Sub

    Private Sub ParametresToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParametresToolStripMenuItem.Click
        Options.TabControl1.SelectTab(1)
        Options.ShowDialog()
    End Sub

    Private Sub ValeursParDéfautToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ValeursParDéfautToolStripMenuItem.Click
        Options.TabControl1.SelectTab(2)
        Options.ShowDialog()

    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' A new Recap instance is created per click, unlike the default form instances used by the
    ''' menus above.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs)
        Dim R As New Recap
        R.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the record shown in the form into a new bound row. Text, dates, checkboxes and the
    ''' front image are carried over, but the record ID is replaced with the next sequence number.
    ''' </summary>
    Private Sub copier_fiche()

        ' In this licence state, once the table already holds more than 40 records, the user is
        ' offered the purchase dialog and nothing is copied.
        If ComboBoxCategorie.Tag = "0" Or STATUTLICENCE = 1 Then
            If MonnaieTableAdapter.CountDeMonnaie.Value > 40 Then
                Dim r As String = MsgBox("La version d'évaluation est limitée en nombre de fiches." & vbCrLf &
                                         "Pour enlever cette limitation, vous devez acheter la version complète (nombre de fiches illimité)." & vbCrLf &
                                         "Désirez vous acheter la version complète ?", MsgBoxStyle.YesNo, "Version d'évaluation")
                If r = vbYes Then Commander.ShowDialog()
                Exit Sub
            End If

        End If

        If Me.MonnaieDataGridView.RowCount < 1 Then
            MsgBox("Aucune fiche à copier")

        Else

            ' Snapshot arrays indexed by field. Slots 3 and 4 of CAvant and slot 0 of NAVANT stay
            ' unused, and CAvant(0) keeps the old ID but is never restored.
            Dim CAvant(MonnaieDataGridView.Columns.Count + 3) As String
            Dim IAvant(3) As Image
            Dim NAVANT(4) As Boolean

            CAvant(0) = IDTextBox.Text
            CAvant(1) = PaysComboBox.Text
            CAvant(2) = DevisesComboBox.Text
            CAvant(5) = ValeurEstimeeTextBox.Text
            CAvant(6) = MatièreComboBox.Text
            CAvant(7) = CouleurComboBox.Text
            CAvant(8) = NotesTextBox.Text
            CAvant(9) = QuantitéTextBox.Text
            CAvant(10) = txtboxNbTirages.Text
            CAvant(11) = TxtboxDiametre.Text
            Dim vi As Boolean
            ' txtboxPoid is made visible only while its text is read, then returned to its
            ' previous visibility.
            vi = txtboxPoid.Visible
            txtboxPoid.Visible = True
            CAvant(12) = txtboxPoid.Text
            txtboxPoid.Visible = vi
            CAvant(13) = TextBoxClasseur.Text
            CAvant(14) = TxtBoxPage.Text
            CAvant(15) = txtboxRangee.Text
            CAvant(16) = txtBoxPosition.Text
            CAvant(17) = ComboBoxCategorie.Text
            CAvant(18) = TxtBoxDateAcq.Text
            CAvant(19) = TextBoxParticularite.Text
            CAvant(20) = ComboBoxEtat.Text
            CAvant(21) = TextBoxGraveur.Text
            CAvant(22) = TextBoxWelviviaCourante.Text
            CAvant(23) = TextBoxCommentaires.Text

            CAvant(24) = TextBoxDatePret.Text

            IAvant(0) = AversPictureBox.Image

            NAVANT(1) = CheckBoxPossession.Checked
            NAVANT(2) = CheckBoxPercee.Checked
            NAVANT(3) = CheckBoxAacheter.Checked
            NAVANT(4) = CheckBoxPrétéCaché.Checked


            ' The grid is sorted by Num before the add, and the second limit check below runs
            ' after this sort and after the snapshot.
            MonnaieDataGridView.Sort(Num, ComponentModel.ListSortDirection.Ascending)
            ' A second limit applies here: above 60 rows, the copy stops with Showmsgpi unless
            ' VCOMP is set or vval() succeeds.
            If STATUTLICENCE = 3 Then
                If MonnaieTableAdapter.CountDeMonnaie.Value > 60 Or MonnaieDataGridView.RowCount > 60 Then
                    If Not VCOMP Then
                        If Not vval() Then
                            Showmsgpi()
                            Exit Sub
                        End If
                    End If
                End If
            End If

            ' FLAG_SUP_ADD is raised only for the duration of AddNew, so code that reads it can
            ' tell this add apart from others.
            FLAG_SUP_ADD = True

            ' AddNew moves the binding to a blank row, which replaces what the bound controls
            ' display. The snapshot above is what survives it.
            MonnaieBindingSource.AddNew()

            FLAG_SUP_ADD = False

            ' Reserves the next ID for the current collection and stores it at once. If MaxSeq
            ' returns 57, the sequence table is set to 58 and the new record shows ID 58.
            Dim SSS As Integer = SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE)
            SequenceTableAdapter.MettreAJourSequence(SSS + 1, NOM_WELVIVIA_COURANTE)
            IDTextBox.Text = SSS + 1
            ' Clears the fields first so any field not restored below starts blank rather than
            ' keeping a leftover value.
            InitChampsABlanc()
            PaysComboBox.Text = CAvant(1)
            DevisesComboBox.Text = CAvant(2)
            ValeurEstimeeTextBox.Text = CAvant(5)
            MatièreComboBox.Text = CAvant(6)
            CouleurComboBox.Text = CAvant(7)
            NotesTextBox.Text = CAvant(8)
            txtboxNbTirages.Text = CAvant(10)
            TxtboxDiametre.Text = CAvant(11)
            txtboxPoid.Text = CAvant(12)
            TextBoxClasseur.Text = CAvant(13)
            TxtBoxPage.Text = CAvant(14)
            txtboxRangee.Text = CAvant(15)
            txtBoxPosition.Text = CAvant(16)
            ComboBoxCategorie.Text = CAvant(17)
            TxtBoxDateAcq.Text = CAvant(18)
            TextBoxParticularite.Text = CAvant(19)
            ComboBoxEtat.Text = CAvant(20)
            TextBoxGraveur.Text = CAvant(21)
            AversPictureBox.Image = IAvant(0)
            TextBoxWelviviaCourante.Text = CAvant(22)
            TextBoxCommentaires.Text = CAvant(23)

            TextBoxDatePret.Text = CAvant(24)

            ' Both CheckState and Checked are set in each branch. The Possession branch runs
            ' before the quantity is written, as the existing note explains.
            If NAVANT(1) Then
                CheckBoxPossession.CheckState = CheckState.Checked
                CheckBoxPossession.Checked = True
            Else
                CheckBoxPossession.CheckState = CheckState.Unchecked
                CheckBoxPossession.Checked = False
            End If
            ' Written once Possession is ticked, whose handler writes the default quantity.
            QuantitéTextBox.Text = CAvant(9)

            If NAVANT(2) Then
                CheckBoxPercee.CheckState = CheckState.Checked
                CheckBoxPercee.Checked = True
            Else
                CheckBoxPercee.CheckState = CheckState.Unchecked
                CheckBoxPercee.Checked = False
            End If

            If NAVANT(3) Then
                CheckBoxAacheter.CheckState = CheckState.Checked
                CheckBoxAacheter.Checked = True
            Else
                CheckBoxAacheter.CheckState = CheckState.Unchecked
                CheckBoxAacheter.Checked = False
            End If



            If NAVANT(4) Then
                CheckBoxPrétéCaché.CheckState = CheckState.Checked
                CheckBoxPrétéCaché.Checked = True
            Else
                CheckBoxPrétéCaché.CheckState = CheckState.Unchecked
                CheckBoxPrétéCaché.Checked = False
            End If


            ' Validate pushes pending control edits into the binding, and EndEdit commits the row
            ' before Update writes it. An error is shown in place of the success message.
            Try
                Me.Validate()
                Me.MonnaieBindingSource.EndEdit()
                Me.MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
                maj_total()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
                Exit Sub
            End Try
            ' After saving, selection is moved to the first cell of the current row, which is the
            ' new copy.
            Me.MonnaieDataGridView.ClearSelection()

            Me.MonnaieDataGridView.CurrentRow.Cells(0).Selected = True


            MsgBox("1 ligne dupliquée avec succès")
        End If

    End Sub

    ''' <summary>
    ''' The toolbar copy always goes through the multi-row path, which falls back to copier_fiche
    ''' when exactly one row is selected.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        copier_fiche_multiple()
    End Sub
    ''' <summary>
    ''' Duplicates every selected grid row by direct SQL inserts. Each copy gets consecutive Seq
    ''' numbers, starting one above the collection's current maximum. When the loop ends, the grid
    ''' is reloaded and the new rows are selected.
    ''' </summary>
    Private Sub copier_fiche_multiple()

        Dim COLLECOU As String = NOM_WELVIVIA_COURANTE
        Dim cpt As Integer
        Dim i As Integer
        Dim j As Integer
        Dim NumMonnaieSOURCE As Integer
        Dim ParticulariteSOURCE As String
        Dim auteurSOURCE As String
        Dim EditeurSOURCE As String
        Dim ANNEESOURCE As String
        Dim GenreSRCE As String
        Dim CollectionSRCE As String
        Dim LIENSOURCE As String
        Dim ISBN As String
        Dim [RESUME] As String
        Dim EPOQUE As String
        Dim NbTirage As String
        Dim NBPAGES As String
        Dim COMMENTSRCE As String
        Dim GRAVEURSRCE As String
        Dim TOMENN As Integer
        Dim PRIXX As String
        Dim SURR As Integer
        Dim sor As Integer
        Dim NBEXX As Integer
        Dim NX As Integer
        Dim AJOUR As Integer
        Dim GBS As Boolean
        Dim GBSDATE As Boolean
        Dim GBSTOME As Boolean
        Dim GBSSUR As Boolean
        Dim KA_LIGN As Integer
        Dim PREMSEQ As Integer

        ' A row counts as selected if any of its cells is selected. That row is promoted to a full
        ' row selection so SelectedRows below sees it.
        For i = 0 To Me.MonnaieDataGridView.RowCount - 1
            For j = 0 To Me.MonnaieDataGridView.ColumnCount - 1
                If Me.MonnaieDataGridView.Rows(i).Cells(j).Selected Then
                    Me.MonnaieDataGridView.Rows(i).Selected = True
                    Exit For
                End If
            Next
        Next


        KA_LIGN = Me.MonnaieDataGridView.SelectedRows.Count


        Dim NPT As Integer
        ' The count query is retried once. If both attempts fail, NPT stays 0 and the limit test
        ' sees only the selection. With 38 stored and 4 selected, 42 exceeds 41 and the copy is
        ' refused; with 3 selected, 41 passes.
        If ComboBoxCategorie.Tag = "0" Or STATUTLICENCE = 1 Then
            Try
                NPT = MonnaieTableAdapter.CountDeMonnaie

            Catch ex As Exception
                Try
                    NPT = MonnaieTableAdapter.CountDeMonnaie
                Catch exx As Exception

                End Try
            End Try

            If NPT + KA_LIGN > 41 Then
                ' The prompt and caption texts are passed through PrintSc before display.
                Dim r As String = MsgBox(PrintSc("yX p^nqfbe ^'éo]jrTkchj cpg ccferéb Xe hhi`oX [_ _eaeXj.") & vbCrLf & vbCrLf &
                                         PrintSc("Cfok aliXm_k _cqg\ fbigqTkchj, tlhj ^^rcw TZb^pco _X p^nqfbe ]hinièg\ ^hjr iX eif^pb W\ `b_fbf \mm eji\dcmé.") & vbCrLf & vbCrLf &
                                         PrintSc("Ffoa]gqXq-phqq ^V__map iT m_kogla ZifljèqX d[bjrbaXhm ?"), MsgBoxStyle.YesNo, PrintSc("I\llemk W'ém[eq_q\fh"))
                If r = vbYes Then Commander.ShowDialog()
                Exit Sub
            End If

        End If


        ' No selection stops here, and one row is handed to the single-record copy. Above 250 rows
        ' the confirmation adds a duration warning, and a No answer cancels before anything is
        ' written.
        If KA_LIGN = 0 Then MsgBox("Aucune ligne n'est sélectionnée", MsgBoxStyle.Information) : Exit Sub
        If KA_LIGN = 1 Then
            copier_fiche()
            Exit Sub
        ElseIf KA_LIGN > 1 Then
            Dim MESS As String = ""
            If KA_LIGN > 250 Then MESS = vbCrLf & vbCrLf & "La copie de " & KA_LIGN.ToString & " fiches peut prendre plusieurs minutes"
            If MsgBox("Confirmez-vous la duplication des " & KA_LIGN.ToString & " fiches sélectionnées ?" & MESS, MsgBoxStyle.YesNo, "DUPLICATION DE  " & KA_LIGN.ToString & "  FICHES") = vbNo Then Exit Sub
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        End If

        Dim MXSEQ As Integer
        ' One retry on failure. A second failure propagates out of this method.
        Try
            MXSEQ = SequenceTableAdapter.MaxSeq(COLLECOU)
        Catch ex As Exception
            MXSEQ = SequenceTableAdapter.MaxSeq(COLLECOU)
        End Try


        ' PREMSEQ remembers the first Seq issued so the new rows can be found after the reload. If
        ' MaxSeq is 100 and 3 rows are copied, they get 101, 102 and 103.
        PREMSEQ = MXSEQ + 1
        cpt = 0


        Dim DesignIndex As Integer
        ' Selected rows are walked from last to first. MXSEQ advances before each attempt, so a
        ' row whose insert fails leaves a gap in the numbers.
        For i = KA_LIGN - 1 To 0 Step -1
            MXSEQ = MXSEQ + 1
            ' Grid columns are read by their display names and later stored in differently named
            ' table fields. For example, "Titre" goes to Particularite and "Auteur" goes to Pays.
            ' Renaming a grid column breaks this read.
            NumMonnaieSOURCE = Val(Me.MonnaieDataGridView.SelectedRows(i).Cells("Num").Value.ToString)
            ParticulariteSOURCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Titre").Value.ToString
            auteurSOURCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Auteur").Value.ToString
            EditeurSOURCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Editeur").Value.ToString
            ANNEESOURCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Année").Value.ToString
            GenreSRCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Genre").Value.ToString
            CollectionSRCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Collection").Value.ToString
            PRIXX = Me.MonnaieDataGridView.SelectedRows(i).Cells("Prix").Value.ToString


            ISBN = Me.MonnaieDataGridView.SelectedRows(i).Cells("ISBN").Value.ToString
            LIENSOURCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Lien").Value.ToString
            [RESUME] = Me.MonnaieDataGridView.SelectedRows(i).Cells("Résumé").Value.ToString
            EPOQUE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Appréciation").Value.ToString
            NbTirage = Me.MonnaieDataGridView.SelectedRows(i).Cells("MotsClés").Value.ToString
            NBPAGES = Me.MonnaieDataGridView.SelectedRows(i).Cells("NBPages").Value.ToString
            COMMENTSRCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("CommPerso").Value.ToString
            GRAVEURSRCE = Me.MonnaieDataGridView.SelectedRows(i).Cells("Particularité").Value.ToString

            ' A database null in a cell reads back through ToString as an empty string, so a
            ' zero-length test marks empty cells. Empty date, Tome, Sur and Nbexemplaires cells
            ' become DBNull in the insert.
            GBSDATE = Me.MonnaieDataGridView.SelectedRows(i).Cells("DateAcquisition").Value.ToString.Length > 0
            Dim DATEAQ As String
            If GBSDATE Then DATEAQ = Me.MonnaieDataGridView.SelectedRows(i).Cells("DateAcquisition").Value.ToString


            ' Empty Aacheter, Possession and Lu cells are stored as 0 rather than null. GBS is
            ' reused for each of these checks and finally holds the Nbexemplaires result used for
            ' @Qtite.
            GBS = Me.MonnaieDataGridView.SelectedRows(i).Cells("Aacheter").Value.ToString.Length > 0
            If GBS Then
                AJOUR = Me.MonnaieDataGridView.SelectedRows(i).Cells("Aacheter").Value.ToString
            Else
                AJOUR = 0
            End If
            GBS = Me.MonnaieDataGridView.SelectedRows(i).Cells("Possession").Value.ToString.Length > 0
            If GBS Then
                NX = Me.MonnaieDataGridView.SelectedRows(i).Cells("Possession").Value.ToString
            Else
                NX = 0
            End If

            GBS = Me.MonnaieDataGridView.SelectedRows(i).Cells("Lu").Value.ToString.Length > 0
            If GBS Then
                sor = Me.MonnaieDataGridView.SelectedRows(i).Cells("Lu").Value.ToString
            Else
                sor = 0
            End If

            GBSTOME = Me.MonnaieDataGridView.SelectedRows(i).Cells("Tome").Value.ToString.Length > 0
            If GBSTOME Then
                TOMENN = Me.MonnaieDataGridView.SelectedRows(i).Cells("Tome").Value
            End If

            GBSSUR = Me.MonnaieDataGridView.SelectedRows(i).Cells("Sur").Value.ToString.Length > 0
            If GBSSUR Then
                SURR = Me.MonnaieDataGridView.SelectedRows(i).Cells("Sur").Value
            End If


            GBS = Me.MonnaieDataGridView.SelectedRows(i).Cells("Nbexemplaires").Value.ToString.Length > 0
            If GBS Then
                NBEXX = Me.MonnaieDataGridView.SelectedRows(i).Cells("Nbexemplaires").Value
            End If


            ' The image is fetched separately by record number, title and collection, because the
            ' grid holds only text values.
            Dim ImageBytes As Byte() = lireImage(NumMonnaieSOURCE, ParticulariteSOURCE, COLLECOU)

            ' Any failure for one row is swallowed here and the loop moves on. Only rows that
            ' complete add to cpt, which is the count reported at the end.
            Try
                Dim connexion2 As OleDbConnection
                connexion2 = New OleDbConnection(CNXSTRING)

                ' The connection open, the insert and the sequence update are each retried once
                ' after a first failure.
                Try
                    connexion2.Open()

                Catch ex As Exception
                    connexion2.Open()
                End Try

                ' OleDb binds parameters by position, not by name, so the AddWithValue calls below
                ' must follow exactly the order of this column list.
                Dim requete As String = "INSERT INTO Monnaie (Seq, COL_TYPE,Particularite,Pays,Categorie,Année,Matière, Etat,[Valeur estimée],Classeur,Poid,Notes, Page, Rangee, Aacheter,Possession, Percee, Qtite, Epoque,NbTirage,Diametre,CommPerso,Graveur,DateAcquisition, Avers) VALUES (@NumAcopier,@WelviviaCible,@Particularite,@Auteur,@Categorie,@Annee,@Matiere,@Etat,@Prix,@Classeur,@Poid,@Notes,@Page,@Rangee, @Aacheter, @Possession, @Percee, @Qtite,@Epoque,@NbTirage,@Diametre,@CommPerso,@Graveur,@DateAcquisition, @Image)"
                Dim cmdd As OleDbCommand = New OleDbCommand(requete, connexion2)
                cmdd.Parameters.AddWithValue("@NumAcopier", MXSEQ)
                cmdd.Parameters.AddWithValue("@WelviviaCible", COLLECOU)
                cmdd.Parameters.AddWithValue("@Particularite", ParticulariteSOURCE)
                cmdd.Parameters.AddWithValue("@Auteur", auteurSOURCE)
                cmdd.Parameters.AddWithValue("@Categorie", EditeurSOURCE)
                cmdd.Parameters.AddWithValue("@Annee", ANNEESOURCE)
                cmdd.Parameters.AddWithValue("@Matiere", GenreSRCE)
                cmdd.Parameters.AddWithValue("@Etat", CollectionSRCE)
                cmdd.Parameters.AddWithValue("@Prix", PRIXX)
                cmdd.Parameters.AddWithValue("@Classeur", ISBN)
                cmdd.Parameters.AddWithValue("@Poid", LIENSOURCE)
                cmdd.Parameters.AddWithValue("@Notes", [RESUME])

                If GBSTOME = True Then
                    cmdd.Parameters.AddWithValue("@Page", TOMENN)
                Else
                    cmdd.Parameters.AddWithValue("@Page", DBNull.Value)
                End If
                If GBSSUR = True Then
                    cmdd.Parameters.AddWithValue("@Rangee", SURR)
                Else
                    cmdd.Parameters.AddWithValue("@Rangee", DBNull.Value)
                End If

                cmdd.Parameters.AddWithValue("@Aacheter", AJOUR)
                cmdd.Parameters.AddWithValue("@Possession", NX)
                cmdd.Parameters.AddWithValue("@Percee", sor)

                If GBS = True Then
                    cmdd.Parameters.AddWithValue("@Qtite", NBEXX)
                Else
                    cmdd.Parameters.AddWithValue("@Qtite", DBNull.Value)
                End If

                cmdd.Parameters.AddWithValue("@Epoque", EPOQUE)
                cmdd.Parameters.AddWithValue("@NbTirage", NbTirage)
                cmdd.Parameters.AddWithValue("@Diametre", NBPAGES)
                cmdd.Parameters.AddWithValue("@CommPerso", COMMENTSRCE)
                cmdd.Parameters.AddWithValue("@Graveur", GRAVEURSRCE)


                If GBSDATE = True Then
                    cmdd.Parameters.AddWithValue("@DateAcquisition", DATEAQ)

                Else
                    cmdd.Parameters.AddWithValue("@DateAcquisition", DBNull.Value)
                End If

                ' A null or zero-length image result stores DBNull in Avers rather than an empty
                ' binary value.
                If ImageBytes IsNot Nothing AndAlso ImageBytes.Length > 0 Then
                    cmdd.Parameters.AddWithValue("@Image", ImageBytes)
                Else
                    cmdd.Parameters.AddWithValue("@Image", DBNull.Value)
                End If

                Try
                    cmdd.ExecuteNonQuery()
                Catch ex As Exception
                    cmdd.ExecuteNonQuery()
                End Try
                connexion2.Close()

                ' The sequence table is advanced after every inserted row, so an interruption
                ' part-way through still leaves it at the last Seq used. A second failure here is
                ' ignored and the row is still counted.
                Try
                    SequenceTableAdapter.MettreAJourSequence(MXSEQ, COLLECOU)
                Catch ex As Exception
                    Try
                        SequenceTableAdapter.MettreAJourSequence(MXSEQ, COLLECOU)
                    Catch exx As Exception
                    End Try
                End Try
                cpt = cpt + 1
            Catch ex As Exception

            End Try
        Next
        ' Reloads the grid so the rows inserted outside the binding become visible.
        AfficherTout(True)

        MonnaieDataGridView.ClearSelection()

        Dim itdex As Integer
        ' Scans from the bottom for the first copy's Num and scrolls to it. If the row is not
        ' found, DesignIndex stays 0 and the selection below starts at the top row.
        For itdex = Me.MonnaieDataGridView.Rows.Count - 1 To 0 Step -1
            Dim row As DataGridViewRow = MonnaieDataGridView.Rows(itdex)
            If row.Cells("Num").Value IsNot Nothing AndAlso row.Cells("Num").Value = PREMSEQ Then
                MonnaieDataGridView.FirstDisplayedScrollingRowIndex = row.Index
                DesignIndex = row.Index
                Exit For
            End If
        Next
        ' Selects the first cell of every row from the first copy to the end of the grid, which
        ' assumes the copies sort after it.
        For i = DesignIndex To Me.MonnaieDataGridView.Rows.Count - 1
            Me.MonnaieDataGridView.Rows(i).Cells(0).Selected = True
        Next
        If cpt = 1 Then
            MsgBox("1 ligne dupliquée avec succès")
        Else
            MsgBox(cpt.ToString & " lignes dupliquées avec succès")

        End If
    End Sub


End Class
