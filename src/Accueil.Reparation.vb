' Warns when the record count goes over a limit that depends on the licence state, and repairs the
' current record's front image when it can be shown but not re-encoded. It also sizes the main
' grid's columns and saves their minimum widths, checks a URL with a timeout, and opens an image
' search built from the current record's fields. The methods share the grid MonnaieDataGridView,
' the licence state STATUTLICENCE and the form's text boxes. The image repair does nothing while
' DEMARRAGE is set.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Microsoft.Web.WebView2

Partial Public Class Accueil

    ''' <summary>
    ''' Returns True when the record count is over the limit for the current licence state, after
    ''' offering the ordering dialog; the user's answer does not change the result.
    ''' </summary>
    Function ControlEvalTropdeFiches() As Boolean
        ' -------------------------------------------
        ' Contrôle evaluation trop de fiches
        ' -------------------------------------------
        Dim Nbre As Integer, VREP As String, ResuTrop As Boolean = False
        ' With STATUTLICENCE 3 and either VCOMP or vval() true, the check is skipped and the
        ' function returns the default False.
        If STATUTLICENCE = 3 AndAlso (VCOMP OrElse vval()) Then
            Exit Function
        End If
        ' Calcul du nombre de fiches de la base courante
        Try
            Nbre = MonnaieTableAdapter.CountDeMonnaie.Value
        Catch ex As Exception
            ' The count query is retried once; if it fails again the count is taken as zero, so no
            ' warning is shown.
            Try
                Nbre = MonnaieTableAdapter.CountDeMonnaie.Value
            Catch
                Nbre = 0
            End Try
        End Try
        ' Example: 100 records trigger the warning when STATUTLICENCE is 1, but not when it is 3,
        ' where the warning starts at 121.
        If (STATUTLICENCE <> 3 And Nbre > 99) OrElse (STATUTLICENCE = 3 And Nbre > 120) Then
            VREP = MsgBox(PrintSc("Ifol qrf_`m^v skX m_kogla ['épZhs^g`ig.") & vbCrLf &
                          PrintSc("Cfok aliXm_k _cqg\ fbigqTkchj, tlhj ^^rcw TZknéngo _X p^nqfbe ]hinièg\") & vbCrLf &
                          PrintSc("Ffoa]gqXq-phqq ^V__map iT m_kogla ZifljèqX d[bjrbaXhm ?"),
                          MsgBoxStyle.YesNo, PrintSc("I\llemk W'ém[eq_q\fh"))
            If VREP = vbYes Then
                Commander.ShowDialog()
            End If
            ResuTrop = True
        End If
        ControlEvalTropdeFiches = ResuTrop
    End Function
    ''' <summary>
    ''' Saves the image to a throwaway stream to find out whether it can still be re-encoded, and
    ''' rebuilds it through the clipboard when it cannot.
    ''' </summary>
    Private Sub Reparation_Images()
        ' --------------------------------------------
        ' Réparation des images lors de la connexion
        ' --------------------------------------------
        Dim Img As Image
        If STATUTLICENCE <> 3 Then Exit Sub
        If DEMARRAGE = True Then Exit Sub
        Try
            ' Runs only when the grid is sorted on Num; if no column is sorted, this access
            ' throws, the exception is swallowed and the repair goes on.
            If MonnaieDataGridView.SortedColumn.Name <> "Num" Then Exit Sub
        Catch
        End Try
        Img = AversPictureBox.Image
        If Img Is Nothing Then Exit Sub
        Try
            Using ms As New MemoryStream()
                Img.Save(ms, Img.RawFormat)
            End Using
        Catch ex As Exception
            ' Only this HResult starts the repair; any other save failure is ignored.
            If ex.HResult = -2147467259 Then
                Try
                    ' The round trip through the clipboard gives a fresh bitmap, replacing and
                    ' then clearing whatever the clipboard held; success and failure are both
                    ' reported with the record ID.
                    My.Computer.Clipboard.SetImage(Img)
                    AversPictureBox.Image = My.Computer.Clipboard.GetImage
                    System.Windows.Forms.Clipboard.Clear()
                    EnvoyerPHP2("REPARATION_IMAGE", IDTextBox.Text)
                Catch ex2 As Exception
                    EnvoyerPHP2("PB_REPAR_IMAGE|" & IDTextBox.Text, ex2.Message)
                End Try
            End If
        End Try
    End Sub

    Private Sub MonnaieDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles MonnaieDataGridView.KeyDown
        If e.KeyCode = Keys.Delete Then
            SupprimerFiche()
        End If
    End Sub
    Private Sub TextBoxWelviviaCourante_MouseDown(sender As Object, e As MouseEventArgs) Handles TextBoxWelviviaCourante.MouseDown
        OuvrirCollection.AppelTextBoxWelviviaCourante = True
        OuvrirCollection.ShowDialog()
        Exit Sub
    End Sub

    Private Sub QuestionsFréquentesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuestionsFréquentesToolStripMenuItem.Click
        LancerPageWeb3("https://www.editeur.example/Bibliotheque-Livres.html#faq")
    End Sub
    ''' <summary>
    ''' Skips column 0 and, for each other column, saves the larger of its current width and its
    ''' header text width plus 10 px. Example: a 58 px header in a 50 px column saves 68.
    ''' </summary>
    Private Sub largeurMinimaleColonnes()
        ' Affecte une première fois une largeur approximative aux colonnes
        Dim Col As Integer, TexteEnTete As String, TailleTexte As Integer, wFont As Font, LargeurActuelle As Integer, MaxLargeur As Integer
        Dim VCLN As String
        For Col = 1 To MonnaieDataGridView.ColumnCount - 1
            TexteEnTete = MonnaieDataGridView.Columns(Col).HeaderText
            wFont = MonnaieDataGridView.Columns(Col).InheritedStyle.Font
            ' Mono leaves a column's inherited font empty: the grid's own is the one it inherits.
            If wFont Is Nothing Then wFont = MonnaieDataGridView.DefaultCellStyle.Font
            TailleTexte = TextRenderer.MeasureText(TexteEnTete, wFont).Width
            TailleTexte = TailleTexte + 10
            LargeurActuelle = MonnaieDataGridView.Columns(Col).Width
            MaxLargeur = Math.Max(LargeurActuelle, TailleTexte)
            ' Sauvegarde des largeurs mini de colonne dans la base de registre
            VCLN = MonnaieDataGridView.Columns(Col).Name
            ' Str puts a leading space before a positive number, so the value is saved as " 68".
            SaveSetting("RxField", "ListItem", "LAR-" & VCLN, Str(MaxLargeur))
        Next Col

    End Sub
    ''' <summary>
    ''' Widens column 0 only when the grid has more than 99 rows, measuring just the header and the
    ''' last row's value. It takes the larger of the two and adds 10 px: a 30 px header and a 35 px
    ''' value give 45.
    ''' </summary>
    Private Sub AjusterLargeurColonneNum()
        ' ------------------------------
        ' Ajuste la largeur Colonne Num
        ' ------------------------------
        If MonnaieDataGridView.Rows.Count > 99 Then
            ' Ajuste la largeur des colonnes 
            Dim Col As Integer, Row As Integer, TexteEnTete As String, TailleTexte As Integer, wFont As Font, LargeurActuelle As Integer, MaxLargeur As Integer
            Col = 0
            Row = MonnaieDataGridView.Rows.Count - 1
            TexteEnTete = MonnaieDataGridView.Columns(Col).HeaderText
            wFont = MonnaieDataGridView.Font
            TailleTexte = TextRenderer.MeasureText(TexteEnTete, wFont).Width
            LargeurActuelle = TextRenderer.MeasureText(MonnaieDataGridView.Rows(Row).Cells(Col).Value.ToString, wFont).Width
            MaxLargeur = Math.Max(TailleTexte, LargeurActuelle)
            MaxLargeur = MaxLargeur + 10
            MonnaieDataGridView.Columns.Item(Col).Width = MaxLargeur
        End If
    End Sub
    Public Function IsConnectedToInternet() As Boolean
        Return My.Computer.Network.IsAvailable()
    End Function
    ''' <summary>
    ''' Returns True only when the server answers with status 200 within time_out milliseconds; a
    ''' timeout, another status or any exception gives False.
    ''' </summary>
    Public Function accespageTimeOut(url As String, time_out As Integer) As Boolean
        '--------------------
        'Check for time out
        '--------------------
        Dim myHttpWebRequest As System.Net.HttpWebRequest, myHttpWebResponse As System.Net.HttpWebResponse, Result As Boolean = False
        Try
            myHttpWebRequest = System.Net.WebRequest.Create(url)
            myHttpWebRequest.Timeout = time_out
            myHttpWebResponse = myHttpWebRequest.GetResponse()
            If myHttpWebResponse.StatusCode = System.Net.HttpStatusCode.OK Then
                Result = True
            End If
            myHttpWebResponse.Close()
        Catch e As System.Net.WebException

        Catch ex As Exception

        End Try
        accespageTimeOut = Result
    End Function
    Private Sub ChercherImageDeLaCouvertureToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChercherImageDeLaCouvertureToolStripMenuItem.Click
        RechercherImage()
    End Sub
    Private Sub RechercherLimageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RechercherLimageToolStripMenuItem.Click
        RechercherImage()
    End Sub

    ''' <summary>
    ''' Builds the query from TextBoxParticularite with PaysComboBox appended after a space, or else
    ''' from TextBoxClasseur alone; when both are empty it only shows a message.
    ''' </summary>
    Private Sub RechercherImage()
        Dim chaine As String
        If Trim(TextBoxParticularite.Text) <> "" Then
            ' Faire la recherche avec le titre
            chaine = Trim(TextBoxParticularite.Text)
            If Trim(PaysComboBox.Text) <> "" Then chaine = chaine & " " & Trim(PaysComboBox.Text)
            ' Spaces become %20 and reserved characters are encoded, so the text stays a single
            ' query parameter.
            chaine = System.Uri.EscapeDataString(chaine)
            LancerPageWeb3("https://www.google.fr/search?hl=fr&tbm=isch&q=" & chaine)
        ElseIf Trim(TextBoxClasseur.Text) <> "" Then
            ' Faire la recherche avec le classeur
            chaine = Trim(TextBoxClasseur.Text)
            chaine = System.Uri.EscapeDataString(chaine)
            LancerPageWeb3("https://www.google.fr/search?hl=fr&tbm=isch&q=" & chaine)
        Else
            MsgBox("Pour que la recherche soit possible un des deux champs 'Titre' ou 'ISBN' doit être renseigné", vbInformation)
        End If
    End Sub
End Class
