Imports Newtonsoft.Json

''' <summary>
''' The browser's navigation: the address history, the address bar and its buttons, the four
''' bookshop sites, and the import of the page shown.
''' </summary>
Partial Public Class frm_Navigateur

    ''' <summary>
    ''' The history list is emptied before ListerAdresse runs, and the progress group is hidden and
    ''' import disabled until a page has finished loading; the form then opens ADRESSE_A_LANCER.
    ''' </summary>
    Private Sub frm_Navigateur_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cbx_Adresse.Items.Clear()
        ListerAdresse()
        GroupBox1.Visible = False
        ButtonIMPORT.Enabled = False
        MenuItem2.Enabled = False
        Naviguer(ADRESSE_A_LANCER)
    End Sub

    ''' <summary>Opens the address, kept in the address history.</summary>
    Friend Sub Naviguer(adresse As String)
        ' If(adresse, "") turns Nothing into an empty string, so a missing or blank address is
        ' ignored without error.
        adresse = Trim(If(adresse, ""))
        If adresse = "" Then Exit Sub
        If Not adresse.Contains("://") Then adresse = "http://" & adresse
        Dim cible As Uri = Nothing
        ' The warning label shows when parsing fails; cible then stays Nothing and the method
        ' stops before the history or the view is touched.
        Label_adresse_incorrecte.Visible = Not Uri.TryCreate(adresse, UriKind.Absolute, cible)
        If cible Is Nothing Then Exit Sub
        ' Only a new address, compared as it stands after the prefix is added, goes to the top of
        ' the list and is appended as one line to the ListeAdresse file, so a repeated address is
        ' neither listed nor written twice.
        If Not cbx_Adresse.Items.Contains(adresse) Then
            cbx_Adresse.Items.Insert(0, adresse)
            Ecrire = System.IO.File.AppendText(ListeAdresse)
            Ecrire.WriteLine(adresse)
            Ecrire.Close()
        End If
        cbx_Adresse.Text = adresse
        WebView21.Source = cible
    End Sub

    Private Sub WebView21_NavigationStarting(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs) Handles WebView21.NavigationStarting
        ' Import stays off while a page loads, so the HTML still held from the previous page can't
        ' be imported under the new address.
        ButtonIMPORT.Enabled = False
        MenuItem2.Enabled = False
        stb_EnBas.Text = "Chargement de " & e.Uri
    End Sub

    ''' <summary>After each page, CODE_HTML_PAGE holds its HTML and the page can be imported.</summary>
    Private Async Sub WebView21_NavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs) Handles WebView21.NavigationCompleted
        ' ExecuteScriptAsync returns the script's result as JSON, a quoted and escaped string, so
        ' it is deserialized to get plain HTML; this runs whether or not the load succeeded.
        CODE_HTML_PAGE = JsonConvert.DeserializeObject(Of String)(Await WebView21.ExecuteScriptAsync("document.documentElement.outerHTML"))
        ' The bar shows the view's actual source, which can differ from the typed address after a
        ' redirect.
        cbx_Adresse.Text = WebView21.Source.ToString()
        stb_EnBas.Text = If(e.IsSuccess, "Terminé", "La page n'a pas pu être chargée")
        ButtonIMPORT.Enabled = e.IsSuccess
        MenuItem2.Enabled = e.IsSuccess
    End Sub

    Private Sub pct_Ok_Click(sender As Object, e As EventArgs) Handles pct_Ok.Click
        Naviguer(cbx_Adresse.Text)
    End Sub

    Private Sub cbx_Adresse_KeyDown(sender As Object, e As KeyEventArgs) Handles cbx_Adresse.KeyDown
        ' Enter opens whatever is typed, leaving Naviguer to add the scheme and check the address.
        If e.KeyCode = Keys.Enter Then Naviguer(cbx_Adresse.Text)
    End Sub

    Private Sub cbx_Adresse_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbx_Adresse.SelectionChangeCommitted
        ' Committing a choice from the list opens it; a SelectedItem of Nothing is skipped.
        If cbx_Adresse.SelectedItem IsNot Nothing Then Naviguer(CStr(cbx_Adresse.SelectedItem))
    End Sub

    Private Sub pct_Back_Click(sender As Object, e As EventArgs) Handles pct_Back.Click
        WebView21.GoBack()
    End Sub

    Private Sub pct_Fwd_Click(sender As Object, e As EventArgs) Handles pct_Fwd.Click
        WebView21.GoForward()
    End Sub

    Private Sub pct_Refresh_Click(sender As Object, e As EventArgs) Handles pct_Refresh.Click
        WebView21.Reload()
    End Sub

    Private Sub pct_Stop_Click(sender As Object, e As EventArgs) Handles pct_Stop.Click
        WebView21.Stop()
    End Sub

    Private Sub pct_Home_Click(sender As Object, e As EventArgs) Handles pct_Home.Click
        Naviguer(ADRESSE_A_LANCER)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Naviguer("https://www.lalibrairie.com/")
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Naviguer("https://www.decitre.fr/")
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Naviguer("https://www.amazon.fr/advanced-search/books")
    End Sub

    Private Sub ButtonImporter_Click(sender As Object, e As EventArgs) Handles ButtonImporter.Click
        Naviguer("https://www.franceloisirs.com/")
    End Sub

    ''' <summary>Imports the book of the page shown, by the routine of its site.</summary>
    Private Sub ImporterLaFiche(sender As Object, e As EventArgs) Handles ButtonIMPORT.Click, MenuItem2.Click
        ' Nothing is imported before a first page has loaded.
        If WebView21.Source Is Nothing OrElse CODE_HTML_PAGE Is Nothing Then Exit Sub
        GroupBox1.Visible = True
        ' DoEvents lets the progress group paint before the import runs on the interface thread.
        Application.DoEvents()
        FrmIMPORT = New Importation()
        ' Only an address containing "amazon", in any letter case, goes to importAmazon; every
        ' other site, including the one opened by ButtonImporter, goes to ImportDecitre.
        If WebView21.Source.ToString().ToLowerInvariant().Contains("amazon") Then
            importAmazon()
        Else
            ImportDecitre()
        End If
        GroupBox1.Visible = False
    End Sub

    Private Sub MenuItem4_Click(sender As Object, e As EventArgs) Handles MenuItem4.Click
        Close()
    End Sub
End Class
