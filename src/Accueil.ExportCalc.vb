' Gathers handlers of the Accueil form for spreadsheet export, link opening, Windows version
' detection, a character-shifting routine and trimming of combo box text. Export_OpenOffice drives
' OpenOffice Calc through its COM service manager, copying the headers and every row of
' MonnaieDataGridView into the first sheet, with the column order and selection taken from the
' shared ORDRE_EXCEL and COLONNES_A_EXPORTER arrays. ExportExcelOffice only probes which
' spreadsheet program answers, records it in TABLEUR_IMP and opens Options_Excel, holding the
' thread culture at en-US for the probe and restoring fr-FR on every exit. The other methods stand
' alone.
Partial Public Class Accueil

    Private Sub ToutRenuméroterToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToutRenuméroterToolStripMenuItem1.Click
        Renumerotation.ShowDialog()
    End Sub

    Private Sub Button1_Click_15(sender As Object, e As EventArgs)

    End Sub

    Private Sub CopierAuSeinDeLaMêmeBiblothèqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopierAuSeinDeLaMêmeBiblothèqueToolStripMenuItem.Click
        copier_fiche_multiple()
    End Sub

    Private Sub DéplacerDansUneAutreBibliothèqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DéplacerDansUneAutreBibliothèqueToolStripMenuItem.Click
        CopierVersAutreBiblio.ShowDialog()
    End Sub


    Public Sub Export_OpenOffice()
        ' fonction adaptée d'un exemple pour VB6

        Dim oServiceManager, oDesktop, oDoc, oSheet, oCell

        ' The empty vararg array is passed as the load arguments, so the new document opens with
        ' default options.
        Dim vararg() = {}, x As String = ","

        ' start Open Office API interface
        Try
            ' CreateObject throws when no OpenOffice service manager is registered; the Catch then
            ' shows the install message and leaves before any sheet work.
            oServiceManager = CreateObject("com.sun.star.ServiceManager")
            oDesktop = oServiceManager.createInstance("com.sun.star.frame.Desktop")
            ' The private:factory/scalc URL with the _blank frame creates a new, empty Calc
            ' document in its own window.
            oDoc = oDesktop.loadComponentFromURL("private:factory/scalc", "_blank", 0, vararg)
        Catch eInstall As Exception

            MsgBox("Cette fonction nécessite OpenOffice Calc." & vbCrLf & "Vérifiez que cette application est (correctement) installée. " & vbCrLf &
                   "Dans le cas contraire, vous pouvez l'installer gratuitement depuis www.openoffice.org/fr/")
            Exit Sub
        End Try

        Try
            oSheet = oDoc.getsheets.getbyindex(0)

            '' set the variable we'll be using to iterate through the cells in the sheet

            Dim i, ichg As Integer
            Dim j As Integer
            Dim k As Integer
            Dim strich As String
            Dim ind As Integer

            Dim borderline = oServiceManager.Bridge_GetStruct("com.sun.star.table.BorderLine")
            ' Calc reads a colour as &HRRGGBB, where RGB gives &HBBGGRR: &HFF is blue.
            borderline.Color = &HFF
            borderline.InnerLineWidth = 0
            borderline.OuterLineWidth = 26
            borderline.LineDistance = 24
            Dim borderline2 = oServiceManager.Bridge_GetStruct("com.sun.star.table.BorderLine")
            borderline.Color = &HFF
            borderline.InnerLineWidth = 0
            borderline.OuterLineWidth = 0
            borderline.LineDistance = 0
            Dim grandcadre = oServiceManager.Bridge_GetStruct("com.sun.star.table.TableBorder")
            borderline.OuterLineWidth = 50
            borderline.InnerLineWidth = 0
            borderline.Color = &H0
            grandcadre.IsTopLineValid = 1
            grandcadre.IsBottomLineValid = 1
            grandcadre.IsLeftLineValid = 1
            grandcadre.IsRightLineValid = 1
            grandcadre.IsHorizontalLineValid = 1
            grandcadre.IsVerticalLineValid = 1
            ' Because borderline is reassigned several times above, the values it carries into
            ' grandcadre are the last ones set: colour &H0, outer width 50, inner width 0 and line
            ' distance 0.
            grandcadre.TopLine = borderline
            grandcadre.BottomLine = borderline
            grandcadre.LeftLine = borderline
            grandcadre.RightLine = borderline
            grandcadre.HorizontalLine = borderline2
            grandcadre.VerticalLine = borderline2

            Dim cellule As DataGridViewColumn

            ' Ecrire le nom des colonnes 
            k = 0
            ' Header pass: i walks the output positions, ORDRE_EXCEL(i) gives the grid column to
            ' read, and COLONNES_A_EXPORTER(i) is tested by position, not by grid column. k counts
            ' only written columns, so skipped columns leave no gap; for example, if positions 0
            ' and 2 are exported and 1 is not, they land in sheet columns 0 and 1.
            For i = 0 To MonnaieDataGridView.Columns.Count - 1
                ichg = ORDRE_EXCEL(i)
                If COLONNES_A_EXPORTER(i) = True Then
                    oCell = oSheet.getCellByPosition(k, 0)
                    cellule = MonnaieDataGridView.Columns(ichg)
                    oCell.SetString(cellule.HeaderText)
                    ' cellule en couleur
                    oCell = oSheet.getcellbyposition(k, 0)
                    oCell.SetPropertyValue("CellBackColor", &H42EFF9)
                    ' texte en gras
                    oCell = oSheet.getCellByPosition(k, 0)
                    oCell.CharWeight = 150
                    oCell = oSheet.getCellByPosition(k, 0)
                    oCell.tableBorder = GrandCadre
                    k = k + 1
                End If
            Next i

            '' Now lets write stuff

            For j = 0 To MonnaieDataGridView.Rows.Count - 1
                ' k restarts at 0 for each grid row so every data row lines up under the headers
                ' written in the first pass.
                k = 0
                For i = 0 To MonnaieDataGridView.Columns.Count - 1
                    ichg = ORDRE_EXCEL(i)
                    If COLONNES_A_EXPORTER(i) = True Then
                        strich = MonnaieDataGridView(ichg, j).Value.ToString
                        ' Grid columns 6, 8, 14 and 15 hold flags stored as "1" or "0", shown as
                        ' Oui or Non; any other value passes through unchanged.
                        If ichg = 6 Or ichg = 8 Or ichg = 14 Or ichg = 15 Then
                            If strich = "1" Then strich = "Oui"
                            If strich = "0" Then strich = "Non"
                        End If
                        ' Grid columns 17 and 18 are reformatted as dd/MM/yyyy only when the text
                        ' is longer than 6 characters; DateTime.Parse uses the current thread
                        ' culture, and a parse failure keeps the original text.
                        If ichg = 17 Or ichg = 18 Then
                            If strich.Length > 6 Then
                                Try
                                    strich = (DateTime.Parse(strich).ToString("dd/MM/yyyy"))
                                Catch ex As Exception
                                End Try
                            End If
                        End If

                        ' Sheet row j + 1 is used because row 0 holds the headers.
                        oCell = oSheet.getCellByPosition(k, j + 1)
                        oCell.SetString(strich)

                        ' un cadre autour de la cellule

                        oCell = oSheet.getCellByPosition(k, j + 1)
                        oCell.tableBorder = GrandCadre
                        k = k + 1

                    End If
                Next i

            Next j

            ' optimizes the column width for each column
            For ind = 0 To MonnaieDataGridView.Columns.Count - 1
                oCell = oSheet.Columns(ind)
                oCell.OptimalWidth = True
            Next

            ' Reached only when the whole sheet was filled without error; any exception above
            ' jumps to the empty Catch, leaving the document with what was written so far and
            ' skipping this registry write.
            SaveSetting("RxField", "ListItem", "TEXP", "O")

        Catch exExport As Exception
        End Try

    End Sub


    Private Sub ExportExcelOffice()

        Dim tabOpen As Boolean = False
        Dim codeOpen As Boolean = False
        Dim classExcel As Excel.Application
        ' The culture is switched before creating the Excel object; every path out of the method
        ' sets it back to fr-FR.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        ' culture anglophone obligatoire pour une diffusion française correcte, vers XP et +

        '  http://support.microsoft.com/kb/306022

        ' http://support.microsoft.com/kb/306022/fr

        ' conseqience: le rangement dans DroitsStandards est nécessaire sinon plantage

        '  http://www.vbforums.com/showthread.php?t=512991

        ' http://www.vbforums.com/showthread.php?269831-Officially-supported-free-alternatives-to-MS-Office/page4

        'smile Lien très intéressant: utiliser les codes Microsoft via OpenOffice


        Try

            ' First attempt; if creation throws, the Catch falls back to ApplicationClass, then to
            ' the OpenOffice service manager.
            classExcel = New Excel.Application

            tabOpen = True

        Catch Exp As Exception  ' ' ne fonctionne pas si Excel existe mais n'est pas enregistré ?

            Try

                classExcel = New Excel.ApplicationClass

                tabOpen = True

            Catch Exp2 As Exception      'smile Bizarrement, O-o Write suit aussi cette séquence

                Dim oServiceManager, oDesktop
                Dim vararg() = {}, x As String = ","

                Try
                    ' OpenOffice is only probed here: creating the Desktop service is enough to
                    ' set codeOpen, and no document is opened.
                    oServiceManager = CreateObject("com.sun.star.ServiceManager")
                    oDesktop = oServiceManager.createInstance("com.sun.star.frame.Desktop")
                    codeOpen = True
                Catch Exp3 As Exception
                    ' The culture is restored before the message because Exit Sub skips the
                    ' restore at the end of the method.
                    Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("fr-FR")
                    MsgBox("Vérifiez si Excel est correctement installé sur votre PC." & vbCrLf & vbCrLf &
                           "Si Excel est installé, il peut être nécessaire de réparer votre suite Office" & vbCrLf &
                           "par le panneau de configuration de Windows, rubrique 'Programmes et fonctionnalités' :" & vbCrLf &
                           "-Cliquez sur le nom 'Microsoft Office', puis sur 'Modifier'." & vbCrLf &
                           "-Cliquez sur l'option 'Réparer', puis sur 'Continuer'.", MsgBoxStyle.Information, "Excel ne répond pas")
                    Exit Sub
                End Try

            End Try

        End Try

        ' Excel wins when both could answer, since the OpenOffice probe runs only after both Excel
        ' attempts failed; Options_Excel then reads TABLEUR_IMP to know which program was found.
        If tabOpen = True Then

            TABLEUR_IMP = "Excel"

            Options_Excel.ShowDialog()

        Else

            If codeOpen = True Then

                TABLEUR_IMP = "Open"

                Options_Excel.ShowDialog()

            End If

        End If

        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("fr-FR")

    End Sub

    Private Sub CouleurComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CouleurComboBox.SelectedIndexChanged

    End Sub

    Private Sub CouleurComboBox_TextChanged(sender As Object, e As EventArgs) Handles CouleurComboBox.TextChanged

    End Sub

    Public Sub LancerPageWeb3(lien As String)

        Try
            Try
                ' Hands the link to the shell's default handler; if that throws, chrome is started
                ' directly, and the error is reported through EnvoyerPHP2 only when that launch
                ' succeeds.
                System.Diagnostics.Process.Start(lien)

            Catch ex As Exception
                Process.Start("chrome", lien)
                EnvoyerPHP2("ERREUR-LancerPageWeb3-1", ex.Message)
            End Try
        Catch ex As Exception
            ' Reached only when starting chrome also threw; ShellExecute is the last attempt, and
            ' its failure is reported instead of raised.
            Try
                Dim TraitementVBC As String

                TraitementVBC = ShellExecute(0, "Open", lien, "", "", 1)
            Catch ex2 As Exception
                EnvoyerPHP2("ERREUR-LancerPageWeb3-2", ex2.Message)
            End Try
        End Try
    End Sub
    Public Function getOSPlatForm2() As String
        '' determines which OS plateform that whe are using

        Dim OSfullName As String
        Dim OSplatform As String

        ' Stays empty when no pattern matches, so callers get "" both for unknown systems and on
        ' exceptions.
        OSplatform = ""
        Try
            OSfullName = My.Computer.Info.OSFullName
            ' Tests run in order and later matches overwrite earlier ones; for an OS name
            ' containing WINDOWS 11 the result is W11. The bare "7" test matches any name
            ' containing that digit, unless a later test also matches.
            If UCase(OSfullName).Contains("XP") Then OSplatform = "XP"
            If UCase(OSfullName).Contains("VISTA") Then OSplatform = "Vista"
            If UCase(OSfullName).Contains("7") Or UCase(OSfullName).Contains("SEVEN") Then OSplatform = "Seven"
            If UCase(OSfullName).Contains("WINDOWS 8") Then OSplatform = "W8"
            If UCase(OSfullName).Contains("WINDOWS 10") Then OSplatform = "W10"
            If UCase(OSfullName).Contains("WINDOWS 11") Then OSplatform = "W11"
            getOSPlatForm2 = OSplatform
        Catch ex As Exception
            getOSPlatForm2 = ""
        End Try
    End Function

    ''' <summary>
    ''' Shifts each character with code 65 to 122 down by a key-driven amount and copies every other
    ''' character as is. The key "imports" is cycled only over shifted characters, so spaces and
    ''' digits do not advance it.
    ''' </summary>
    Public Function PrintSc(ByVal tc As String) As String
        'smile fonction encryptage et décriptage

        Dim tg As String
        Dim tc2 As String
        Dim i, j, ic, im, k As Integer
        Dim w, x As String
        tg = ""
        tc2 = ""

        x = "imports"

        i = 0
        For j = 1 To Len(tc)
            tc2 = Mid(tc, j, 1)
            ic = Asc(tc2)
            If ic >= 65 And ic <= 122 Then
                i = i + 1
                If i > Len(x) Then i = 1
                w = Mid(x, i, 1)
                ' Example: key letter i (105) gives 105 Mod 60 = 45; for input a (97), k = 52.
                im = Asc(w) Mod 60

                k = ic - im

                ' Values that fall below 65 wrap forward by 58, the size of the 65 to 122 range;
                ' continuing the example, 52 + 58 = 110, so a becomes n.
                If k < 65 Then k = k + Asc("z") - Asc("A") + 1

                tg = tg & Chr(k)
            Else
                tg = tg & tc2
            End If
        Next

        PrintSc = tg

    End Function

    Private Sub PaysComboBox_Validated(sender As Object, e As EventArgs) Handles PaysComboBox.Validated

        ' Text is assigned only when trimming changes it, so an already clean value triggers no
        ' TextChanged event; the four handlers below follow the same rule for their own combo
        ' boxes.
        If PaysComboBox.Text <> Trim(PaysComboBox.Text) Then PaysComboBox.Text = Trim(PaysComboBox.Text)
    End Sub
    Private Sub ComboBoxCategorie_Validated(sender As Object, e As EventArgs) Handles ComboBoxCategorie.Validated
        If ComboBoxCategorie.Text <> Trim(ComboBoxCategorie.Text) Then ComboBoxCategorie.Text = Trim(ComboBoxCategorie.Text)

    End Sub
    Private Sub MatièreComboBox_Validated(sender As Object, e As EventArgs) Handles MatièreComboBox.Validated
        If MatièreComboBox.Text <> Trim(MatièreComboBox.Text) Then MatièreComboBox.Text = Trim(MatièreComboBox.Text)

    End Sub

    Private Sub ComboBoxEtat_Validated(sender As Object, e As EventArgs) Handles ComboBoxEtat.Validated
        If ComboBoxEtat.Text <> Trim(ComboBoxEtat.Text) Then ComboBoxEtat.Text = Trim(ComboBoxEtat.Text)

    End Sub

    Private Sub CouleurComboBox_Validated(sender As Object, e As EventArgs) Handles CouleurComboBox.Validated
        If CouleurComboBox.Text <> Trim(CouleurComboBox.Text) Then CouleurComboBox.Text = Trim(CouleurComboBox.Text)

    End Sub
End Class
