' Part of the main form's class: it exports the grid's rows into a new Excel workbook, optionally
' with one picture per row, and drives printing and print preview of the same grid. The export
' walks grid columns in the order given by ORDRE_EXCEL and writes only the positions flagged in
' COLONNES_A_EXPORTER. It writes a header row first, then one sheet row per grid row, converting
' some columns on the way. Several buttons save the current record with SaveEnregistrement before
' opening a lookup dialog, and leaving a grid row also saves. Resizing the form resizes the grid
' and recentres the collection text box.
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.Linq
Imports System.Data.SqlClient
Imports System.Drawing.Imaging

Partial Public Class Accueil

    ''' <summary>
    ''' Stores "P" under the VEP setting, sets STATUT2 to 1 and enables the unlocking menu item. It
    ''' then asks a Yes/No question whose text is built from five strings passed through PrintSc.
    ''' Only a Yes answer opens the Commander dialog.
    ''' </summary>
    Sub Showmsgpi()
        Dim Q_fin As String
        Dim msg_ok As String
        Dim msg_fin As String
        Dim msg_pi1 As String
        Dim msg_pi2 As String
        Dim r_pi As String

        msg_pi1 = PrintSc("Cfok _mkg`hnap à rg`fboco V\ fhcg`\\f, fap`\ [_ kécjbe mimnc mTinb_gmTkchj.")
        msg_pi2 = PrintSc("yX jZnrfV`jZpgla [_ \d_`he j^nkbg [_ \klpXip^n sk cicq ]spf` gh`gnh\ kna nlfjc[hc, bg [_ inmmbj_k `'_rgi_l hmd\Zc^hq aX hoZhgqé.")
        msg_ok = PrintSc("qéjckax sblm Z_fbg\l e] tbejchj al`gfèma k^\en^j_kg ?")
        msg_fin = PrintSc("(EéZ_ipgla  i[iebb W\ phppb Vf^^ `'_`g`pZpgla ginn bé__fknap iX ci`eafXc)")
        Q_fin = PrintSc("nZbZp bb _`]^jab e\]hik^a[é")


        ' The setting, the status and the menu state change before the question is asked, so they
        ' stay in effect whatever the user answers.
        SaveSetting("RxField", "ListItem", "VEP", "P")
        STATUT2 = 1

        DéverrouillageToolStripMenuItem.Enabled = True

        r_pi = MsgBox(msg_pi1 + vbNewLine + msg_pi2 + vbNewLine + vbNewLine + msg_ok + vbNewLine + vbNewLine + msg_fin, MsgBoxStyle.YesNo, Q_fin)

        If r_pi = vbYes Then
            Commander.ShowDialog()
        End If

    End Sub

    Private Sub PaysBindingSource2_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub BindingNavigatorCountItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorCountItem.Click

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub MonnaieBindingNavigator_RefreshItems(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonnaieBindingNavigator.RefreshItems

    End Sub

    ''' <summary>
    ''' TABLEUR_IMP is set before the shared Options_Impression dialog opens; "Impression" here and
    ''' "Aperçu" in the preview handler tell that dialog which action was asked for.
    ''' </summary>
    Private Sub ImprimerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImprimerToolStripMenuItem.Click
        TABLEUR_IMP = "Impression"
        Options_Impression.ShowDialog()
    End Sub

    Private Sub AperçuAvantImpressionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AperçuAvantImpressionToolStripMenuItem.Click
        TABLEUR_IMP = "Aperçu"
        Options_Impression.ShowDialog()
    End Sub
    ''' <summary>
    ''' The document title is the stored TIT setting, or NOM_WELVIVIA_COURANTE when none has been
    ''' saved. Orientation comes from the Paysage argument. A new DataGridViewPrinter over
    ''' MonnaieDataGridView and MyPrintDocument is assigned to MyDataGridViewPrinter on every call,
    ''' before the preview window opens.
    ''' </summary>
    Sub ApercuAvantImpression(Paysage As Boolean)
        '---------------------
        Dim TitreDoc As String
        TitreDoc = GetSetting("RxField", "ListItem", "TIT", NOM_WELVIVIA_COURANTE)
        MyPrintDocument.DocumentName = TitreDoc
        ' Printing.Margins values are in hundredths of an inch, so each side gets 0.4 inch.
        MyPrintDocument.DefaultPageSettings.Margins = New Printing.Margins(40, 40, 40, 40)
        MyPrintDocument.DefaultPageSettings.Landscape = Paysage

        MyDataGridViewPrinter = New DataGridViewPrinter(MonnaieDataGridView, MyPrintDocument, True, True, TitreDoc, New Font("Tahoma", 18, FontStyle.Bold, GraphicsUnit.Point), Color.Black, True)
        Dim PPV As New PrintPreviewDialog
        PPV.Height = 780
        PPV.Width = 1000
        PPV.Document = MyPrintDocument
        ' The preview opens at 80 % zoom in a 1000 by 780 pixel window.
        PPV.PrintPreviewControl.Zoom = 0.8
        PPV.ShowIcon = False
        PPV.ShowDialog()
    End Sub
    Private Sub MonnaieDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles MonnaieDataGridView.CellBeginEdit
    End Sub
    ''' <summary>
    ''' Each time the user leaves a grid row the record is saved, except while FLAG_SUP_ADD is True.
    ''' </summary>
    Private Sub MonnaieDataGridView_RowLeave(sender As Object, e As DataGridViewCellEventArgs) Handles MonnaieDataGridView.RowLeave
        If FLAG_SUP_ADD = True Then Exit Sub
        SaveEnregistrement()
    End Sub

    ''' <summary>
    ''' Saves the current record before the modal Pays dialog opens. The other lookup buttons below
    ''' follow the same save-then-open order.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        SaveEnregistrement()
        Pays.ShowDialog()
    End Sub
    Private Sub Accueil_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Redimensionner()
    End Sub
    ''' <summary>
    ''' UNITE_H and UNITE_V are one 29th of PictureSite's width and height. The grid keeps 2.7
    ''' status-strip heights free below it and 15 horizontal units free to its right. For example, a
    ''' PictureSite 580 pixels wide gives UNITE_H = 20, so the grid width is the form width minus
    ''' its left offset minus 300.
    ''' </summary>
    Sub Redimensionner()
        '------------------------------------
        LARGEUR_REF = PictureSite.Width
        HAUTEUR_REF = PictureSite.Height
        UNITE_H = LARGEUR_REF / 29 '29 unités
        UNITE_V = HAUTEUR_REF / 29 '29 unités
        MonnaieDataGridView.Height = Me.Height - MonnaieDataGridView.Top - StatusStrip1.Height * 2.7
        MonnaieDataGridView.Width = Me.Width - MonnaieDataGridView.Left - 15 * UNITE_H


        ' Recentring runs after every resize because the toolbar button positions it measures can
        ' change.
        PositionNomCollection()
        '------------------------------------

    End Sub

    ''' <summary>
    ''' Centres TextBoxWelviviaCourante in the gap between the right edge of ToolStripButton1 and
    ''' the left edge of ToolStripButton6, shifted 3 pixels right. LabelAfficherTout is then centred
    ''' on the box. For example, with FrmBG 100, FrmBD 500 and a 200-wide box: left = 100 + (400 -
    ''' 200) / 2 + 3 = 203.
    ''' </summary>
    Private Sub PositionNomCollection()
        Dim FrmBG As Integer
        Dim FrmBD As Integer
        Dim LargeurText As Integer

        FrmBG = ToolStripButton1.Bounds.Left + ToolStripButton1.Width
        FrmBD = ToolStripButton6.Bounds.Left
        LargeurText = Me.TextBoxWelviviaCourante.Width
        TextBoxWelviviaCourante.Left = FrmBG + (FrmBD - FrmBG - LargeurText) / 2 + 3
        LabelAfficherTout.Left = TextBoxWelviviaCourante.Left + (TextBoxWelviviaCourante.Width - LabelAfficherTout.Width) / 2

        ' If the box is wider than 1.1 times the gap (more than 440 for a 400 gap), it is moved to
        ' -600, off the left edge of the form.
        If LargeurText > 1.1 * (FrmBD - FrmBG) Then
            TextBoxWelviviaCourante.Left = -600
        Else
            TextBoxWelviviaCourante.Left = FrmBG + (FrmBD - FrmBG - LargeurText) / 2 + 3
        End If
        ' The label is positioned from the box's final Left, so it follows the box even when the
        ' box has been moved off screen.
        LabelAfficherTout.Left = TextBoxWelviviaCourante.Left + (TextBoxWelviviaCourante.Width - LabelAfficherTout.Width) / 2
    End Sub

    Private Sub NotesTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotesTextBox.TextChanged

    End Sub

    ''' <summary>
    ''' Swaps only the display order of grid columns 1 and 2; their indexes, which the export uses,
    ''' stay the same.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        With MonnaieDataGridView
            .Columns(1).DisplayIndex = 2
            .Columns(2).DisplayIndex = 1
        End With
    End Sub

    ''' <summary>
    ''' Fills a new, visible Excel workbook from MonnaieDataGridView. When expImage is True, every
    ''' data column shifts one column right (Décalage_Y = 1), and column A receives each row's
    ''' picture, HauteurImage points tall. All cell formatting failures are swallowed so that the
    ''' values still get written.
    ''' </summary>
    Sub Export_excel(expImage As Boolean, HauteurImage As Integer)
        Dim DestR As String

        Dim appli As Excel.Application
        Dim classeur As Excel.Workbook
        Dim feui As Excel.Worksheet

        Dim pos_image_left As Integer
        Dim pos_image_top As Integer

        Dim chaine As String
        Dim I As Integer, J As Integer
        Dim PosImage As System.Drawing.Image
        Dim ExportPath As String

        Dim Décalage_Y As Integer = 0
        Dim num_row As Integer

        If expImage Then Décalage_Y = 1

        num_row = 0

        ''---------------------------------------------------------------
        Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
        '-------------------

        Try
            ' The thread culture has just been switched to en-US for the whole export. Creating
            ' Excel is tried twice. If the second try also fails, fr-FR is restored, repair
            ' instructions are shown and the method returns without touching any sheet.
            appli = New Excel.ApplicationClass
        Catch ex As Exception
            Try
                appli = New Excel.ApplicationClass
            Catch exx As Exception
                Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("fr-FR")
                MsgBox("Vérifiez si Excel est correctement installé sur votre PC." + vbCrLf + vbCrLf + _
                       "Si oui, il est probablement nécessaire de réparer votre suite Office" + vbCrLf + _
                       "par le panneau de configuration de Windows, rubrique 'Programmes et fonctionnalités' :" + vbCrLf + _
                       "-Cliquez sur le nom 'Microsoft Office', puis sur 'Modifier'." + vbCrLf + _
                       "-Cliquez sur l'option 'Réparer', puis sur 'Continuer'.", vbInformation, "Excel ne répond pas")
                Exit Sub
            End Try
        End Try
        ' Pictures are written as JPEG files into an "sc" folder under the temp path, which is
        ' created when it is missing.
        If expImage = True Then
            If My.Computer.FileSystem.DirectoryExists(Path.GetTempPath() & "sc") = False Then
                Dim directory = New IO.DirectoryInfo(Path.GetTempPath())
                directory.CreateSubdirectory("sc")
            End If
            ExportPath = Path.GetTempPath() & "sc"
        End If
        Try
            ' Excel is shown before any data is written, so the workbook stays on screen with what
            ' was filled even if a later step fails.
            appli.Visible = True
            classeur = appli.Workbooks.Add(Reflection.Missing.Value)
            feui = classeur.ActiveSheet

            Dim num_col_excel As Integer = 0
            Dim J_IXL_origine As Integer,
            K As Integer
            ' K is the export position. ORDRE_EXCEL(K) gives the grid column to read, while
            ' COLONNES_A_EXPORTER is indexed by the position K. num_col_excel counts only the
            ' exported columns, so the sheet columns stay contiguous; with pictures, the first
            ' header lands in column 2.
            For K = 0 To MonnaieDataGridView.Columns.Count - 1
                J_IXL_origine = ORDRE_EXCEL(K)

                If COLONNES_A_EXPORTER(K) = True Then
                    feui.Cells(1, num_col_excel + 1 + Décalage_Y).Value = MonnaieDataGridView.Columns(J_IXL_origine).HeaderText
                    Try
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).font.bold = True
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).Interior.Color = System.Drawing.ColorTranslator.ToOle(Color.Chartreuse)
                        ' Border indexes 8, 7, 10 and 9 are Excel's top, left, right and bottom
                        ' edges; LineStyle 1 is a continuous line.
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).Borders(8).LineStyle = 1
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).Borders(7).LineStyle = 1
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).Borders(10).LineStyle = 1
                        feui.Cells(1, num_col_excel + 1 + Décalage_Y).Borders(9).LineStyle = 1
                    Catch ex As Exception
                    End Try
                    num_col_excel = num_col_excel + 1
                End If
            Next K
            feui.Rows(1).select()

            For I = 0 To MonnaieDataGridView.Rows.Count - 1
                'Largeur des colonnes exprimée en nombre de caractères Chiffres 0 à 9
                num_col_excel = 0
                If expImage Then
                    feui.Rows(I + 2).RowHeight = HauteurImage
                    ' With pictures, column A's width in characters is HauteurImage * 0.14; a
                    ' 100-point row gives a width of 14.
                    feui.Cells(1).ColumnWidth = (HauteurImage * 0.14)
                Else
                    feui.Rows(I + 2).RowHeight = 15
                End If
                For J = 0 To MonnaieDataGridView.Columns.Count - 1
                    J_IXL_origine = ORDRE_EXCEL(J)
                    If COLONNES_A_EXPORTER(J) = True Then
                        Try
                            ' A cell whose Value is Nothing makes ToString throw, and that cell is
                            ' written as an empty string.
                            chaine = MonnaieDataGridView.Item(J_IXL_origine, I).Value.ToString
                        Catch exx As Exception
                            chaine = ""
                        End Try
                        ' Grid columns 6, 8, 14 and 15 hold 1/0 flags, shown as Oui/Non; any other
                        ' content passes through unchanged.
                        If J_IXL_origine = 6 Or J_IXL_origine = 8 Or J_IXL_origine = 14 Or J_IXL_origine = 15 Then
                            'Oui/Non 
                            If chaine = "1" Then chaine = "Oui"
                            If chaine = "0" Then chaine = "Non"
                        End If
                        If expImage Then
                            ' The picture step runs once per row, at export position 0, and only
                            ' when that position is itself exported.
                            If J = 0 Then
                                Try
                                    feui.Cells(1, Décalage_Y).font.bold = True
                                    feui.Cells(1, Décalage_Y).Interior.Color = System.Drawing.ColorTranslator.ToOle(Color.LightGray)
                                    feui.Cells(1, Décalage_Y).Borders(8).LineStyle = 1
                                    feui.Cells(1, Décalage_Y).Borders(7).LineStyle = 1
                                    feui.Cells(1, Décalage_Y).Borders(10).LineStyle = 1
                                    feui.Cells(1, Décalage_Y).Borders(9).LineStyle = 1
                                Catch ex As Exception
                                End Try
                                MonnaieDataGridView.CurrentCell = MonnaieDataGridView.Rows(I).Cells(0)
                                MonnaieDataGridView.CurrentRow.Selected = True
                                If AversPictureBox.Image Is Nothing = False Then
                                    PosImage = AversPictureBox.Image
                                    ' The JPEG is named after IDTextBox's text; a failed save is
                                    ' ignored.
                                    DestR = ExportPath & Path.DirectorySeparatorChar & IDTextBox.Text & ".jpg"
                                    Try
                                        PosImage.Save(DestR, Imaging.ImageFormat.Jpeg)
                                    Catch ex As Exception
                                    End Try
                                    ' The left offset is 2 points plus HauteurImage * 0.14 *
                                    ' 0.115. For HauteurImage 100, that is 2 + 1.61, which rounds
                                    ' to 4 on assignment to the Integer. The picture is then 71
                                    ' points wide by 100 high.
                                    pos_image_left = feui.Cells(I + 2, num_col_excel + 1).left + 2 + HauteurImage * 0.14 * 0.115
                                    pos_image_top = feui.Cells(I + 2, num_col_excel + 1).top
                                    Try
                                        ' msoFalse for LinkToFile and msoCTrue for
                                        ' SaveWithDocument embed the image in the workbook rather
                                        ' than linking to the temp file.
                                        feui.Shapes.AddPicture(DestR, Office.MsoTriState.msoFalse, Office.MsoTriState.msoCTrue, pos_image_left, pos_image_top, 0.71 * HauteurImage, HauteurImage)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                        ' The leading apostrophe makes Excel keep column 21 as text instead of
                        ' converting it to a number or date.
                        If J_IXL_origine = 21 Then chaine = "'" & chaine

                        ' Columns 17 and 18 with more than 6 characters are parsed as dates and
                        ' rewritten as yyyy-MM-dd. Because parsing happens under en-US,
                        ' month-first input is assumed. Values that fail to parse are written
                        ' unchanged.
                        If J_IXL_origine = 17 Or J_IXL_origine = 18 Then
                            If chaine.Length > 6 Then
                                Try
                                    chaine = Date.Parse(chaine).ToString("yyyy-MM-dd")
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        If J_IXL_origine = 19 Then chaine = chaine.Replace(",", ".") 'remplacer la virgule des décimaux par un . (compatible USA)
                        Try
                            ' If writing the value fails, the cell gets an empty string instead.
                            feui.Cells(I + 2, num_col_excel + 1 + Décalage_Y).value = chaine
                        Catch ex As Exception
                            feui.Cells(I + 2, num_col_excel + 1 + Décalage_Y).value = ""
                        End Try

                        'Bordures des cellules : ----------------------------------
                        Try
                            ' Only the left, bottom and right edges are drawn here. The top line
                            ' of each cell comes from the bottom edge drawn by the header or by
                            ' the row above.
                            feui.Cells(I + 2, num_col_excel + 1 + Décalage_Y).Borders(7).LineStyle = 1
                            feui.Cells(I + 2, num_col_excel + 1 + Décalage_Y).Borders(10).LineStyle = 1
                            feui.Cells(I + 2, num_col_excel + 1 + Décalage_Y).Borders(9).LineStyle = 1

                        Catch ex As Exception
                        End Try
                        num_col_excel = num_col_excel + 1
                    End If
                Next
            Next
            Try
                ' Column widths are fitted once, after all rows are written; a failure leaves them
                ' as they were.
                feui.Columns.AutoFit()
            Catch ex As Exception
            End Try
            appli.Visible = True
            ' UserControl = True hands the Excel instance to the user, so it stays open after this
            ' method ends. The TEXP setting is stored as "E" only when the whole export succeeded.
            appli.UserControl = True
            SaveSetting("RxField", "ListItem", "TEXP", "E")
        Catch exc As Exception
            ' Any failure after Excel started lands here and is shown; spaces in the reported
            ' message become underscores. Excel stays open with whatever was written.
            EnvoyerPHP2("EXCEL_ERREUR", Replace(exc.Message, " ", "_"))
            MsgBox(exc.Message, MsgBoxStyle.Critical, "Erreur")
        End Try
        ' The fr-FR culture is restored here after both a completed export and a handled error.
        Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("fr-FR")
    End Sub

    Private Sub ExporterVersExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterVersExcelToolStripMenuItem.Click

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Options.ShowDialog()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shows the current display position of grid column 3.
        MsgBox(MonnaieDataGridView.Columns(3).DisplayIndex)
    End Sub

    ''' <summary>
    ''' When the picker gets focus, it takes the text box's date if that text parses as a date under
    ''' the current culture. Setting the value can fire ValueChanged, which rewrites the box in the
    ''' picker's own format.
    ''' </summary>
    Private Sub DateTimePicker1_Enter(sender As Object, e As EventArgs) Handles DateTimePicker1.Enter
        'Date 
        If IsDate(TxtBoxDateAcq.Text) = True Then
            DateTimePicker1.Value = TxtBoxDateAcq.Text
        End If
    End Sub

    Private Sub DateTimePicker1_RegionChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub DateTimePicker1_ValueChanged_1(sender As Object, e As EventArgs) Handles DateTimePicker1.ValueChanged
        ' Every change in the picker is copied back into TxtBoxDateAcq as the picker's displayed
        ' text.
        TxtBoxDateAcq.Text = DateTimePicker1.Text
    End Sub

    Private Sub TxtBoxDateAcq_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxDateAcq.TextChanged
        ' Text made only of whitespace is replaced by an empty string.
        If Trim(TxtBoxDateAcq.Text) = "" Then TxtBoxDateAcq.Text = ""
    End Sub

    Private Sub Button5_Click_1(sender As Object, e As EventArgs)


    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub MonnaieBindingSource_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles MonnaieBindingSource.AddingNew

    End Sub


    Private Sub MonnaieBindingSource_CurrentChanged(sender As Object, e As EventArgs) Handles MonnaieBindingSource.CurrentChanged

    End Sub

    Private Sub MonnaieDataGridView_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles MonnaieDataGridView.RowsAdded

    End Sub

    Private Sub MonnaieDataGridView_RowsRemoved(sender As Object, e As DataGridViewRowsRemovedEventArgs) Handles MonnaieDataGridView.RowsRemoved

    End Sub

    Private Sub MonnaieDataGridView_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles MonnaieDataGridView.UserAddedRow

    End Sub

    Private Sub Valeur_estiméeTextBox_TextChanged(sender As Object, e As EventArgs)


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SaveEnregistrement()
        Devises.ShowDialog()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        SaveEnregistrement()
        FrmCategorie.ShowDialog()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        SaveEnregistrement()
        FrmEtat.ShowDialog()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        SaveEnregistrement()
        Couleur.ShowDialog()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        SaveEnregistrement()
        Matière.ShowDialog()
    End Sub


    ''' <summary>
    ''' Unchecking clears the quantity. Checking fills in NBEXEMPLAIRES_DEFAUT, unless that is the
    ''' string "None", in which case the quantity is left as it is.
    ''' </summary>
    Private Sub CheckBoxPossession_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPossession.CheckedChanged
        If CheckBoxPossession.Checked = False Then
            QuantitéTextBox.Text = ""
        Else
            If NBEXEMPLAIRES_DEFAUT <> "None" Then
                QuantitéTextBox.Text = NBEXEMPLAIRES_DEFAUT
            End If
        End If
    End Sub

    ''' <summary>
    ''' Control characters (codes below 32, such as Backspace at 8) and the digits 0–9 (codes 48–57)
    ''' are accepted. Any other key is refused and a message is shown.
    ''' </summary>
    Private Sub QuantitéTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles QuantitéTextBox.KeyPress
        If Asc(e.KeyChar) < 32 Then
            ' caractères de contrôle : OK
            e.Handled = False
        ElseIf Asc(e.KeyChar) > 47 And Asc(e.KeyChar) < 58 Then
            ' caractères numériques : OK
            e.Handled = False
        Else
            ' caractère non numérique : on refuse
            e.Handled = True
            MsgBox("Seuls les caractères numériques sont acceptés dans ce champ.", MsgBoxStyle.Information, "Mes Livres")
        End If
    End Sub

    Private Sub QuantitéTextBox_TextChanged(sender As Object, e As EventArgs) Handles QuantitéTextBox.TextChanged
        ' Whitespace-only quantity text is normalised to an empty string.
        If Trim(QuantitéTextBox.Text) = "" Then QuantitéTextBox.Text = ""
        Try
            If (Val(QuantitéTextBox.Text) > 0) Then
            Else
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
