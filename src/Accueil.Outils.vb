Imports System.IO
Imports System.Net
Imports System.Drawing.Imaging

Imports System.Net.Mail
Imports System.Text.RegularExpressions

Imports System.Web
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports System.IO.Directory

Imports Newtonsoft.Json.Linq
Imports System.Globalization

Partial Public Class Accueil

    ''' <summary>
    ''' Clears RECHARGER_PAYS so this list is not reloaded again until the flag is set anew.
    ''' </summary>
    Private Sub RafraichirListeAuteur()
        RECHARGER_PAYS = False
        Me.PaysTableAdapter.Fill(Me.MonnaieDBDataSet.Pays)
        PaysTableAdapter.Dispose()
    End Sub

    Private Sub RafraichirListeEditeur()
        RECHARGER_CATEGORIE = False
        Me.CategorieTableAdapter.Fill(Me.MonnaieDBDataSet.Categorie)
        CategorieTableAdapter.Dispose()
    End Sub

    Private Sub RafraichirListeGenre()
        RECHARGER_MATIERE = False
        Me.MatièreTableAdapter.Fill(Me.MonnaieDBDataSet.Matière)
        MatièreTableAdapter.Dispose()
    End Sub

    Private Sub RafraichirListeCollection()
        RECHARGER_ETAT = False
        Me.EtatTableAdapter.Fill(Me.MonnaieDBDataSet.Etat)
        EtatTableAdapter.Dispose()
    End Sub

    Private Sub RafraichirListeAppreciation()
        RECHARGER_COULEUR = False
        CouleurTableAdapter.Fill(Me.MonnaieDBDataSet.Couleur)
        CouleurTableAdapter.Dispose()
    End Sub


    Private Sub ImporterDepuisOpenOfficeCalcToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImporterDepuisOpenOfficeCalcToolStripMenuItem.Click
        ImporterListeDepuisOffice()
    End Sub
    Private Sub ImporterDepuisExcelToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImporterDepuisExcelToolStripMenuItem.Click
        ImporterListeDepuisExcel()
    End Sub

    Sub Renommer_Welvivia_Demo()
        'petite application pour renommer la collection démo dans le cas ou les 2 collecs demo et livres auraient été installées preque en même temps.
        Dim Ncd As String
        Dim NCC As String
        'pour ne produire cette action qu'une seule fois
        Try
            ' Runs only while the current collection is "livres demo". Once renamed, the name no
            ' longer matches, so the rename happens at most once.
            If NOM_WELVIVIA_COURANTE = "livres demo" Then
                Ncd = "livres demo" 'la demo actuelle
                NCC = "Mes Livres"
                Dim RM As String = SequenceTableAdapter.MaxSeq(NCC).ToString 'recup max
                ' An empty maximum means no record uses "Mes Livres" yet, so renaming cannot merge
                ' into an existing collection.
                If RM = "" Then  ' requete pour trouver s'il reste pas un vestige 
                    SequenceTableAdapter.RenommerSequence(NCC, "", Ncd)
                    MonnaieTableAdapter.RenommerCollection(NCC, Ncd)
                    MonnaieTableAdapter.Dispose()
                    NOM_WELVIVIA_COURANTE = NCC
                    ' Stores the new name under NCC so the setting matches the renamed collection.
                    SaveSetting("RxField", "ListItem", "NCC", NCC)
                    AfficherTout(True)
                End If
            End If
        Catch ex As Exception
            'nothing
        End Try
    End Sub

    Private Sub PictureSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureSite.Click
        LancerPageWeb3("https://www.editeur-logiciel.example")
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        ' TABLEUR_IMP is set before the dialog opens, so it holds the chosen spreadsheet while the
        ' dialog runs.
        TABLEUR_IMP = "Excel"
        Options_Excel.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem12.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        TABLEUR_IMP = "Open"
        Options_Excel.ShowDialog()
    End Sub

    Private Sub ToolStripSplitButton1_ButtonClick_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick
        Dim LETableur As String
        LETableur = GetSetting("RxField", "ListItem", "TEXP", "")
        ' "E" and "O" open the options with that spreadsheet preselected. Any other value,
        ' including the empty default, exports directly.
        Select Case LETableur
            Case "E"
                TABLEUR_IMP = "Excel"
                Options_Excel.ShowDialog()
            Case "O"
                TABLEUR_IMP = "Open"
                Options_Excel.ShowDialog()
            Case Else
                ExportExcelOffice()
        End Select
    End Sub


    Private Sub ExporterVersexcelToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExporterVersexcelToolStripMenuItem1.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        TABLEUR_IMP = "Excel"
        Options_Excel.ShowDialog()
    End Sub

    Private Sub ExporterVersOpenOfficeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExporterVersOpenOfficeToolStripMenuItem.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        TABLEUR_IMP = "Open"
        Options_Excel.ShowDialog()
    End Sub

    Private Sub IDTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IDTextBox.VisibleChanged
        'rien
    End Sub

    Private Sub PrêterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrêterToolStripMenuItem.Click
        Dim Retour As Boolean
        Dim Rep As String
        ' The menu text decides the mode. Any text containing "retour", in any case, confirms a
        ' return; otherwise the loan dialog opens.
        Retour = LCase(PrêterToolStripMenuItem.Text).Contains("retour")
        If Not Retour Then
            Preter.ShowDialog()
        Else
            If Retour Then
                Rep = MsgBox("Confirmez-vous le retour du livre " & UCase(TextBoxParticularite.Text) & vbCrLf &
                "par l'emprunteur " & UCase(DevisesComboBox.Text) & " ?", MsgBoxStyle.YesNo, "Confirmation de retour")
                If Rep = vbYes Then
                    ' The loan fields are cleared before SaveEnregistrement so the saved record no
                    ' longer shows a loan.
                    CheckBoxPrétéCaché.Checked = False
                    CheckBoxPrétéCaché.CheckState = CheckState.Unchecked
                    GroupBoxJoursPret.Text = ""
                    TextBoxDatePret.Text = vbNullString
                    DevisesComboBox.Text = ""
                    SaveEnregistrement()
                End If
            End If
        End If
    End Sub

    Private Sub AideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AideToolStripMenuItem.Click
    End Sub

    Private Sub EditionProToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditionProToolStripMenuItem.Click
        VersionPro.ShowDialog()
    End Sub
    Private Sub MonnaieDataGridView_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles MonnaieDataGridView.ColumnWidthChanged
        Dim colName As String
        Dim colWidth As Integer
        ' Widths are saved only while DRAG_COLONNE is set, so resizes made with the flag off are
        ' not persisted. Str adds a leading space for positive numbers: 120 is stored as " 120".
        If DRAG_COLONNE Then
            colName = MonnaieDataGridView.Columns(e.Column.Index).Name
            colWidth = MonnaieDataGridView.Columns(e.Column.Index).Width
            SaveSetting("RxField", "ListItem", "LAR-" & colName, Str(colWidth))
        End If
    End Sub

    Private Sub VérifierNouvelleVersionToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VérifierNouvelleVersionToolStripMenuItem.Click
        'On regarde si l'utilisateur est connecté à internet sinon, ca donne rien:
        Dim Point As String = Globalization.CultureInfo.InstalledUICulture.NumberFormat.NumberDecimalSeparator
        Dim Isconnected As Boolean = IsConnectedToInternet()
        If Not Isconnected Then
            MsgBox("Veuillez vous connecter à Internet", vbInformation, "Pas de connexion")
            Exit Sub
        End If
        Dim RepM As String
        If Not NouvelleVersionDisponible() Then
            MessageBox.Show("Le logiciel est à jour." & Space(5),
               "Pas de nouvelle version disponible",
               MessageBoxButtons.OK, MessageBoxIcon.Information,
               MessageBoxDefaultButton.Button2)

            Exit Sub
        End If

        'Y a il une nouvelle version :
        RepM = MessageBox.Show("Une version plus récente du logiciel est disponible." & vbCrLf &
                               "Voulez-vous la télécharger maintenant ?", "Télécharger la dernière version",
                          MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                          MessageBoxDefaultButton.Button2)
        If RepM = vbYes Then
            MiseAjour.ShowDialog()
        End If
    End Sub

    Function NouvelleVersionDisponible() As Boolean
        Dim VersionNet As String
        Dim FTP_VERSION As Single
        Dim VERSION_EXE As Single

        NouvelleVersionDisponible = False
        'On regarde si l'utilisateur est connecté à internet sinon, ca donne rien:
        Dim Isconnected As Boolean = IsConnectedToInternet()
        If Not Isconnected Then Exit Function
        VersionNet = LireDerniereVersion()
        FTP_VERSION = 0
        VERSION_EXE = 0
        'une chaine "1,2" devient le nombre 1,2
        FTP_VERSION = ConvertNumerique(VersionNet)
        VERSION_EXE = ConvertNumerique(VERSION_COURANTE)
        ' Versions are compared as single numbers, not part by part: "1,10" reads as 1,1 and
        ' counts as older than "1,9". An empty answer from both servers converts to 0 and never
        ' reports a new version.
        If FTP_VERSION > VERSION_EXE Then
            NouvelleVersionDisponible = True 'Il y a une nouvelle version sur le serveur
        Else
            NouvelleVersionDisponible = False 'pas de nouvelle version
        End If
    End Function

    Public Function ConvertNumerique(st As String) As Single
        ConvertNumerique = 0
        Try 'Les textbox étant en français et intialisées avec Windows
            'la séparation décimale est la virgule, donc si l'utlisateur ecrit
            'un "." en lieu et place de la virgule ca va créer une erreur
            'car le format du System ne reconnait pas le point comme un
            'séparateur. D'où ce test qui va oter ces regression:
            st = Trim(st)
            ' Val only reads "." as a decimal point, so the value is split by hand around the
            ' first comma instead of relying on the system culture. Example: "2.05" becomes
            ' "2,05", with Ent "2" and Dec "05", giving 2 + 5 / 10^2 = 2,05. The leading zero is
            ' counted through Dec.Length.
            st = st.Replace(".", ",")
            If Not st.Contains(",") Then
                ConvertNumerique = Val(st)
            Else
                Dim iPos As Integer
                Dim Ent As String
                Dim Dec As String
                iPos = InStr(st, ",")
                Ent = Mid(st, 1, iPos - 1)
                Dec = Mid(st, iPos + 1, st.Length)
                ConvertNumerique = Val(Ent)
                ' A trailing separator, as in "2,", leaves Dec empty. Comparing it with 0 throws,
                ' and the catch keeps the integer part already assigned and reports the input.
                If Dec > 0 Then ConvertNumerique = Val(Ent) + Val(Dec) / (10 ^ Dec.Length)
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_FCT_NOUVELLE_VERSION2", st & "|" & VERSION_COURANTE)
        End Try
    End Function

    Public Function LireDerniereVersion() As String
        ' This setting applies to every later connection the process opens, not just this
        ' download.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim Test As String = ""
        Dim Mon_serveur As String
        Dim Fimp As Boolean = False
        LireDerniereVersion = ""
        Dim wc As New System.Net.WebClient
        Try
            Mon_serveur = "https://www.editeur-logiciel.example/lanc/livres/version.txt"
            wc.Headers.Add("User-Agent", "Livres") 'car d'autres agents semblent bloquer l'accès au fichier
            ' Only an exception moves on to the mirror. An empty answer from the main server
            ' leaves the result empty without trying it.
            Test = wc.DownloadString(Mon_serveur)
            If Test <> "" Then
                LireDerniereVersion = Test
            End If
        Catch ex As Exception
            Fimp = True
        End Try
        If Fimp Then
            Try
                wc.Headers.Add("User-Agent", "Livres") 'car d'autres agents semblent bloquer l'accès au fichier
                Mon_serveur = "https://miroir.editeur-logiciel.example/lanc/livres/version.txt"
                Test = wc.DownloadString(Mon_serveur)
                If Test <> "" Then
                    LireDerniereVersion = Test
                End If
            Catch ex As Exception
                'nothing
            End Try
        End If
    End Function

    Private Sub ToolStripNewVersionDispo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripNewVersionDispo.Click
        Dim RepM As String
        If NouvelleVersionDisponible() Then
            RepM = MessageBox.Show("Une version plus récente du logiciel est disponible." & vbCrLf &
                               "Voulez-vous la télécharger maintenant ?", "Télécharger la dernière version",
                          MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                          MessageBoxDefaultButton.Button2)
            If RepM = vbYes Then
                MiseAjour.ShowDialog()
            End If
        End If
    End Sub

    Private Sub GénérerFichierImageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GénérerFichierImageToolStripMenuItem.Click
        GenererImages.ShowDialog()
    End Sub

    Function clein() As Boolean
        clein = False

        Dim Fichini As String

        'On récupère le contenu du 4e enregistrement du fichier de contrôle :
        Dim FichNum As Short = FreeFile()
        Dim Chaine As String = ""
        Fichini = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\System"
        Fichini = Fichini & "\fmeonc.fcd"
        FileOpen(FichNum, Fichini, OpenMode.Random, , , 15)
        ' Records are 15 bytes long, so the fourth record starts at byte (4 - 1) * 15 + 1 = 46.
        ' The EOF test guards an empty file.
        If Not EOF(FichNum) Then FileGet(FichNum, Chaine, 4)  'lecture du 4e enregistrement
        FileClose(FichNum)

        Dim VDS As String
        VDS = GetSetting("RxField", "ListItem", "VDS", "0")
        Dim ref As Double

        ref = Math.Abs(Int(Math.Cos(Val(VDS)) * 1000000)) + Math.Abs(Int(Math.Sin(Val(VDS)) * 1000000)) + 11805234

        ' True only when the stored record equals the value derived from VDS and vval also
        ' succeeds.
        If Val(Chaine) = ref Then
            If vval() Then clein = True
        End If


    End Function

    Sub NormaliserISBN()
        Dim OleDbCommandNormal As New OleDb.OleDbCommand
        Dim StrSqlNormal As String
        Dim Boucle As Integer = 0

        'Nettoyage des tirets dans les codes ISBN ---------------------------------------------------------
        Do While Boucle < 5
            Dim OleDbConn As New OleDb.OleDbConnection(CNXSTRING)
            OleDbConn.Open()
            'il convient de lancer cinq fois cette requete pour cinq tirets saisis
            'par un utilisateur
            'on souhaite éliminer systématiquement les tirets dans le champ ISBN
            StrSqlNormal = "Update(Monnaie) SET Classeur = MID (Classeur , 1 ,INSTR (Classeur ,  '-' ) -  1  ) + MID ( Classeur , INSTR ( Classeur ,  '-' ) + 1,Len(Classeur)- INSTR ( Classeur ,  '-' )) WHERE INSTR ( Classeur ,  '-' )  >  0"
            OleDbCommandNormal = New OleDb.OleDbCommand(StrSqlNormal, OleDbConn)
            OleDbCommandNormal.ExecuteNonQuery()
            StrSqlNormal = "Update(Monnaie) SET Classeur = MID (Classeur , 1 ,INSTR (Classeur ,  ' ' ) -  1  ) + MID ( Classeur , INSTR ( Classeur ,  ' ' ) + 1,Len(Classeur)- INSTR ( Classeur ,  ' ' )) WHERE INSTR ( Classeur ,  ' ' )  >  0"
            OleDbCommandNormal = New OleDb.OleDbCommand(StrSqlNormal, OleDbConn)
            OleDbCommandNormal.ExecuteNonQuery()

            ' LEN of the line feed is 1, so the length here works out the same as in the two
            ' statements above.
            StrSqlNormal = "Update(Monnaie) SET Classeur = MID (Classeur , 1 ,INSTR (Classeur ,  '" & Chr(10) & "' ) -  1  ) + MID ( Classeur , INSTR ( Classeur ,  '" & Chr(10) &
                "' ) + 1,Len(Classeur)- INSTR ( Classeur ,  '" & Chr(10) & "' )- LEN ( '" & Chr(10) &
                "' )  +  1 ) WHERE INSTR ( Classeur ,  '" & Chr(10) & "' )  >  0"
            OleDbCommandNormal = New OleDb.OleDbCommand(StrSqlNormal, OleDbConn)
            OleDbCommandNormal.ExecuteNonQuery()
            OleDbConn.Close()
            Boucle = Boucle + 1
        Loop
    End Sub


    Private Sub TextBoxClasseur_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextBoxClasseur_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Replace removes every hyphen and space, unlike the database pass, which removes at most
        ' five of each.
        TextBoxClasseur.Text = TextBoxClasseur.Text.Replace("-", "")
        TextBoxClasseur.Text = TextBoxClasseur.Text.Replace(" ", "")
    End Sub


    Private Sub RechercherParCodeBarreISBNToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SaveEnregistrement()
        RechercheISBN.ShowDialog()
    End Sub

    Private Sub Button1_Click_18(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub MonnaieDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles MonnaieDataGridView.CellLeave
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem16.Click
    End Sub

    Private Sub CouverturesMosaïqueToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CouverturesMosaïqueToolStripMenuItem.Click
        If ControlEvalTropdeFiches() Then Exit Sub
        ORIGINE_LANCRECAP = "Menu_miniature"

        SaveEnregistrement()
        FrmRecap = Recap
        FrmRecap.Show()
        ' A minimized recap window is maximized with ButtonPlus and ButtonMoins shown. A window
        ' already open is only brought to the front.
        If FrmRecap.WindowState = Windows.Forms.FormWindowState.Minimized Then
            FrmRecap.WindowState = Windows.Forms.FormWindowState.Maximized
            FrmRecap.ButtonPlus.Visible = True
            FrmRecap.ButtonMoins.Visible = True

        Else
            FrmRecap.BringToFront()
        End If

    End Sub

    Private Sub DecitrefrToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DecitrefrToolStripMenuItem.Click

        ' Any occurrence of "decitre" anywhere in the downloaded list blocks this connector.
        If CHAINE_CONNECTEUR.Contains("decitre") Then
            MsgBox("connecteur suspendu")
            Exit Sub
        End If

        FrmNAV.ADRESSE_A_LANCER = "https://www.decitre.fr/"
        FrmNAV.ShowDialog()


    End Sub

    Sub Test_BlocageConnecteurs()
        'fonction de teste si le connecteur est operationnel
        'sinon il est bloqué à distance (en web)
        'et alors ne sera malheureusement pas utilisable
        'à moins d'une mise à jour du logiciel.
        Dim ListeTemporaire As String
        Dim ReadText As String

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        If TEST_BLOCAGE_CONN Then Exit Sub

        Dim Isconnected As Boolean = IsConnectedToInternet()
        If Not Isconnected Then
            Exit Sub
        End If

        Dim wc As New System.Net.WebClient
        Try
            ListeTemporaire = "https://www.editeur-logiciel.example/lanc/livres/connecteurs.txt"

            wc.Headers.Add("User-Agent", "Livres") 'car d'autres agents semblent bloquer l'accés au fichier
            ReadText = wc.DownloadString(ListeTemporaire)
            If ReadText <> "" Then
                CHAINE_CONNECTEUR = ReadText
            End If
        Catch ex As Exception
            'rien
        End Try

        ' Set even when the download failed, so the list is fetched at most once. When offline,
        ' the method returns before this line and a later call tries again. Without a usable
        ' answer, CHAINE_CONNECTEUR keeps its previous value.
        TEST_BLOCAGE_CONN = True
    End Sub

    Public Function ISBN_deja_present(ByVal Nisbn As Object) As Boolean
        ISBN_deja_present = False 'true si l'ISBN de la fiche est deja présent dans la Colmunn "ISBN" de MonnaieDataGridView
        ' donc si double foulée
        Dim Rep As System.Nullable(Of Integer)
        Try
            ' Counted within the current collection only, so the same ISBN in another collection
            ' is not a duplicate here. A null count is not above zero, and an error is swallowed;
            ' both give False.
            Rep = MonnaieTableAdapter.Count_ISBN(Nisbn, NOM_WELVIVIA_COURANTE) 'Rep=1 si deja un dans la table

            If Rep > 0 Then
                ISBN_deja_present = True
            End If
        Catch ex As Exception
            'rien
        End Try
    End Function

    ''' <summary>
    ''' Only ends the request and closes the stream unread. Any failure is ignored, since the
    ''' callback has no caller to report to.
    ''' </summary>
    Private Shared Sub ResponseCallback(ByVal ar As IAsyncResult)
        Try
            Dim MyRequestState As RequestState
            Dim MyWebRequest As HttpWebRequest
            Dim MyWebResponse As HttpWebResponse
            Dim ResponseStream As Stream
            MyRequestState = CType(ar.AsyncState, RequestState)
            MyWebRequest = MyRequestState.Request
            MyWebResponse = CType(MyWebRequest.EndGetResponse(ar), HttpWebResponse)
            ' Continuing with WebResponse, let's get stream response
            ResponseStream = MyWebResponse.GetResponseStream
            ' Don't need this, so close it.
            ResponseStream.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click_19(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnvoyerPHP2("TTTTT", "rapide")

    End Sub

    Private Sub ToolStripButton4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        Dim Num As Integer
        If STRINGSORT = "" Then Exit Sub
        Try
            Num = Val(MonnaieDataGridView.CurrentRow.Cells("Num").Value.ToString) 'recup num 
        Catch
            Num = -1
        End Try

        ' Reapplies the last sort kept in STRINGSORT and clears RESETSORT, so the next Ctrl-click
        ' extends this sort instead of clearing it. Num is -1 when reading the current row's Num
        ' cell fails, and NaviguerVersFiche receives that value.
        MonnaieBindingSource.Sort = STRINGSORT
        RESETSORT = False
        NaviguerVersFiche(Num) 'pour se repositionner sur la ligne en cours
    End Sub

    Private Sub MonnaieDataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles MonnaieDataGridView.ColumnHeaderMouseClick
        Dim Ls_NomCol As String
        Dim Ls_Sort As String
        Dim Fait As Boolean = False

        ' A click without Ctrl changes no sort. It only flags the next Ctrl-click to start over
        ' and returns to the current record.
        If (Control.ModifierKeys <> Keys.Control) Then
            'clic sans ctrl : on se repositionne sur la fiche courante
            RESETSORT = True
            NaviguerVersFiche(NUMCOURANT)  'datasourceupdated
            Exit Sub

        End If
        ' The first Ctrl-click after a plain click clears the existing sort, so a new multi-column
        ' sort starts from this column alone.
        If RESETSORT Then
            'pour un prochain click sans ctrl, la premier
            'reset le mode sort en read sql
            RESETSORT = False
            MonnaieBindingSource.Sort = vbNullString
        End If


        Ls_NomCol = MonnaieDataGridView.Columns(e.ColumnIndex).DataPropertyName
        Ls_Sort = MonnaieBindingSource.Sort
        If Ls_Sort Is Nothing Then Ls_Sort = ""


        ' Each Ctrl-click cycles one column. An absent column is appended ascending without a
        ' suffix, no suffix or ASC becomes DESC, and DESC becomes ASC. Example: "X, Y DESC" with Y
        ' clicked gives "X, Y ASC". The other columns keep their place.
        If (Control.ModifierKeys = Keys.Control) Then
            'si touche ctrl pressée, on effectue un multiChamp

            If Ls_Sort.Contains(Ls_NomCol & " DESC") Then
                'si deja sort décroissant sur ce champ il passe en croissant
                Ls_Sort = Ls_Sort.Replace(Ls_NomCol & " DESC", Ls_NomCol & " ASC")
                Fait = True
            Else

                ' The column is looked for as a whole item of the list, so Prété is not found in
                ' PrétéLe.
                If Ls_Sort.Contains(Ls_NomCol & " ASC") Or (", " & Ls_Sort & ",").Contains(", " & Ls_NomCol & ",") Then
                    If Ls_Sort.Contains(Ls_NomCol & " ASC") Then
                        'si le champ est deja trié sort croissant passe en sort decroissant pour ce champ
                        Ls_Sort = Ls_Sort.Replace(Ls_NomCol & " ASC", Ls_NomCol & " DESC")
                        Fait = True
                    Else
                        Ls_Sort = (", " & Ls_Sort & ",").Replace(", " & Ls_NomCol & ",", ", " & Ls_NomCol & " DESC,") ' on ne sait pas, on se suppose un sort ASC
                        Ls_Sort = Ls_Sort.Substring(2, Ls_Sort.Length - 3)
                        Fait = True ' sort sans DESC donc colonne Ls_NomCol trié ASC
                    End If
                End If
            End If

            If Fait = False Then
                'sinon, on ajoute le champ a trier
                If Ls_Sort = "" Then
                    Ls_Sort = Ls_NomCol
                Else
                    Ls_Sort = Ls_Sort & ", " & Ls_NomCol
                End If

            End If

            'on fait le tri
            Dim SortInit As String = MonnaieBindingSource.Sort
            Try
                MonnaieBindingSource.Sort = Ls_Sort
                STRINGSORT = Ls_Sort
            Catch ex As Exception
                'sort illégal du fait de la colonne
                'on restitue le tri antérieur 
                MonnaieBindingSource.Sort = SortInit
                STRINGSORT = SortInit
            End Try


        Else
            ' pas de controle donc un seul champ
            If Ls_Sort.Contains(Ls_NomCol & " DESC") Then
                'si simple tri et champ dans sort en décroissant, on inverse
                Ls_Sort = Ls_Sort.Replace(Ls_NomCol & " DESC", Ls_NomCol & " ASC")
            Else

                If Ls_Sort <> "" Then
                    'if sort croissant -> appliquer decroissant
                    If Ls_Sort.Length > 3 Then
                        If Mid(Ls_Sort, Len(Ls_Sort) - 3, Len(Ls_Sort)) = " ASC" Then
                            Ls_Sort = Ls_Sort.Replace(Ls_NomCol & " ASC", Ls_NomCol & " DESC")
                        Else
                            Ls_Sort = Ls_Sort.Replace(Ls_NomCol, Ls_NomCol & " DESC")
                        End If
                    Else
                        Ls_Sort = Ls_Sort.Replace(Ls_NomCol, Ls_NomCol & " DESC")
                    End If
                End If
            End If

            If Ls_Sort = "" Then Ls_Sort = Ls_NomCol

            MonnaieBindingSource.Sort = Ls_Sort 'il faut tout de meme trier
            'sur le champ selectionné et ceux anterieurement selectionnés

            STRINGSORT = Ls_Sort  'memo sort
        End If

        NaviguerVersFiche(NUMCOURANT)  'datasourceupdated
        ' Stored so the same order can be restored at the next launch.
        SaveSetting("RxField", "ListItem", "SORT", STRINGSORT)  ' memo sort actuel pour 1 prochain lancement

    End Sub

    Public Sub Compacter_la_Base(Optional ByVal MessageGris As Boolean = False, Optional ByVal Message As Boolean = False)
        If MessageGris Then
            LAB1 = "Compactage en cours"
            LAB2 = ""
            ReparationEnCours.Show()

            ' Lets the progress window paint before the blocking compaction starts.
            Application.DoEvents()
        End If
        Dim PbCompact As Boolean = False
        Dim Directoried As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\MesLivres\Data"
        Dim CNX2 As String

        ' A leftover compacted file is deleted only while the live file also exists. If an earlier
        ' run deleted the live file but failed to rename, the leftover is the only copy, so it is
        ' kept and the Move below puts it back.
        If My.Computer.FileSystem.FileExists(Directoried & "\DataBooksDB_COMPACTEE.mdb") And My.Computer.FileSystem.FileExists(Directoried & "\DataBooksDB.mdb") Then
            Kill(Directoried & "\DataBooksDB_COMPACTEE.mdb")
            'il y avait deja un fichier mal compacté d'une précédente tentative
            'il faut effacer le resultat de celle ci.
        End If

        Try
            Dim MoteurJet As JRO.JetEngine
            MoteurJet = New JRO.JetEngine
            CNX2 = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Directoried & "\DataBooksDB_COMPACTEE.mdb"
            ' CompactDatabase writes to a new file and will not overwrite an existing one, which
            ' is why any leftover target is removed first. The database must not be held open by
            ' another connection, or the call fails and the live file is left untouched.
            MoteurJet.CompactDatabase(CNXSTRING, CNX2)

            ' The live file is deleted only after compaction succeeded. On failure the catch skips
            ' this line and the original stays in place.
            Kill(Directoried & "\DataBooksDB.mdb")
        Catch ex As Exception
            EnvoyerPHP2("Pb1_dans_la_fct_compacter", ex.Message)
            PbCompact = True
        End Try

        Try
            ' This runs even after a failed compaction. If the live file is still present, the
            ' move fails and PbCompact is set. If it is missing, a leftover compacted copy is put
            ' back under the live name.
            System.IO.File.Move(Directoried & "\DataBooksDB_COMPACTEE.mdb", Directoried & "\DataBooksDB.mdb")
            'Ca permet de renommer le fichier compacté en le fichier utilisé par le logiciel,
        Catch ex As Exception
            EnvoyerPHP2("Pb2_dans_la_fct_compacter", ex.Message)
            PbCompact = True
        End Try

        If PbCompact = False Then
            EnvoyerPHP2("COMPACTER_OK", "")
            DEJA_COMPACTEE = True
        End If


        If ReparationEnCours.Visible Then ReparationEnCours.Close()
        If Message Then
            If PbCompact = False Then
                MsgBox("Base de données compactée avec succès", MsgBoxStyle.Information)
            Else
                MsgBox("La base de données n'a pas pu être compactée", MsgBoxStyle.Information)
            End If
        End If
    End Sub

    Private Sub Compacter_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub CompacterLaBaseDeDonnéesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompacterLaBaseDeDonnéesToolStripMenuItem.Click
        Compacter_la_Base(True, True)
    End Sub

    Private Sub Detect_et_Suppression_Doublons()
        Dim OleDbConn As New OleDb.OleDbConnection()
        Dim NbDoublons As Integer
        Dim cmd As OleDb.OleDbCommand
        OleDbConn.ConnectionString = CNXSTRING
        cmd = New OleDb.OleDbCommand()
        OleDbConn.Open()


        'Detecter et/ou supprimer doublons sur sequence
        cmd.Connection = OleDbConn
        cmd.CommandType = System.Data.CommandType.Text
        ' Rows with a null COL_TYPE are left out, which matches the delete, since it cannot pair
        ' them either.
        cmd.CommandText = "select count(Seq), Seq,COL_TYPE  FROM Monnaie WHERE COL_TYPE is not null GROUP BY Seq,COL_TYPE HAVING COUNT (Seq)>1;"
        Try
            ' ExecuteScalar returns the count of the first duplicate group only, not the number of
            ' groups. Any value above zero is enough to start the deletion. With no duplicate
            ' group the result is Nothing, which converts to 0.
            NbDoublons = Convert.ToInt32(cmd.ExecuteScalar)
            cmd.Dispose()
            If NbDoublons > 0 Then
                Suppression_Doublons()
            End If
        Catch ex As Exception
            'rien
        End Try
        ' essai pour supprimer les lignes sans sequence dans la table monnaie
        '----------------------------------------------------------------------------
        cmd.Connection = OleDbConn
        cmd.CommandType = System.Data.CommandType.Text
        cmd.CommandText = "SELECT Count(*) FROM Monnaie WHERE Seq IS NULL"
        Try
            Dim count As Integer = Convert.ToInt32(cmd.ExecuteScalar)
            cmd.Dispose()
            If count > 0 Then
                Suppression_Lignes_vides()
            End If
        Catch ex As Exception
            EnvoyerPHP2("Erreur_Detect_et_Suppression_Doublons", ex.Message)
        End Try
        OleDbConn.Close()
    End Sub


    Public Sub Suppression_Doublons()
        Dim CC As Integer = MonnaieTableAdapter.CountDeMonnaie
        Dim CC2 As Integer
        Dim Resultat As Integer
        Dim cmd As New OleDb.OleDbCommand()
        Dim OleDbConn2 As New OleDb.OleDbConnection(CNXSTRING)
        OleDbConn2.Open()
        Dim OleDbCommandDup As OleDb.OleDbCommand
        Dim StrSqlDup As String
        'on créer une colonne AutoInc qui n'avait pas été prévue dans la table Monnaie
        'elle sera supprimée en fin de code
        Try
            ' If the column is still there from an interrupted run, this fails and is only
            ' reported. The delete then uses the existing column.
            StrSqlDup = "ALTER TABLE Monnaie ADD AutoInc autoincrement"
            OleDbCommandDup = New OleDb.OleDbCommand(StrSqlDup, OleDbConn2)
            OleDbCommandDup.ExecuteNonQuery()
        Catch ex As Exception
            EnvoyerPHP2("Pas_ajout_AutoInc", ex.Message)
        End Try

        ' Requete Delete : elle ne retient que les occurences ayant l'AutoInc le plus bas
        ' c'est à dire les plus anciennes.
        Try
            ' The temporary AutoInc gives each row a distinct number, since identical rows cannot
            ' otherwise be told apart. A row is deleted when any other row with the same Seq and
            ' COL_TYPE has a lower number, so only the oldest survives: rows numbered 4, 7 and 9
            ' keep 4. Rows with a null Seq or COL_TYPE never match, because null never equals null
            ' in SQL.
            StrSqlDup = "DELETE FROM Monnaie T WHERE T.AutoInc > ANY (SELECT AutoInc FROM Monnaie T2 WHERE T.AutoInc<>T2.AutoInc AND T.Seq=T2.Seq AND T.COL_TYPE= T2.COL_TYPE)"
            OleDbCommandDup = New OleDb.OleDbCommand(StrSqlDup, OleDbConn2)
            OleDbCommandDup.ExecuteNonQuery()
        Catch ex As Exception
            EnvoyerPHP2("Erreur_Delete", ex.Message)
        End Try

        Try
            ' Dropped even when the delete failed, so the table returns to its usual columns.
            StrSqlDup = "ALTER TABLE Monnaie DROP COLUMN AutoInc"
            OleDbCommandDup = New OleDb.OleDbCommand(StrSqlDup, OleDbConn2)
            OleDbCommandDup.ExecuteNonQuery()

        Catch ex As Exception
            EnvoyerPHP2("Erreur_Suppression_Doublons", ex.Message)
        End Try
        OleDbConn2.Close()


        CC2 = MonnaieTableAdapter.CountDeMonnaie ' nb après
        ' The difference between the counts taken before and after, so it covers every row removed
        ' while this method ran.
        Resultat = CC - CC2
        EnvoyerPHP2("DOUBLONS_SUPPRIMES:", Resultat.ToString)
    End Sub

End Class
