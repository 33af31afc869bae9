' Partial code of the Accueil form that handles its toolbar and menu clicks, deletes records,
' reloads or re-filters the Monnaie grid, and restricts what can be typed into several text boxes.
' Deletion, "show all" and both filter replays fill or update MonnaieDBDataSet.Monnaie through
' MonnaieTableAdapter, always scoped to NOM_WELVIVIA_COURANTE, and then call maj_total. The filter
' routines read shared state: CHAMPS_FILTRE and VALEUR_FILTRE for a simple filter, the S*
' variables for a multi-criteria one. CHAMPS_FILTRE_RECAP and VALEUR_FILTRE_RECAP record the
' active filter. Handlers that open the recap or filter forms call SaveEnregistrement first.
' lireImage reads one image column through its own OleDb connection.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Data
Imports System.Runtime.InteropServices

Imports System.IO.Compression

Partial Public Class Accueil

    ''' <summary>
    ''' Opens its own OleDb connection from CNXSTRING and returns the Avers bytes of the first
    ''' Monnaie row whose Seq, Particularite and COL_TYPE match by LIKE. It returns Nothing when the
    ''' column is DBNull or when any step fails. With an empty result, Data.Read leaves no current
    ''' row, Data.Item then throws, and the catch turns that into Nothing.
    ''' </summary>
    Private Function lireImage(Seq As Integer, Titre As String, ByVal welvivia As String) As Byte()
        Dim cn As New System.Data.OleDb.OleDbConnection
        Dim readCmd As New Data.OleDb.OleDbCommand
        Dim readCmd2 As New Data.OleDb.OleDbCommand
        Dim Data As OleDbDataReader
        Dim ImageBytes As Byte() = Nothing
        Dim Reponse As String

        cn.ConnectionString = CNXSTRING


        Try

            ' In a Jet LIKE pattern, [ ] and ^ are pattern characters, so each one becomes the %
            ' wildcard. For example, "Tome [2]" becomes "Tome %2%", which matches that title and
            ' also any text that has "Tome " followed later by "2".
            Titre = Replace(Titre, "[", "%")
            Titre = Replace(Titre, "]", "%")
            Titre = Replace(Titre, "^", "%")
            ' A failed first Open is retried once. A second failure falls to the outer catch, so
            ' the function returns Nothing.
            Try
                cn.Open()
            Catch ex As Exception
                cn.Open()
            End Try

            readCmd.Connection = cn
            readCmd.CommandType = CommandType.Text

            readCmd.CommandText = "SELECT Avers FROM Monnaie where Seq like ? AND Particularite like ?  AND COL_TYPE like ?;"
            ' OleDb parameters bind by position, not by name, so these three must stay in the same
            ' order as the ? placeholders. Seq is passed as text because it is compared with LIKE.
            readCmd.Parameters.AddWithValue("?", CStr(Seq))
            readCmd.Parameters.AddWithValue("?", Titre)
            readCmd.Parameters.AddWithValue("?", welvivia)
            Data = readCmd.ExecuteReader
            Data.Read()
            ' Only the first matching row is read, even if the pattern matches several rows.
            If Not Data.Item("Avers").Equals(DBNull.Value) Then
                ImageBytes = Data.Item("Avers")
            End If
        Catch ex As Exception


        End Try


        cn.Close()
        ' If the failure happened before ExecuteReader, Data was never assigned. The error from
        ' closing it is swallowed here.
        Try
            Data.Close()
        Catch ex As Exception

        End Try
        Return ImageBytes

    End Function


    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click
        ' When ControlEvalTropdeFiches returns True, nothing else happens: the record is not saved
        ' and the recap form is not shown.
        If ControlEvalTropdeFiches() Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        SaveEnregistrement()
        FrmRecap = Recap
        FrmRecap.Show()
        ' BringToFront does not restore a minimized window, so a minimized recap form is maximized
        ' instead.
        If FrmRecap.WindowState = FormWindowState.Minimized Then
            FrmRecap.WindowState = FormWindowState.Maximized
        Else
            FrmRecap.BringToFront()
        End If


    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Same guard and save as ToolStripButton6_Click, followed by a modal dialog.
        If ControlEvalTropdeFiches() Then Exit Sub
        SaveEnregistrement()
        FiltreSimples.ShowDialog()
    End Sub
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        SaveEnregistrement()
        Filtres.ShowDialog()
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Options.ShowDialog()
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick(sender As Object, e As EventArgs)
        AfficherTout()
    End Sub

    Private Sub FiltresParDéfautToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FiltresParDéfautToolStripMenuItem.Click
        ' Selecting tab index 4 before ShowDialog makes the Options dialog open on that tab. Menu
        ' items below use the same pattern with other indexes.
        Options.TabControl1.SelectTab(4)
        Options.ShowDialog()
    End Sub

    Private Sub BindingNavigatorDeleteItem_Click(sender As Object, e As EventArgs) Handles BindingNavigatorDeleteItem.Click
        SupprimerFiche()
    End Sub

    Private Sub SupprimerFicheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SupprimerFicheToolStripMenuItem.Click
        SupprimerFiche()
    End Sub

    ''' <summary>
    ''' Deletes either the current row or every selected row. It then writes the DataTable back to
    ''' the database, refreshes the totals and updates the stored sequence value for
    ''' NOM_WELVIVIA_COURANTE. An empty grid returns at once.
    ''' </summary>
    Private Sub SupprimerFiche()
        Dim Reponse As String
        Dim LASEQUENCE As Integer

        Dim NBLIGNESSELECTIONNEES As Integer
        Dim SelectedRowCount As Integer
        Dim CPT1 As Single
        Dim CPT2 As Integer

        If MonnaieDataGridView.Rows.Count = 0 Then Exit Sub

        ' FLAG_SUP_ADD stays True for the whole deletion. The save errors are caught and shown
        ' inside, so the reset at the end always runs.
        FLAG_SUP_ADD = True

        ' Any row that has at least one selected cell is promoted to a selected row, so
        ' SelectedRows also counts rows chosen by cell selection. Exit For leaves only the column
        ' loop and moves on to the next row.
        For CPT1 = 0 To MonnaieDataGridView.RowCount - 1
            For CPT2 = 0 To MonnaieDataGridView.ColumnCount - 1
                If MonnaieDataGridView.Rows(CPT1).Cells(CPT2).Selected Then
                    MonnaieDataGridView.Rows(CPT1).Selected = True
                    Exit For
                End If
            Next
        Next


        SelectedRowCount = MonnaieDataGridView.SelectedRows.Count
        ' With zero or one selected row, the current row is deleted, not the selected one. The
        ' new-row placeholder cannot be removed, but the save below still runs.
        If SelectedRowCount < 2 Then
            Reponse = MsgBox("Voulez-vous supprimer la fiche courante ?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "Confirmation de suppression")
            If Reponse = vbYes Then

                If Not (MonnaieDataGridView.CurrentRow.IsNewRow) Then
                    MonnaieDataGridView.Rows.Remove(MonnaieDataGridView.CurrentRow)
                End If

                ' Validate and EndEdit push any pending edit into the DataTable. Update then
                ' writes the removals to the database. ScalarQuery runs after Update, so the value
                ' passed to MettreAJourSequence reflects the table after the deletion.
                Try
                    Me.Validate()
                    Me.MonnaieBindingSource.EndEdit()
                    Me.MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
                    maj_total()
                    LASEQUENCE = Me.MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE)
                    Me.SequenceTableAdapter.MettreAJourSequence(LASEQUENCE, NOM_WELVIVIA_COURANTE)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
                End Try

            End If
        Else
            ' The confirmation message shows the number of selected rows, for example "des 3
            ' fiches".
            Reponse = MsgBox("Confimez-vous la suppression des " & SelectedRowCount.ToString & " fiches sélectionnées ?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "SUPPRESSIONS DE PLUSIEURS FICHES")
            If Reponse = vbYes Then
                For Each row As DataGridViewRow In MonnaieDataGridView.SelectedRows

                    MonnaieDataGridView.Rows.Remove(row)

                Next
                Try
                    Me.Validate()
                    Me.MonnaieBindingSource.EndEdit()
                    Me.MonnaieTableAdapter.Update(Me.MonnaieDBDataSet.Monnaie)
                    maj_total()
                    LASEQUENCE = Me.MonnaieTableAdapter.ScalarQuery(NOM_WELVIVIA_COURANTE)
                    Me.SequenceTableAdapter.MettreAJourSequence(LASEQUENCE, NOM_WELVIVIA_COURANTE)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
                End Try
            End If


        End If
        FLAG_SUP_ADD = False
        ' Clearing the selection stops the row selection promoted above from carrying over into
        ' the next deletion.
        MonnaieDataGridView.ClearSelection()


    End Sub

    Private Sub CopierToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopierToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' Every keystroke in IDTextBox is discarded, including Backspace, and a message points to the
    ''' renumbering menu instead.
    ''' </summary>
    Private Sub IDTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles IDTextBox.KeyPress
        e.Handled = True
        MsgBox("La renumérotation des fiches existantes se fait par le menu Fiche/Renuméroter la fiche.", MsgBoxStyle.Information, "Mes Livres")
    End Sub

    Private Sub IDTextBox_KeyUp(sender As Object, e As KeyEventArgs) Handles IDTextBox.KeyUp

    End Sub

    ''' <summary>
    ''' Shows how long the record has been loaned when the hidden loan box is checked and
    ''' TextBoxDatePret holds a valid date. DateDiff counts calendar-day boundaries. A date three
    ''' days back gives "Prêté depuis 3 jours", and one day back gives "1 jour". The same day or a
    ''' future date gives 0 or less, which leaves the title empty. The title is cleared first, so it
    ''' never keeps text from a previous record.
    ''' </summary>
    Private Sub IDTextBox_TextChanged(sender As Object, e As EventArgs) Handles IDTextBox.TextChanged
        GroupBoxJoursPret.Text = ""
        If CheckBoxPrétéCaché.CheckState = CheckState.Checked Then
            If Not TextBoxDatePret.Text = "" Then
                Dim dateTxt As String = TextBoxDatePret.Text
                If IsDate(dateTxt) Then
                    Dim txt As String
                    Dim champTxt As String
                    Dim datePret As Date = CDate(dateTxt)
                    Dim nbDays As Integer
                    nbDays = DateDiff(DateInterval.Day, datePret, Now)
                    If nbDays > 1 Then
                        champTxt = " jours"
                    Else
                        champTxt = " jour"
                    End If
                    If nbDays > 0 Then
                        txt = "Prêté depuis " & nbDays & champTxt
                        GroupBoxJoursPret.Text = txt
                    End If
                End If
            End If
        End If

    End Sub


    Private Sub Button1_Click_1(sender As Object, e As EventArgs)


        MonnaieBindingSource.ResumeBinding()

    End Sub

    Private Sub AdministrationDesDonnéesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdministrationDesDonnéesToolStripMenuItem.Click




    End Sub

    ''' <summary>
    ''' Saves the current record and remembers its Num. It then reloads every row for
    ''' NOM_WELVIVIA_COURANTE, sorts by Num ascending, refreshes the totals and records "Afficher
    ''' tout" as the recap filter. When naviguer is True, it finally returns to the remembered
    ''' record. Any error in these steps is swallowed without a message.
    ''' </summary>
    Public Sub AfficherTout(Optional naviguer As Boolean = True)

        SaveEnregistrement()

        Try


            Dim currentNum As Integer
            Try

                ' Val keeps the leading number and gives 0 for text with no leading digits. A
                ' missing current row or a null cell throws, which sets currentNum to -1.
                currentNum = Val(MonnaieDataGridView.CurrentRow.Cells("Num").Value.ToString)
            Catch ex As Exception
                currentNum = -1

            End Try


            MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)

            MonnaieDataGridView.Sort(Num, System.ComponentModel.ListSortDirection.Ascending)
            maj_total()

            MonnaieTableAdapter.Dispose()


            CHAMPS_FILTRE_RECAP = "Afficher tout"
            VALEUR_FILTRE_RECAP = ""
            If naviguer Then
                NaviguerVersFiche(currentNum)
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub AfficherToutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AfficherToutToolStripMenuItem.Click
        AfficherTout()
    End Sub


    Private Sub RestaurerLaBaseDeDonnéeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestaurerLaBaseDeDonnéeToolStripMenuItem.Click
        Sauvegarde.TabControl1.SelectTab(1)
        Sauvegarde.ShowDialog()
    End Sub

    Private Sub MiseÀJourToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MiseÀJourToolStripMenuItem.Click
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Commander.ShowDialog()
    End Sub

    Private Sub DéverrouillageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DéverrouillageToolStripMenuItem.Click
        deve.ShowDialog()

    End Sub

    Private Sub SupportTechniqueToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ContacterAuteur()
    End Sub

    ''' <summary>
    ''' Builds a mailto URI and hands it to ShellExecute with the "open" verb, so the system's
    ''' mailto handler opens it. Each non-empty optional part adds "&amp;Name=value". A missing or
    ''' empty part has Len 0, which converts to False and is skipped. Values are inserted exactly as
    ''' given.
    ''' </summary>
    Sub SendMail(ByVal strAddress As String, Optional ByVal strCC_V As Object = Nothing, Optional ByVal strBCC_V As Object = Nothing, Optional ByVal strSubject_V As Object = Nothing, Optional ByVal strBodyText_V As Object = Nothing)

        '*** Function for sending emails ***
        Dim strCC As Object = CStr(strCC_V)
        Dim strBcc As Object = CStr(strBCC_V)
        Dim StrSubject As Object = CStr(strSubject_V)
        Dim strBodyText As Object = CStr(strBodyText_V)
        Dim strMailTo_V As String
        If Trim(CInt(Len(strCC))) Then strMailTo_V = "&CC=" & strCC
        If Trim(CInt(Len(strBcc))) Then strMailTo_V = strMailTo_V & "&BCC=" & strBcc
        If Trim(CInt(Len(StrSubject))) Then strMailTo_V = strMailTo_V & "&Subject=" & StrSubject
        If Trim(CInt(Len(strBodyText))) Then strMailTo_V = strMailTo_V & "&Body=" & strBodyText
        ' The Mid statement overwrites the leading "&" with "?", and only when at least one part
        ' was added. Example: with only the subject "Hi", "&Subject=Hi" becomes "?Subject=Hi", and
        ' the final string is "mailto:" plus the address plus "?Subject=Hi".
        If Len(strMailTo_V) Then Mid(strMailTo_V, 1, 1) = "?"
        strMailTo_V = "mailto:" & strAddress & strMailTo_V
        ShellExecute(0, "open", strMailTo_V, 0, 0, 1)

    End Sub
    Private Sub Button1_Click_2(sender As Object, e As EventArgs)
        MsgBox(MonnaieTableAdapter.CountDeMonnaie.Value)
    End Sub

    Private Sub AnnéeTextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Lets control characters through (codes below 32, such as Backspace 8) as well as the digits
    ''' 0 to 9 (codes 48 to 57). Any other typed character is discarded and a message is shown. Only
    ''' typed characters pass through this filter.
    ''' </summary>
    Private Sub TxtBoxPage_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtBoxPage.KeyPress

        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Then
            e.Handled = False
        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If

    End Sub


    Private Sub TxtBoxPage_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxPage.TextChanged
        ' A value of exactly "0" after trimming is shown as empty. "00" is left unchanged. Setting
        ' Text to "" raises TextChanged again, but that value does not match, so the handler does
        ' not loop.
        If Trim$(TxtBoxPage.Text) = "0" Then TxtBoxPage.Text = ""
    End Sub

    ''' <summary>
    ''' Same digit-only filter as TxtBoxPage_KeyPress.
    ''' </summary>
    Private Sub txtboxRangee_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtboxRangee.KeyPress

        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Then
            e.Handled = False
        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If

    End Sub


    Private Sub txtboxRangee_TextChanged(sender As Object, e As EventArgs) Handles txtboxRangee.TextChanged
        ' Same zero-clearing rule as TxtBoxPage_TextChanged.
        If Trim$(txtboxRangee.Text) = "0" Then txtboxRangee.Text = ""
    End Sub

    ''' <summary>
    ''' Same digit-only filter as TxtBoxPage_KeyPress.
    ''' </summary>
    Private Sub txtBoxPosition_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBoxPosition.KeyPress

        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Then
            e.Handled = False
        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If

    End Sub

    Private Sub txtBoxPosition_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub SommaireToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SommaireToolStripMenuItem.Click
        Help.ShowHelp(Me, "Aide-Mes-Livres.chm", HelpNavigator.TableOfContents)
    End Sub

    ''' <summary>
    ''' Re-runs the last simple filter by choosing the FillBy query that matches CHAMPS_FILTRE and
    ''' passing it VALEUR_FILTRE and NOM_WELVIVIA_COURANTE. A field name with no matching case
    ''' reloads every row for the collection. Any error is swallowed, and maj_total is then skipped.
    ''' </summary>
    Private Sub ReappliquerFiltreSimple()

        Try

            Select Case CHAMPS_FILTRE

                Case "Auteur"
                    Me.MonnaieTableAdapter.FillByPays(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()


                Case "Genre"
                    Me.MonnaieTableAdapter.FillByTheme(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()


                Case "Possession"
                    Dim VALEUR_FILTRE_ As String
                    ' "Oui" maps to 1 and "Non" maps to 0 for the integer parameter of
                    ' FillByPossession.
                    Select Case VALEUR_FILTRE
                        Case "Oui"
                            VALEUR_FILTRE_ = "1"
                        Case "Non"
                            VALEUR_FILTRE_ = "0"
                    End Select

                    Me.MonnaieTableAdapter.FillByPossession(Me.MonnaieDBDataSet.Monnaie, CInt(VALEUR_FILTRE_), NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()

                Case "Editeur"
                    Me.MonnaieTableAdapter.FillByCategorie(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()

                Case "N° ISBN"

                    Me.MonnaieTableAdapter.FillByClasseur(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()
                Case "Titre"
                    Me.MonnaieTableAdapter.FillByParticularite(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()
                Case "Livre lu"
                    Dim VALEUR_FILTRE_ As String
                    ' Same Oui/Non mapping, here passed to FillByDouble.
                    Select Case VALEUR_FILTRE
                        Case "Oui"
                            VALEUR_FILTRE_ = "1"
                        Case "Non"
                            VALEUR_FILTRE_ = "0"
                    End Select
                    Me.MonnaieTableAdapter.FillByDouble(Me.MonnaieDBDataSet.Monnaie, CInt(VALEUR_FILTRE_), NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()
                Case "Année"
                    Me.MonnaieTableAdapter.FillByAnnee(Me.MonnaieDBDataSet.Monnaie, VALEUR_FILTRE, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()
                Case Else
                    Me.MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
                    Me.MonnaieTableAdapter.Dispose()
            End Select

            maj_total()

        Catch ex As Exception
        End Try


        ' The recap filter is updated only for the fields listed here. For any other field, such
        ' as "Année" or "N° ISBN", the recap keeps its previous values.
        If CHAMPS_FILTRE = "Genre" Or CHAMPS_FILTRE = "Auteur" Or CHAMPS_FILTRE = "Possession" Or CHAMPS_FILTRE = "Editeur" Or CHAMPS_FILTRE = "Album" Or CHAMPS_FILTRE = LIBELLE_PARTICULARITE Or CHAMPS_FILTRE = "Livre lu" Then
            CHAMPS_FILTRE_RECAP = CHAMPS_FILTRE
            VALEUR_FILTRE_RECAP = VALEUR_FILTRE
        End If


    End Sub

    ''' <summary>
    ''' Replays the last multi-criteria search from the shared S* variables, always scoped to
    ''' NOM_WELVIVIA_COURANTE.
    ''' </summary>
    Private Sub ReappliquerFiltreMulti()

        Try


            ' The paired arguments are passed as lower and upper values. Any error, including a
            ' failed CInt, is shown, and maj_total is then skipped.
            Me.MonnaieTableAdapter.FillByRequeteComplexe(Me.MonnaieDBDataSet.Monnaie, SPAYS, CInt(SPOSSESSION1), CInt(SPOSSESSION2), STHEME, SDESIGNATION, SANNEE, CInt(SDOUBLE1), CInt(SDOUBLE2), SREF, SSTATUT, NOM_WELVIVIA_COURANTE, CInt(SPRETE1), CInt(SPRETE2))
            Me.MonnaieTableAdapter.Dispose()
            maj_total()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Erreur")
        End Try
    End Sub
    Private Sub ToolStripSplitButton2_MouseHover(sender As Object, e As EventArgs)

    End Sub

    Private Sub RéappliquerDerniereRechercheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RéappliquerDerniereRechercheToolStripMenuItem.Click
        ' Calls the ToolStripButton9 handler directly with the same sender and event arguments, so
        ' this menu item does exactly what that button does.
        ToolStripButton9_Click(sender, e)
    End Sub

    Private Sub Button1_Click_5(sender As Object, e As EventArgs)
    End Sub

    Private Sub Button1_Click_6(sender As Object, e As EventArgs)
        LIBELLE_NBPAGES = "aaaaa"
        ' An empty LIBELLE_NBPAGES restores the default "Catégories" wording. Otherwise, the
        ' label, the tooltip and the Categorie column header all take the custom text.
        If LIBELLE_NBPAGES = "" Then
            ToolTip1.SetToolTip(Button9, "Ajouter ou supprimer des catégories")
            Label12.Text = "Catégories"
            MonnaieDataGridView.Columns("Categorie").HeaderText = "Catégories"

        Else
            Label12.Text = LIBELLE_NBPAGES
            ToolTip1.SetToolTip(Button9, "Ajouter ou supprimer des éléments")
            MonnaieDataGridView.Columns("Categorie").HeaderText = LIBELLE_NBPAGES
        End If
    End Sub

    Private Sub LibéllésPersonnalisésToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LibéllésPersonnalisésToolStripMenuItem.Click
        Options.TabControl1.SelectTab(3)
        Options.ShowDialog()
    End Sub

    Private Sub ToolStripButton7_Click(sender As Object, e As EventArgs) Handles ToolStripButton7.Click

        Help.ShowHelp(Me, "Aide-Mes-Livres.chm", HelpNavigator.Topic, "html/Presentation.htm")


    End Sub
    Private Sub ValeurEstimeeTextBox_Validated(sender As Object, e As EventArgs) Handles ValeurEstimeeTextBox.Validated

        ' Commas become points once the box loses focus, so "12,50" is kept as "12.50".
        ValeurEstimeeTextBox.Text = ValeurEstimeeTextBox.Text.Replace(",", ".")

    End Sub

    Private Sub MsQuitter_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles MsQuitter.ItemClicked

    End Sub

    Private Sub PrixAchatTextBox_KeyDown(sender As Object, e As KeyEventArgs)
    End Sub

    Private Sub PrixAchatTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)

        ' Accepts control characters, digits, comma (44) and point (46). Anything else is
        ' discarded and a message is shown.
        If Asc(e.KeyChar) < 32 Then
            e.Handled = False
        ElseIf (Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58) Or Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46 Then
            e.Handled = False
        Else
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If

        ' A typed comma is replaced by a point, so this box always uses "." as its decimal
        ' separator, as ValeurEstimeeTextBox_Validated does.
        If Asc(e.KeyChar) = 44 Then
            e.KeyChar = "."
        End If

        ' A decimal point is rejected when the box is empty or already holds a ".", even as its
        ' first character. A comma is converted to "." before this test.
        If (Asc(e.KeyChar) = 44 Or Asc(e.KeyChar) = 46) And (CType(sender, TextBox).Text.IndexOf(".") >= 0 Or CType(sender, TextBox).Text = "") Then
            e.Handled = True
        End If
    End Sub


    Private Sub PrixAchatTextBox_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub Button1_Click_7(sender As Object, e As EventArgs)

        ' Toggles between Zoom and CenterImage. Any other size mode switches to Zoom.
        If AversPictureBox.SizeMode = PictureBoxSizeMode.Zoom Then
            AversPictureBox.SizeMode = PictureBoxSizeMode.CenterImage

        Else
            AversPictureBox.SizeMode = PictureBoxSizeMode.Zoom
        End If

    End Sub

    Private Sub AversPictureBox_Click(sender As Object, e As EventArgs)

    End Sub

End Class
