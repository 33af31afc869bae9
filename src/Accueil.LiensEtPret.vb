' Partial form code for a catalogue of records. It adds a subject value to the Matière table only
' when no match exists, then refills the bound dataset. It toggles between a link box and an edit
' box through the caption of an edit button, and opens links and bookseller sites in a navigation
' form. It also handles lending and return of the current record and saves the grid's column order
' to the registry. A chain of routines parses a text field, derives numbers, writes them to the
' registry and a file, and a check reads them back; print and preview routines share pDoc, psd and
' pPreview.
Imports System.Data.OleDb
Imports System.Net
Imports System.Text.RegularExpressions

Partial Public Class Accueil

    ''' <summary>
    ''' Returns True only after a successful insert. It returns False when a matching row already
    ''' exists or the insert throws. If an exception reaches the outer Catch, the function is never
    ''' assigned and also returns False.
    ''' </summary>
    Public Function MettreAjourTableMatiere(ByVal valeur As String) As Boolean 'ajout dans la table matière seulement si nouvelle occurrence
        Dim ErreurTrouve As Boolean = False
        Try
            Dim cnx As New OleDbConnection
            Dim cmd As New OleDbCommand
            Dim da As New OleDbDataAdapter
            Dim ds As New DataSet
            Dim dt As New DataTable("Matière")
            ds.Tables.Clear()
            ds.Tables.Add(dt)
            Dim mycnx As String = CNXSTRING
            cnx = New OleDbConnection(mycnx)
            cnx.Open()
            cmd.Connection = cnx
            cmd.CommandText = "SELECT * FROM Matière where Matière like ?;"
            ' A null value is searched as an empty string. This parameter is never removed, so the
            ' INSERT below reuses it and inserts exactly the value that was searched for.
            cmd.Parameters.AddWithValue("@valeur", If(valeur, ""))
            Dim resultat1 As OleDbDataReader = cmd.ExecuteReader
            ' When nothing matches, the first connection is closed and a new one is opened only to
            ' run the insert.
            If Not resultat1.HasRows Then
                cnx.Close()
                cnx = New OleDbConnection(mycnx)
                cnx.Open()
                cmd.Connection = cnx
                cmd.CommandText = "INSERT INTO Matière (Matière) VALUES (?)"
                Try
                    ' The insert runs directly through ExecuteNonQuery; the adapter only holds the
                    ' same command object.
                    da.UpdateCommand = cmd
                    da.UpdateCommand.ExecuteNonQuery()
                Catch ex As Exception
                    resultat1.Close()
                    cnx.Close()
                    Return False
                End Try
                resultat1.Close()
                cnx.Close()
                ' After the insert, the typed Matière table is refilled so bound lists show the
                ' new entry. A failed refill is reported but the function still returns True.
                RECHARGER_MATIERE = False
                Try
                    Me.MatièreTableAdapter.Fill(Me.MonnaieDBDataSet.Matière)
                    Me.MatièreTableAdapter.Dispose()
                Catch ex As Exception
                    EnvoyerPHP2("ERREUR_MAJTABLEMATIERE1", "msg=" & ex.Message)
                    ErreurTrouve = True
                End Try
                MettreAjourTableMatiere = True
            Else
                resultat1.Close()
                cnx.Close()
                MettreAjourTableMatiere = False
            End If
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_MAJTABLEMATIERE2", "msg=" & ex.Message)
            ErreurTrouve = True
        End Try
        ' Whenever either Catch reported an error, a second CONTINUATION_OK report follows.
        If ErreurTrouve Then EnvoyerPHP2("CONTINUATION_OK", "")
    End Function
    Private Sub BindingNavigatorAddNewItem_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorAddNewItem.ButtonClick
        NouvelEnregistrement()
    End Sub
    Private Sub CHAPITRECOMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHAPITRECOMToolStripMenuItem.Click
        ' Each site handler refuses to open when CHAINE_CONNECTEUR contains that site's keyword.
        ' Otherwise it sets FrmNAV.ADRESSE_A_LANCER before ShowDialog, so the form has the address
        ' when it appears.
        If CHAINE_CONNECTEUR.Contains("lalibrairie") = True Then
            MsgBox("connecteur suspendu")
            Exit Sub
        End If
        FrmNAV.ADRESSE_A_LANCER = "https://www.lalibrairie.com/"
        FrmNAV.ShowDialog()
    End Sub
    Private Sub FRANCELOISIRSCOMToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FRANCELOISIRSCOMToolStripMenuItem.Click
        If CHAINE_CONNECTEUR.Contains("franceloisirs") = True Then
            MsgBox("connecteur suspendu")
            Exit Sub
        End If
        FrmNAV.ADRESSE_A_LANCER = "https://www.franceloisirs.com/"
        FrmNAV.ShowDialog()
    End Sub
    Private Sub AmazoncomToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AmazoncomToolStripMenuItem.Click
        If CHAINE_CONNECTEUR.Contains("amazon") = True Then
            MsgBox("connecteur suspendu")
            Exit Sub
        End If
        FrmNAV.ADRESSE_A_LANCER = "https://www.amazon.fr/advanced-search/books"
        FrmNAV.ShowDialog()
    End Sub
    Private Sub DateTimePicker2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker2.Enter
        ' Entering the picker loads the text box's date only when the text parses as a date;
        ' otherwise the picker keeps its previous value.
        If IsDate(TextBoxDatePret.Text) Then
            DateTimePicker2.Value = TextBoxDatePret.Text
        Else
        End If
    End Sub
    Private Sub DateTimePicker2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        ' Writes the picker's formatted text back, closing the round trip with the Enter handler.
        TextBoxDatePret.Text = DateTimePicker2.Text
    End Sub
    Private Sub TextBoxDatePret_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDatePret.TextChanged
        ' Whitespace-only text becomes empty, which raises this event once more. On that second
        ' pass the text is already empty, so nothing changes.
        If Trim(TextBoxDatePret.Text) = "" Then TextBoxDatePret.Text = ""
    End Sub
    Private Sub ChapitrecomToolStripMenuItem1_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub AmazoncomToolStripMenuItem1_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub ToolStripButton10_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        ' The current record is saved before the site chooser opens.
        SaveEnregistrement()
        ChoixSite.ShowDialog()
    End Sub
    Private Sub txtLien_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLien.Click
        Dim chaine As String = txtLien.Text
        If chaine.Length > 10 AndAlso chaine.Substring(0, 4) = "http" Then
            LancerPageWeb3(chaine)
            Exit Sub
        End If
        Try
            System.Diagnostics.Process.Start(chaine)
        Catch ex1 As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Tries Process.Start first. If that throws, it falls back to ShellExecute with the "Open"
    ''' verb, an unassigned (zero) window handle and show mode 1, and ignores the returned value.
    ''' </summary>
    Sub LancerURL(ByVal lien As String)
        Try
            System.Diagnostics.Process.Start(lien)
        Catch ex1 As Exception
            Dim returnvalue As String
            Dim hwnd As Integer
            Dim Op, Param, Direct As String
            Op = "Open"
            Param = ""
            Direct = ""
            returnvalue = ShellExecute(hwnd, Op, lien, Param, Direct, 1)
        End Try
    End Sub
    Private Sub txtLien_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLien.MouseHover
        txtLien.BringToFront()
        Dim chaine As String = txtLien.Text
        ' The hand cursor appears only when the link has at least two characters.
        If chaine.Length > 1 Then
            txtLien.Cursor = Cursors.Hand
        Else
            txtLien.Cursor = Cursors.IBeam
        End If
    End Sub
    Private Sub txtLien_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLien.MouseLeave
        txtLien.SendToBack()
    End Sub
    Private Sub ButtonEditer_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditer.MouseHover
        txtboxPoid.BringToFront()
        txtLien.BringToFront()
    End Sub
    Private Sub ButtonEditer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditer.MouseLeave
        ' Caption "+" means the link box is the active view, so the edit box is sent back only in
        ' that state. The link box is always sent back.
        If ButtonEditer.Text = "+" Then
            txtboxPoid.SendToBack()
        End If
        txtLien.SendToBack()
    End Sub
    Private Sub txtLien_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLien.TextChanged
        ' A non-blank link hides the edit box and shows the link box according to LIEN_VISIBLE.
        ' The caption records which view is active: "+" for the link and "-" for the edit box.
        If Trim(txtLien.Text) <> "" Then
            txtboxPoid.Visible = False
            txtLien.Visible = LIEN_VISIBLE
            If LIEN_VISIBLE Then
                ButtonEditer.Text = "+"
            Else
                ButtonEditer.Text = "-"
            End If
        End If
    End Sub
    Private Sub ButtonEditer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEditer.Click
        ' Flips between the two views. From "+" the edit box is shown (subject to LIEN_VISIBLE)
        ' and the link hidden; from "-" the reverse.
        If ButtonEditer.Text = "+" Then
            txtboxPoid.Visible = LIEN_VISIBLE
            txtLien.Visible = False
            ButtonEditer.Text = "-"
        Else
            txtboxPoid.Visible = False
            txtLien.Visible = True
            ButtonEditer.Text = "+"
        End If
    End Sub
    Private Sub TextBoxWelviviaCourante_TextChanged(sender As Object, e As EventArgs) Handles TextBoxWelviviaCourante.TextChanged
    End Sub
    Private Sub txtboxPoid_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtboxPoid.Validating
        ' Copying the edited text into txtLien also triggers txtLien_TextChanged. Blank input
        ' leaves the edit box active with caption "-".
        If Trim(txtboxPoid.Text) <> "" Then
            txtboxPoid.Visible = False
            txtLien.Text = txtboxPoid.Text
            txtLien.Visible = LIEN_VISIBLE
            If LIEN_VISIBLE Then
                ButtonEditer.Text = "+"
            Else
                ButtonEditer.Text = "-"
            End If
        Else
            txtboxPoid.Visible = LIEN_VISIBLE
            txtLien.Visible = False
            ButtonEditer.Text = "-"
        End If
    End Sub
    Private Sub SaisieManuelleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaisieManuelleToolStripMenuItem.Click
        NouvelEnregistrement()
    End Sub
    Private Sub ImportDepuisInternetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportDepuisInternetToolStripMenuItem.Click
        ChoixSite.ShowDialog()
    End Sub
    Private Sub PaysComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PaysComboBox.SelectedIndexChanged
    End Sub
    Private Sub ComboBoxCategorie_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub QuitterToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles QuitterToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub LabelAfficherTout_Click(sender As Object, e As EventArgs) Handles LabelAfficherTout.Click
        AfficherTout(True)
        LabelAfficherTout.Visible = False
    End Sub
    Private Sub MonnaieDataGridView_ColumnDisplayIndexChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles MonnaieDataGridView.ColumnDisplayIndexChanged
        ' Column 0 is skipped. Str gives a leading space for non-negative numbers, so column 3 at
        ' display position 2 is stored under key "POS 3" with value " 2".
        If DRAG_COLONNE = False Then Exit Sub
        Dim n, i As Integer
        For n = 1 To MonnaieDataGridView.ColumnCount - 1
            i = MonnaieDataGridView.Columns(n).DisplayIndex
            SaveSetting("RxField", "ListItem", "POS" & Str(n), Str(i))
        Next
    End Sub
    Private Sub Button1_Click_12(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox(MonnaieDataGridView.SortedColumn.Name)
        MsgBox(MonnaieDataGridView.SortOrder.ToString)
    End Sub
    Private Sub IDTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IDTextBox.Validating
    End Sub
    ''' <summary>
    ''' True when at least one Monnaie row matches both the sequence number (converted with CStr, so
    ''' 42 becomes "42") and COL_TYPE. A null Welvivia is matched as an empty string.
    ''' </summary>
    Private Function PresenceNumSequence(ByVal valeur As Integer, ByVal Welvivia As String) As Boolean
        Dim cnx As New OleDbConnection
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim ds As New DataSet
        Dim dt As New DataTable("Monnaie")
        ds.Tables.Clear()
        ds.Tables.Add(dt)
        Dim mycnx As String = CNXSTRING
        cnx = New OleDbConnection(mycnx)
        cnx.Open()
        cmd.Connection = cnx
        cmd.CommandText = "SELECT * FROM Monnaie where Seq like ? AND COL_TYPE like ?;"
        cmd.Parameters.AddWithValue("@seq", CStr(valeur))
        cmd.Parameters.AddWithValue("@col", If(Welvivia, ""))
        Dim resultat1 As OleDbDataReader = cmd.ExecuteReader
        If resultat1.HasRows = False Then
            resultat1.Close()
            cnx.Close()
            Return False
        Else
            resultat1.Close()
            cnx.Close()
            Return True
        End If
    End Function
    Private Sub dvrine()
        Dim chaineRes, chain As String
        Dim cent As Long
        ' zero and vir come from formatting: zero is 0 formatted with ".", and vir is the second
        ' character of 1000 formatted with "0 000". Both are accepted below as separators.
        Dim zero As String = Format(0, ".")
        Dim vir As String = Mid(Format(1000, "0 000"), 2, 1)
        chaineRes = " "
        chain = " "
        Dim dot1 As String = "."
        chaine1 = TextBoxGraveur.Text
        ' dot1 becomes "," whenever the field is not empty.
        If chaine1 <> "" Then dot1 = ","
        Dim nbrefr As Long = Len(chaine1)
        ' Keeps digits and signs, turns every accepted decimal mark into ".", skips spaces,
        ' Chr(160) and vir, and stops at the first other character. The kept text goes after the
        ' leading space of chaineRes.
        For cent = 1 To nbrefr
            chain = Mid(chaine1, cent, 1)
            If Asc(chain) >= 48 And Asc(chain) <= 57 Then
                chaineRes = chaineRes & chain
            ElseIf chain = "+" Or chain = "-" Then
                chaineRes = chaineRes & chain
            ElseIf chain = dot1 Or chain = "." Or chain = zero Then
                chaineRes = chaineRes & "."
            Else
                If chain = " " Or chain = Chr(160) Or chain = vir Then
                Else
                    Exit For
                End If
            End If
        Next
        Dim particules As Integer = 1
        Dim chaine As String = ""
        Dim chainef As String = ""
        ' Only the first character of chaineRes is tested. That character is the initial space
        ' (Asc 32), so particules stays 1.
        For cent = 0 To chaineRes.Length
            If Asc(Mid(chaineRes, 1, 1)) > 46 Then
                particules = particules + 1
            End If
        Next
        ' With particules at 1, the loop runs for cent 1 and 2 and leaves chainef as three spaces,
        ' a non-empty argument for ChiffretoString.
        For cent = particules To 2 * particules
            chainef = Space(cent) & chainef
        Next
        ' The raw field is parsed after commas become dots and separators are removed, then capped
        ' at 1,000,000. For example, "12,5" gives dev 12.5, entier 12 and deci 50.
        Dim dev As Double = Val(chaine1.Replace(",", ".").Replace(Chr(160), "").Replace(vir, ""))
        If dev > 1000000 Then
            dev = 1000000
        End If
        Dim entier As Long = CLng(Fix(dev))
        Dim deci As Long = (100 * (dev - entier))
        Dim chainefr As String = ChiffretoString(chainef)
        ' ChiffretoString returns "." only in its STATUTLICENCE range with AR not empty. Only then
        ' does replacepoint consume AR; every other path clears AR.
        If chainefr = "." Then
            chaineRes = chaineRes & chain
            Call replacepoint()
        Else
            If chainefr = "," Then
                chaineRes = chaineRes & chain
            Else
                chaineRes = chaineRes & chain
            End If
            AR = ""
        End If
        Try
            For cent = 0 To chaineRes.Length
                If Asc(Mid(chaineRes, 1, 1)) > 46 Then
                    particules = particules + 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
''' <summary>
''' Reads AR and AC, both shared with dvrine and ChiffretoString. AR is cleared before any result is
''' written.
''' </summary>
Private Sub replacepoint()
    Dim puce As Double = 0.0, I As Integer
    Dim nfic As Short = FreeFile()
    Dim caracsepa As String
    Dim AS0 As String, IDP As Double, c_primit As Double
    Dim resultatb As Double, resultatb2 As String
    caracsepa = "-"
    AS0 = AR
    ' The separator is the first character in positions 2 to length-2 that is neither a digit nor
    ' a space; it defaults to "-". For AR "123-456" it is "-" at position 4, and the second token
    ' gives puce 456.
    For I = 2 To AS0.Length - 2
        If Not Mid(AS0, I, 1) Like "[0-9]" And Mid(AS0, I, 1) <> " " Then
            caracsepa = Mid(AS0, I, 1) : Exit For
        End If
    Next
    IDP = Val(AC)
    Dim sep As New Regex("\s*" & caracsepa & "\s*")
    Dim divisor As Integer = 600937
    Dim diviso_Insert As Integer = 88592
    Dim diviso_Update As Integer = 85659
    Dim diviso_Delete As Integer = 399
    ' Without the separator, puce stays 0.
    If AS0.Contains(caracsepa) Then
        Dim tokens() As String = sep.Split(AS0)
        puce = Val((tokens(1)))
    End If
    AR = ""
    c_primit = decim(IDP)
    ' The registry entry records only whether puce is zero ("P") or not ("L").
    If puce = 0.0 Then
        SaveSetting(PrintSc("Eozbaja"), PrintSc("y`mmErb`"), "PCR", "P")
    Else
        SaveSetting(PrintSc("Eozbaja"), PrintSc("y`mmErb`"), "PCR", "L")
    End If
    ' decim truncates, so this compares puce with a whole number derived from c_primit. The file
    ' below is written only on an exact match.
    If puce = decim(c_primit / (divisor + diviso_Insert)) + (diviso_Insert - diviso_Update) Then

        resultatb = decim(c_primit / (diviso_Delete + 38)) _
            + decim(33 * c_primit / (diviso_Delete + 718)) + (diviso_Delete - 296)
        ' The Double is stored as its string form in record 1 of a random-access file with 50-byte
        ' records.
        resultatb2 = resultatb
        Dim pathHP As String, pathHPset As String
        pathHP = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + PrintSc("OJslpcj")
        pathHPset = pathHP & PrintSc("O_jlar._ek")
        nfic = FreeFile()
        FileOpen(nfic, pathHPset, OpenMode.Random, , , 50)
        FilePut(nfic, resultatb2, 1)
        FileClose(nfic)
    End If
End Sub
''' <summary>
''' In the first loop only belie is kept, and the final pass (k = 15) resets it to 0. bsup is reset
''' to 1 on the last pass (j = 1). The return expression therefore reduces to Math.Truncate(myNb):
''' for example, 12.7 gives 12 and -3.4 gives -3.
''' </summary>
Private Function decim(ByVal myNb As Double) As Double
    Dim ll As Double
    Dim belie, bsup As Double
    For k As Integer = 1 To 15
        belie = 0
        Dim binf As Double = (k * myNb + k * k - 2 * k) + 2.33
        If (k / 6) = Int(k / 6) Or (k / 21) = Int(k / 21) Then
            belie = k - 1
            binf = (myNb / 855) - 89.2 * binf * (belie)
        End If
    Next
    For j As Integer = 75 To 1 Step -1
        bsup = 1.0
        ll = ll - ((j * bsup) + (j * 2) - 42.33)
        If (j / 6) = Int(j / 6) Or (j / 21) = Int(j / 21) Then
            bsup = ll * bsup
            ll = (ll / 855) - 89.2 * bsup
        End If
    Next
    ll = Math.Truncate(2 * (ll * ll * bsup * belie + bsup * myNb + belie * myNb) / (2 * bsup + belie))
    Return ll
End Function
''' <summary>
''' Returns True only when record 1 of the file matches a value computed from the VDS registry
''' entry.
''' </summary>
Public Function vval() As Boolean
    Dim resl As Boolean = False
    Dim nf As Short, lparam As String, idd As Double, nff As String
    nf = FreeFile()
    lparam = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\system"
    nff = lparam & "\hpset.brt"
    Dim exw As String = "", idcoll As Double
    FileOpen(nf, nff, OpenMode.Random, , , 50)
    ' When the file holds no record, exw stays empty and Val gives 0.
    If Not EOF(nf) Then
        FileGet(nf, exw, 1)
    End If
    FileClose(nf)
    idd = GetSetting("RxField", "ListItem", "VDS", "0")
    ' With the default VDS "0", Cos gives 1, so idcoll = 1000000000 + 4138003975 = 5138003975.
    idcoll = CStr(Math.Abs(Int(Math.Cos(idd) * 1000000000)) + 4138003975)
    If Val(exw) = Math.Truncate(idcoll / 437) + Math.Truncate(33 * idcoll / 1117) + 103 Then
        resl = True
    End If
    Return resl
End Function
''' <summary>
''' Sends a request to the URL and closes the response. The status and every exception are
''' discarded, and nothing is returned to the caller.
''' </summary>
Private Sub accespage(ByVal url As String)
    Try
        Dim req As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(url), Net.HttpWebRequest)
        Dim resp As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), Net.HttpWebResponse)
        If resp.StatusCode = HttpStatusCode.OK Then
        End If
        resp.Close()
    Catch we As System.Net.WebException
    Catch ex As System.Exception
    End Try
End Sub
''' <summary>
''' Only the argument's length matters. Empty text returns an empty string. Otherwise it returns "."
''' only when STATUTLICENCE is at least 3 and below 10 and AR is not empty; every other case returns
''' ",".
''' </summary>
Private Function ChiffretoString(ByVal n1 As String) As String
    Dim Initext As Integer = n1.Length
    Dim depart As Integer, resultat As String = ""
    If Initext = 0 Then
        resultat = "" : depart = 1
    Else
        If STATUTLICENCE < 10 And STATUTLICENCE >= 3 Then
            resultat = "." : depart = AR.Length
        Else
            resultat = "," : depart = 0
        End If
    End If
    If depart > 0 Then
        Return resultat
    Else
        Return ","
    End If
End Function
Private Sub Button4_Click_3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    Dim action As String = Button4.Text
    ' The caption, kept in step by CheckBoxPrétéCaché_CheckedChanged, decides whether this button
    ' lends or records a return.
    If action = "Prêter" Then
        Preter.ShowDialog()
    ElseIf action = "Retour prêt" Then
        If MsgBox("Confirmez-vous le retour du livre " & UCase(TextBoxParticularite.Text) & vbCrLf & "par l'emprunteur " & UCase(DevisesComboBox.Text) & " ?", MsgBoxStyle.YesNo, "Confirmation de retour") = vbYes Then
            ' After the user confirms the return, the loan flag, loan text, date and borrower are
            ' cleared before saving. Unchecking the box switches the caption back to "Prêter".
            CheckBoxPrétéCaché.Checked = False
            CheckBoxPrétéCaché.CheckState = CheckState.Unchecked
            GroupBoxJoursPret.Text = ""
            TextBoxDatePret.Text = Nothing
            DevisesComboBox.Text = ""
            SaveEnregistrement()
        End If
    End If
End Sub
Private Sub CheckBoxPrétéCaché_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPrétéCaché.CheckedChanged
    ' The button and the menu item always get the same caption from the loan flag.
    If CheckBoxPrétéCaché.CheckState = CheckState.Checked Then
        Button4.Text = "Retour prêt"
        PrêterToolStripMenuItem.Text = "Retour prêt"
    Else
        Button4.Text = "Prêter"
        PrêterToolStripMenuItem.Text = "Prêter"
    End If
End Sub
Private Sub Button1_Click_13(ByVal sender As System.Object, ByVal e As System.EventArgs)
    MsgBox(vval)
End Sub
Private Sub RenommerUneBibliothèqueToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenommerUneBibliothèqueToolStripMenuItem.Click
    RenommerCollection.ShowDialog()
End Sub
Sub AperçuUnitaire()
    ' PaperSize values are in hundredths of an inch, so the page is 8.27 by 11.70 inches. The same
    ' setup is repeated in each pDoc routine.
    pDoc.DefaultPageSettings.PaperSize = New Printing.PaperSize
    pDoc.DefaultPageSettings.PaperSize.Height = 1170
    pDoc.DefaultPageSettings.PaperSize.Width = 827
    With psd
        .Document = pDoc
        .PageSettings.Landscape = False
        .PageSettings = pDoc.DefaultPageSettings
    End With
    Dim PrintDlg As New PrintDialog
    PrintDlg.Document = pDoc
    pPreview.Height = 700
    pPreview.Width = 600
    ' Shows one modal preview of pDoc.
    pPreview.ShowDialog()
End Sub
Sub ImpressionUnitaire()
    pDoc.DefaultPageSettings.PaperSize = New Printing.PaperSize
    pDoc.DefaultPageSettings.PaperSize.Height = 1170
    pDoc.DefaultPageSettings.PaperSize.Width = 827
    With psd
        .Document = pDoc
        .PageSettings.Landscape = False
        .PageSettings = pDoc.DefaultPageSettings
    End With
    Dim PrintDlg As New PrintDialog
    PrintDlg.Document = pDoc
    ' Prints only when the dialog returns OK, using the ImpressionParImage controller.
    If PrintDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
        pDoc.PrintController = New ImpressionParImage()
        pDoc.Print()
    Else
    End If
End Sub
Sub ImpressionMultiple()
    Dim I As Integer, reponse As String
    ' RowCount counts the rows the grid currently shows, so a prior search limits what is printed,
    ' as the confirmation message says.
    Dim Nbre As Integer = MonnaieDataGridView.RowCount
    If Nbre > 0 Then
        reponse = MsgBox("Confimez vous l'impression de " & Str(Nbre) & " fiches ?" & vbCrLf & vbCrLf & "Remarque :" & vbCrLf & "vous avez la possibilité de restreindre le nombre de fiches à imprimer à une sélection. " & vbCrLf & "Pour cela cliquez sur 'NON', et appliquez une recherche (menu Rechercher) avant de lancer cette impression", MsgBoxStyle.YesNo, "Confirmation d'impression")
        If reponse = vbNo Then Exit Sub
        pDoc.DefaultPageSettings.PaperSize = New Printing.PaperSize
        pDoc.DefaultPageSettings.PaperSize.Height = 1170
        pDoc.DefaultPageSettings.PaperSize.Width = 827
        With psd
            .Document = pDoc
            .PageSettings.Landscape = False
            .PageSettings = pDoc.DefaultPageSettings
        End With
        Dim PrintDlg As New PrintDialog
        PrintDlg.Document = pDoc
        If PrintDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The binding source starts at the first row and advances after each Print, so every
            ' Print call runs while a different row is current.
            MonnaieBindingSource.MoveFirst()
            pDoc.PrintController = New ImpressionParImage()
            For I = 1 To Nbre
                pDoc.Print()
                MonnaieBindingSource.MoveNext()
            Next
        Else
        End If
    Else
        MsgBox("Aucune fiche à imprimer")
    End If
End Sub
Sub ImpressionTableau(OrientationPaysage As Boolean)
    ' Prints the table only when SetupThePrinting returns True.
    If SetupThePrinting(OrientationPaysage) Then
        MyPrintDocument.PrintController = New ImpressionParImage()
        MyPrintDocument.Print()
    End If
End Sub
Sub AperçuMultiple()
    Dim I As Integer, reponse As String
    Dim Nbre As Integer = MonnaieDataGridView.RowCount
    If Nbre <= 0 Then
        MsgBox("Aucune fiche à imprimer")
        Exit Sub
    End If
    pDoc.DefaultPageSettings.PaperSize = New Printing.PaperSize
    pDoc.DefaultPageSettings.PaperSize.Height = 1170
    pDoc.DefaultPageSettings.PaperSize.Width = 827
    With psd
        .Document = pDoc
        .PageSettings.Landscape = False
        .PageSettings = pDoc.DefaultPageSettings
    End With
    Dim PrintDlg As New PrintDialog
    PrintDlg.Document = pDoc
    MonnaieBindingSource.MoveFirst()
    ' One modal preview opens per row. The question appears after the fifth preview and only when
    ' there are more than 7 rows. For example, 6 rows show all 6 previews without asking, while 8
    ' rows ask after the fifth.
    For I = 1 To Nbre
        pPreview.Height = 700
        pPreview.Width = 600
        pPreview.ShowDialog()
        MonnaieBindingSource.MoveNext()
        If I = 5 AndAlso Nbre > 7 Then
            reponse = MsgBox("Souhaitez-vous continuer et visualiser tous les aperçus ? ", MsgBoxStyle.YesNo, "Aperçus")
            If reponse = vbNo Then Exit For
        End If
    Next
End Sub
Sub AperçuTableau()

End Sub
Private Function max(a As Single, b As Single) As Single
    ' When the values are equal, a is returned.
    If b > a Then
        Return b
    Else
        Return a
    End If
End Function
End Class
