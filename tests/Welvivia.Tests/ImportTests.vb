Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

''' <summary>The import of a book from a bookshop page, on pages served on 127.0.0.1.</summary>
Public Class ImportTests

    ''' <summary>Serves the given pages on 127.0.0.1 until disposed.</summary>
    Private Class Serveur
        Implements IDisposable

        Private ReadOnly _ecoute As New HttpListener()
        Public ReadOnly Adresse As String

        Public Sub New(pages As Dictionary(Of String, Byte()))
            ' Random.Next(2000) gives 0 to 1999, so the port falls between 18000 and 19999. The
            ' listener starts before the thread, so requests can be accepted as soon as the
            ' constructor returns.
            Dim port As Integer = 18000 + New Random().Next(2000)
            Adresse = "http://127.0.0.1:" & port & "/"
            _ecoute.Prefixes.Add(Adresse)
            _ecoute.Start()
            ' The pages dictionary is read at each request, so pages added after construction are
            ' served too. The tests rely on this, since page content needs the address.
            Dim fil As New Thread(Sub()
                                      While _ecoute.IsListening
                                          ' Stopping the listener makes a pending GetContext
                                          ' throw. The listed exceptions are swallowed, and the
                                          ' loop ends once IsListening is false.
                                          Try
                                              Dim contexte As HttpListenerContext = _ecoute.GetContext()
                                              Dim contenu As Byte() = Nothing
                                              ' The path is looked up without its leading slash:
                                              ' /amazon/livre.html becomes amazon/livre.html. A
                                              ' hit writes the bytes, a miss answers 404, and
                                              ' Close sends the response.
                                              If pages.TryGetValue(contexte.Request.Url.AbsolutePath.TrimStart("/"c), contenu) Then
                                                  contexte.Response.OutputStream.Write(contenu, 0, contenu.Length)
                                              Else
                                                  contexte.Response.StatusCode = 404
                                              End If
                                              contexte.Response.Close()
                                          Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                                          End Try
                                      End While
                                  End Sub) With {.IsBackground = True}
            ' As a background thread, it cannot keep the test process running after the tests end.
            fil.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _ecoute.Stop()
        End Sub
    End Class

    ''' <summary>
    ''' A blank 40 by 60 bitmap encoded as PNG bytes, served as the cover image.
    ''' </summary>
    Private Shared Function Png() As Byte()
        Using image As New Bitmap(40, 60), flux As New MemoryStream()
            image.Save(flux, Imaging.ImageFormat.Png)
            Return flux.ToArray()
        End Using
    End Function

    ''' <summary>Opens the browser on the page and imports it as a person would; the record read back.</summary>
    Private Shared Function Importer(accueil As Welvivia.Accueil, adresse As String) As DataRow
        ' The browser window is given the address to open, then shown modally. Single then fails
        ' if the import created no record or more than one.
        accueil.FrmNAV.ADRESSE_A_LANCER = adresse
        ' Only the browser window gets its import button pressed; Cancel and OK are the answers
        ' for the windows that follow.
        RepondreAvec(Sub(f)
                         If TypeOf f Is Welvivia.frm_Navigateur Then CType(f, Welvivia.frm_Navigateur).ButtonIMPORT.PerformClick()
                     End Sub, DialogResult.Cancel, DialogResult.OK)
        accueil.FrmNAV.ShowDialog()
        Return Fiches(accueil, "livres demo").Rows.Cast(Of DataRow)().Single()
    End Function

    ''' <summary>
    ''' A bookshop-style page built from an og:image cover link on this server, a hyphenated ISBN,
    ''' an h1 title, an optional author block, a page count, a release date inside a script and a
    ''' price. With avecAuteur False, the author line is empty.
    ''' </summary>
    Private Shared Function PageDecitre(adresse As String, avecAuteur As Boolean) As Byte()
        ' One element a line, as on the site: the title's marker runs to the end of its line.
        Return Encoding.UTF8.GetBytes(String.Join(vbLf, {"<html><head>", "<meta property=""og:image"" content=""" & adresse & "couverture.png"">",
            "<meta itemprop=""isbn"" content=""978-2-07-061275-8"">", "</head><body>",
            "<h1 class=""product-title"">", "Le Petit Prince", "</h1>",
            If(avecAuteur, "<div class=""authors-container""><a href=""#"">Antoine de Saint-Exupéry</a></div>", ""),
            "<ul><li>Nb. de pages : 96</li></ul>", "<script>{""releaseDate"":""2007-05-03""}</script>",
            "<p>Commander ce livre à 8,90 €</p>", "</body></html>"}))
    End Function

    ''' <summary>
    ''' The import must give the title and author, the ISBN without hyphens (978-2-07-061275-8
    ''' becomes 9782070612758), 96 pages, the year 2007 taken from the release date, cover bytes,
    ''' and at least one address kept in the browser's list.
    ''' </summary>
    <Fact>
    Public Sub UnePageFaconDecitreDevientUneFicheAvecSaCouverture()
        SurFilUI(Sub()
                         Dim accueil = Demarrer()
                         Dim pages As New Dictionary(Of String, Byte())
                         Dim fiche As DataRow
                         Using site As New Serveur(pages)
                             ' Filled after the server starts, because each page needs the
                             ' server's address; the server still finds them at request time.
                             pages("livre.html") = PageDecitre(site.Adresse, True)
                             pages("couverture.png") = Png()
                             fiche = Importer(accueil, site.Adresse & "livre.html")
                         End Using
                         Assert.Equal("Le Petit Prince", fiche("Particularite"))
                         Assert.Equal("Antoine de Saint-Exupéry", fiche("Pays"))
                         Assert.Equal("9782070612758", fiche("Classeur"))
                         Assert.Equal("96", fiche("Diametre"))
                         Assert.Equal("2007", fiche("Année"))
                         Assert.IsType(Of Byte())(fiche("Avers"))
                         Assert.True(accueil.FrmNAV.cbx_Adresse.Items.Count > 0)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Without the author block, the author column must hold DBNull, not an empty string.
    ''' </summary>
    <Fact>
    Public Sub UnePageSansAuteurDonneUneFicheSansAuteur()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim pages As New Dictionary(Of String, Byte())
                     Dim fiche As DataRow
                     Using site As New Serveur(pages)
                         pages("livre.html") = PageDecitre(site.Adresse, False)
                         fiche = Importer(accueil, site.Adresse & "livre.html")
                     End Using
                     Assert.Equal("Le Petit Prince", fiche("Particularite"))
                     Assert.True(TypeOf fiche("Pays") Is DBNull)
                 End Sub)
    End Sub

    ''' <summary>
    ''' A page with a product-title span, an author link and detail bullets. The ISBN-13
    ''' 978-2253006329 must lose its hyphen. The category must be the publisher text between the
    ''' label, with its stray character, and the date in brackets.
    ''' </summary>
    <Fact>
    Public Sub UnePageFaconAmazonDevientUneFiche()
        SurFilUI(Sub()
                     Dim accueil = Demarrer()
                     Dim pages As New Dictionary(Of String, Byte()) From {
                         {"amazon/livre.html", Encoding.UTF8.GetBytes("<html><head><title>Amazon.fr - Vingt mille lieues sous les mers</title></head><body>" &
                            "<span id=""productTitle"" class=""a-size-large"">Vingt mille lieues sous les mers</span>" &
                            "<a href=""/s?field-author=Jules Verne&amp;search-alias=books"">Jules Verne</a>" &
                            "<div id=""detailBullets_feature_div""><ul><li>Éditeur : ? Le Livre de Poche (3 janvier 2000)</li><li>ISBN-13 : 978-2253006329</li></ul></div>" &
                            New String(" "c, 2000) & "</body></html>")}}
                     Dim fiche As DataRow
                     Using site As New Serveur(pages)
                         fiche = Importer(accueil, site.Adresse & "amazon/livre.html")
                     End Using
                     Assert.Equal("Vingt mille lieues sous les mers", fiche("Particularite"))
                     Assert.Equal("9782253006329", fiche("Classeur"))
                     Assert.Equal("Jules Verne", fiche("Pays"))
                     Assert.Equal("Le Livre de Poche", fiche("Categorie"))
                 End Sub)
    End Sub
End Class
