' Extracts book details from a product page shown in a WebView2 control and fills the import form
' with them. ImportDecitre reads the page source from CODE_HTML_PAGE and the address from
' WebView21.Source. For each field it tries a chain of start and end markers, falling back to the
' next one when a step gives nothing. Each value found is cut to its text box's MaxLength and its
' checkbox is ticked, then GroupBox1 is hidden and FrmIMPORT is shown modally. FrmIMPORT and
' CODE_HTML_PAGE must both be set before ImportDecitre runs, and StripHTML and
' replace_html_entities are text helpers for removing tags and named entities.
Imports System.IO
Imports ExcelINT = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Net
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.Threading
Imports System.Text
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Security.Permissions

Partial Public Class frm_Navigateur

    ' Déclaration de la form "infos du livres" + "liste livres" pour la navigation
    Public CODE_HTML_PAGE As String
    ''' <summary>The address the window opens on, set by the site menus and ChoixSite.</summary>
    Public ADRESSE_A_LANCER As String
    ''' <summary>
    ''' Import form that ImportDecitre resets, fills and shows modally; it must be assigned before
    ''' that call, since the very first step dereferences it.
    ''' </summary>
    Public FrmIMPORT As Importation

    ''' <summary>
    ''' Hidden by ImportDecitre just before the import form is opened.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Its Source gives the URL that ImportDecitre records in TextURL; the HTML itself is read from
    ''' CODE_HTML_PAGE, not from this control.
    ''' </summary>
    Friend WithEvents WebView21 As Microsoft.Web.WebView2.WinForms.WebView2


    ''' <summary>
    ''' Extraction des données du livres Decitre.fr
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImportDecitre()

        Dim URL, CODE_HTML, EXTRACTION_HTML_TITRE, EXTRACTION_HTML_DATE, EXTRACTION_HTML_RESUME, EXTRACTION_HTML_AUTEUR, EXTRACTION_HTML_PRIX As String
        Dim EXTRACTION_HTML_NBPAGE, EXTRACTION_HTML_GENRE, EXTRACTION_HTML_IMAGE As String

        Dim EXTRACTION_HTML_ISBN, EXTRACTION_HTML_EDITEUR, EXTRACTION_HTML_COLLECTION As String
        Dim i, numberOfoccurence As Integer

        ' These start empty because later steps test them with = "" or Trim before every branch
        ' has assigned them; the editor value in particular is tested before anything sets it.
        EXTRACTION_HTML_COLLECTION = ""
        EXTRACTION_HTML_DATE = ""
        EXTRACTION_HTML_NBPAGE = ""
        EXTRACTION_HTML_EDITEUR = ""
        EXTRACTION_HTML_ISBN = ""
        EXTRACTION_HTML_GENRE = ""

        ' Called before any field is written, so the values set below are the only ones this call
        ' adds; a field not found on the page keeps whatever state the reset leaves.
        FrmIMPORT.Reset_Champs()

        ' Recuperation URL et CODE_HTML de la page
        URL = WebView21.Source.ToString
        ' The caller must store the page source in CODE_HTML_PAGE beforehand; an empty value makes
        ' every lookup below come back empty.
        CODE_HTML = CODE_HTML_PAGE

        ' Remise à vide de l'image du livre
        FrmIMPORT.PictureBoxLivre.Image = Nothing

        '  Recuperation de l'image du livre
        ' ************************************
        EXTRACTION_HTML_IMAGE = ""


        Dim BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, ReadPages As String
        ' The og:image meta tag is tried first, taking its content up to the closing quote.
        BALISE_HTML_IMAGE1 = "<meta property=""og:image"" content="""
        BALISE_HTML_IMAGE2 = """"

        EXTRACTION_HTML_IMAGE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
        ' The twitter:image meta tag is only read when the og:image lookup found nothing.
        If EXTRACTION_HTML_IMAGE = "" Then
            BALISE_HTML_IMAGE1 = "<meta name=""twitter:image"" content="""
            BALISE_HTML_IMAGE2 = """"
            EXTRACTION_HTML_IMAGE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
        End If


        ' Recuperation de l'image de la page web et la coller dans le PictureBoxLivre
        If EXTRACTION_HTML_IMAGE <> "" Then

            Dim Client_image As New WebClientTimeOut(9000)
            ' This setting is process-wide, so it also applies to every later connection made
            ' through ServicePointManager in this program.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Dim Server_image As Stream
            ' On a first failure the error is reported through EnvoyerPHP2, the thread waits 200
            ' ms and a single second download is tried; if that also fails the picture is cleared.
            Try
                Server_image = Client_image.OpenRead(EXTRACTION_HTML_IMAGE)
                FrmIMPORT.PictureBoxLivre.Image = Drawing.Bitmap.FromStream(Server_image)
                Server_image.Dispose()

            Catch ex As Exception
                Try
                    Accueil.EnvoyerPHP2("PB_image_decitre|ISBN:", ex.Message)
                    Thread.Sleep(200)
                    Server_image = Client_image.OpenRead(EXTRACTION_HTML_IMAGE)
                    FrmIMPORT.PictureBoxLivre.Image = Drawing.Bitmap.FromStream(Server_image)
                    Server_image.Dispose()
                    Accueil.EnvoyerPHP2("OK_image(2eme_essai)", "")
                Catch ex1 As Exception
                    FrmIMPORT.PictureBoxLivre.Image = Nothing
                    Accueil.EnvoyerPHP2("PB_image_decitre(1er_et_2eme_essai)", ex1.Message)
                End Try
            End Try
            ' The client is released after both attempts, and the image checkbox that follows is
            ' ticked only if a bitmap was actually loaded.
            Client_image.Dispose()

            ' Selection du CheckBox uniquement si une image a été trouvée
            FrmIMPORT.CheckImage.Checked = FrmIMPORT.PictureBoxLivre.Image IsNot Nothing
        End If

        ' Recuperation du Titre du livre
        ' ******************************

        Dim test As New Text.RegularExpressions.Regex("<h1 class=""product-title"".*>")
        ' Without Singleline, "." stops at a line break, so the match is the h1 tag text up to the
        ' last ">" on its line. That whole text becomes the start marker, and "<" ends the title.
        BALISE_HTML_IMAGE1 = test.Match(CODE_HTML).Groups(0).Value
        BALISE_HTML_IMAGE2 = "<"
        ' Group 0 is empty when the h1 regex does not match, and the og:title meta content is then
        ' used instead.
        If BALISE_HTML_IMAGE1 = "" Then
            BALISE_HTML_IMAGE1 = "<meta property=""og:title"" content="""
            BALISE_HTML_IMAGE2 = """"
        End If
        EXTRACTION_HTML_TITRE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
        ' The span.product-title lookup is a second fallback, used when the first two lookups gave
        ' nothing.
        If EXTRACTION_HTML_TITRE = "" Then
            BALISE_HTML_IMAGE1 = "<span class=""product-title"">"
            BALISE_HTML_IMAGE2 = "</span>"
            EXTRACTION_HTML_TITRE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
        End If
        If EXTRACTION_HTML_TITRE <> "" Then
            ' Mid is 1-based and returns the whole string when it is shorter than the limit. With
            ' MaxLength 100, a 130-character title keeps its first 100 characters.
            EXTRACTION_HTML_TITRE = Trim_complexe(EXTRACTION_HTML_TITRE)
            EXTRACTION_HTML_TITRE = Mid(EXTRACTION_HTML_TITRE, 1, FrmIMPORT.TxtTitre.MaxLength)
            FrmIMPORT.TxtTitre.Text = EXTRACTION_HTML_TITRE
            ' Selection du CheckBox uniquement si le titre a été trouvé
            FrmIMPORT.CheckTitre.Checked = EXTRACTION_HTML_TITRE <> ""
        End If

        ' Recuperation Résumé du livre
        ' ***************************

        Dim regexResume As New Text.RegularExpressions.Regex("<(.|\n)*?id=""resume""(.|\n)*?>")

        ' The lazy (.|\n) runs cross lines, and the match starts at the leftmost "<" it can reach.
        ' It can therefore begin at the first tag of the page and end at the first ">" after
        ' id="resume".
        BALISE_HTML_IMAGE1 = regexResume.Match(CODE_HTML).Groups(0).Value

        EXTRACTION_HTML_RESUME = ""
        If BALISE_HTML_IMAGE1 <> "" Then

            ' InStr is 1-based, so adding the match length starts Mid just after that tag. A
            ' 50-character match found at position 1 leaves the text from position 51.
            ReadPages = Mid(CODE_HTML, InStr(CODE_HTML, BALISE_HTML_IMAGE1) + BALISE_HTML_IMAGE1.Length)
            If ReadPages <> "" Then
                ' Within that remainder, the summary is the first div.content up to the first
                ' closing </div>.
                BALISE_HTML_IMAGE1 = "<div class=""content"">"
                BALISE_HTML_IMAGE2 = "</div>"
                EXTRACTION_HTML_RESUME = ExtractEntreBalises(ReadPages, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
                If EXTRACTION_HTML_RESUME <> "" Then
                    ' CR is removed first, so a CRLF pair becomes one LF and then one CRLF, not CR
                    ' CRLF. The <br> forms are turned into breaks before StripHTML, which would
                    ' otherwise drop them.
                    EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace(vbCr, "")
                    EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace(vbLf, vbCrLf)
                    EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace("<br>", vbCrLf)
                    EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace("<br />", vbCrLf)
                    EXTRACTION_HTML_RESUME = StripHTML(EXTRACTION_HTML_RESUME)
                    EXTRACTION_HTML_RESUME = Trim_complexe(decode(EXTRACTION_HTML_RESUME))
                End If
            End If
        End If
        ' The fallback reads a JSON "description" value, ending at the first quote followed by a
        ' comma. It then unescapes <br \/> and \" before decoding accents and removing tags.
        If EXTRACTION_HTML_RESUME = "" Then
            BALISE_HTML_IMAGE1 = "description"":"""
            BALISE_HTML_IMAGE2 = ""","
            EXTRACTION_HTML_RESUME = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
            EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace("<br \/>", vbCrLf)
            EXTRACTION_HTML_RESUME = EXTRACTION_HTML_RESUME.Replace("\""", """")
            EXTRACTION_HTML_RESUME = DecodagePersoAccent(EXTRACTION_HTML_RESUME)
            EXTRACTION_HTML_RESUME = StripHTML(EXTRACTION_HTML_RESUME)
        End If

        ' The summary is cut to the description box length before display.
        If EXTRACTION_HTML_RESUME <> "" Then
            EXTRACTION_HTML_RESUME = Mid(EXTRACTION_HTML_RESUME, 1, FrmIMPORT.txtdescription.MaxLength)
            FrmIMPORT.txtdescription.Text = EXTRACTION_HTML_RESUME
            ' Selection du CheckBox uniquement si le Resume a été trouvé
            FrmIMPORT.CheckResume.Checked = EXTRACTION_HTML_RESUME <> ""
        End If

        ' Recuperation Auteur du livre
        ' ****************************
        BALISE_HTML_IMAGE1 = "<div class=""authors-container"">"

        ' The end marker is chosen together with the start marker, so div.authors-container pairs
        ' with </div> and h2.authors pairs with </h2>.
        BALISE_HTML_IMAGE2 = "</div>"
        If Not (CODE_HTML.Contains(BALISE_HTML_IMAGE1)) Then
            BALISE_HTML_IMAGE1 = "<h2 class=""authors"">"
            BALISE_HTML_IMAGE2 = "</h2>"
        End If

        EXTRACTION_HTML_AUTEUR = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)

        If Not (EXTRACTION_HTML_AUTEUR = "") Then
            ' The author text is trimmed and then cut to TxtAuteur.MaxLength.
            EXTRACTION_HTML_AUTEUR = Trim_complexe(EXTRACTION_HTML_AUTEUR)
            EXTRACTION_HTML_AUTEUR = Mid(EXTRACTION_HTML_AUTEUR, 1, FrmIMPORT.TxtAuteur.MaxLength)

            FrmIMPORT.TxtAuteur.Text = EXTRACTION_HTML_AUTEUR
            ' Selection du CheckBox uniquement si le Auteur a été trouvé
            FrmIMPORT.CheckAuteur.Checked = EXTRACTION_HTML_AUTEUR <> ""
        End If

        ' Recuperation Nombre de pages du livre
        ' *************************************
        BALISE_HTML_IMAGE1 = "Nb. de pages :"
        ' When the exact label is absent, the looser "de pages" is used, and it leaves the " :"
        ' inside the extracted text.
        If Not (CODE_HTML.Contains(BALISE_HTML_IMAGE1)) Then
            BALISE_HTML_IMAGE1 = "de pages"
        End If
        BALISE_HTML_IMAGE2 = "</li>"
        EXTRACTION_HTML_NBPAGE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
        If EXTRACTION_HTML_NBPAGE <> "" Then
            ' Traced: " : 256 " loses ":" and is trimmed to "256". Val gives 256, Str gives " 256"
            ' with a leading space for the sign, and Trim gives "256". Val stops at the first
            ' non-numeric character, so "256 p." also gives 256; an empty or non-numeric value
            ' gives 0 and clears the checkbox.
            EXTRACTION_HTML_NBPAGE = EXTRACTION_HTML_NBPAGE.Replace(":", "")
            EXTRACTION_HTML_NBPAGE = Trim_complexe(EXTRACTION_HTML_NBPAGE)
            If Val(EXTRACTION_HTML_NBPAGE) > 0 Then
                EXTRACTION_HTML_NBPAGE = Str(Val(EXTRACTION_HTML_NBPAGE))
                FrmIMPORT.txtNbPages.Text = Trim(EXTRACTION_HTML_NBPAGE)
                FrmIMPORT.CheckNbPages.Checked = True
            Else
                FrmIMPORT.CheckNbPages.Checked = False
            End If
        End If

        ' Recuperation Collection du livre juste apres le nbre de page
        ' ************************************************************
        BALISE_HTML_IMAGE1 = "Collection :"
        ' The lower-case label is the fallback when "Collection :" is absent.
        If Not (CODE_HTML.Contains(BALISE_HTML_IMAGE1)) Then
            BALISE_HTML_IMAGE1 = "collection :"
        End If

        BALISE_HTML_IMAGE2 = "</li>"
        EXTRACTION_HTML_COLLECTION = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
        ' Trim_complexe runs even when nothing was found, and the result is only used when it is
        ' not empty.
        EXTRACTION_HTML_COLLECTION = Trim_complexe(EXTRACTION_HTML_COLLECTION)
        If EXTRACTION_HTML_COLLECTION <> "" Then
            EXTRACTION_HTML_COLLECTION = Mid(EXTRACTION_HTML_COLLECTION, 1, FrmIMPORT.TextCollection.MaxLength)
            FrmIMPORT.TextCollection.Text = EXTRACTION_HTML_COLLECTION
            FrmIMPORT.CheckCollection.Checked = EXTRACTION_HTML_COLLECTION <> ""
        End If

        If Trim(EXTRACTION_HTML_COLLECTION) = "" Then
            ' The match begins just before the class name and ends at the first ">" after it. The
            ' collection is therefore the text after that tag up to the next </div>.
            Dim test3 As New Text.RegularExpressions.Regex("<*?(.|\n)fp_fichetechnique_collection(.|\n)*?>")
            BALISE_HTML_IMAGE1 = test3.Match(CODE_HTML).Groups(0).Value
            BALISE_HTML_IMAGE2 = "</div>"
            EXTRACTION_HTML_COLLECTION = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
            EXTRACTION_HTML_COLLECTION = Trim_complexe(EXTRACTION_HTML_COLLECTION)

            If EXTRACTION_HTML_COLLECTION <> "" Then
                EXTRACTION_HTML_COLLECTION = Mid(EXTRACTION_HTML_COLLECTION, 1, FrmIMPORT.TextCollection.MaxLength)
                FrmIMPORT.TextCollection.Text = EXTRACTION_HTML_COLLECTION
                FrmIMPORT.CheckCollection.Checked = EXTRACTION_HTML_COLLECTION <> ""
            End If
        End If

        ' Recuperation Editeur du livre
        ' *****************************
        If Trim(EXTRACTION_HTML_EDITEUR) = "" Then
            Dim test4 As New Text.RegularExpressions.Regex("<*?(.|\n)fp_fichetechnique_editeur(.|\n)*?>")
            BALISE_HTML_IMAGE1 = test4.Match(CODE_HTML).Groups(0).Value
            BALISE_HTML_IMAGE2 = "</div>"
            EXTRACTION_HTML_EDITEUR = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
            EXTRACTION_HTML_EDITEUR = Trim_complexe(EXTRACTION_HTML_EDITEUR)

            If EXTRACTION_HTML_EDITEUR <> "" Then
                EXTRACTION_HTML_EDITEUR = Mid(EXTRACTION_HTML_EDITEUR, 1, FrmIMPORT.TextEditeur.MaxLength)
                FrmIMPORT.TextEditeur.Text = EXTRACTION_HTML_EDITEUR
                FrmIMPORT.CheckEditeur.Checked = EXTRACTION_HTML_EDITEUR <> ""
            End If
        End If

        ' Date de parution
        ' *****************************
        BALISE_HTML_IMAGE1 = "releaseDate"":"""
        ' The first source is a JSON "releaseDate" value read up to its closing quote.
        BALISE_HTML_IMAGE2 = """"
        EXTRACTION_HTML_DATE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
        ' Suppression du mois et du jour si il y en a un
        EXTRACTION_HTML_DATE = ConvertStringEnAnnee(EXTRACTION_HTML_DATE)
        ' On test si le nombre de caracteres est inférieure à 5 un nombre d'années est plus longue
        If EXTRACTION_HTML_DATE.Length < 5 Then
            FrmIMPORT.TextParution.Text = Trim2(EXTRACTION_HTML_DATE)
            FrmIMPORT.CheckDateParution.Checked = Trim(FrmIMPORT.TextParution.Text) <> ""
        Else
            EXTRACTION_HTML_DATE = ""
        End If

        If Trim(EXTRACTION_HTML_DATE) = "" Then
            ' The second source is the publication-date div, converted in the same way.
            BALISE_HTML_IMAGE1 = "<div class=""publication-date"">"
            BALISE_HTML_IMAGE2 = "</div>"
            EXTRACTION_HTML_DATE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
            EXTRACTION_HTML_DATE = Trim_complexe(EXTRACTION_HTML_DATE)
            ' Suppression du mois et du jour si il y en a un
            EXTRACTION_HTML_DATE = ConvertStringEnAnnee(EXTRACTION_HTML_DATE)
            ' On test si le nombre de caracteres est inférieure à 5 un nombre d'années est plus longue
            If EXTRACTION_HTML_DATE.Length < 5 Then
                ' ConvertStringEnAnnee is applied a second time here to a value it has already
                ' converted.
                FrmIMPORT.TextParution.Text = Trim2(ConvertStringEnAnnee(EXTRACTION_HTML_DATE))
                FrmIMPORT.CheckDateParution.Checked = Trim(FrmIMPORT.TextParution.Text) <> ""
            Else
                EXTRACTION_HTML_DATE = ""
            End If
        End If

        If Trim(EXTRACTION_HTML_DATE) = "" Then
            ' This is the last source and has no Else, so a value of 5 or more characters here is
            ' simply not shown.
            BALISE_HTML_IMAGE1 = "Date de parution"
            BALISE_HTML_IMAGE2 = "</li>"
            EXTRACTION_HTML_DATE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
            EXTRACTION_HTML_DATE = Trim_complexe(EXTRACTION_HTML_DATE)
            ' Suppression du mois et du jour si il y en a un
            EXTRACTION_HTML_DATE = ConvertStringEnAnnee(EXTRACTION_HTML_DATE)
            ' On test si le nombre de caracteres est inférieure à 5 un nombre d'années est plus longue
            If EXTRACTION_HTML_DATE.Length < 5 Then
                FrmIMPORT.TextParution.Text = Trim2(ConvertStringEnAnnee(EXTRACTION_HTML_DATE))
                FrmIMPORT.CheckDateParution.Checked = Trim(FrmIMPORT.TextParution.Text) <> ""
            End If
        End If

        ' Recuperation de l'ISBN
        ' ***********************
        BALISE_HTML_IMAGE1 = "isbn"" content="""
        ' The meta isbn content is read first, and its hyphens are removed, so "978-2-1234-5678-9"
        ' becomes "9782123456789".
        BALISE_HTML_IMAGE2 = """"
        EXTRACTION_HTML_ISBN = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
        If EXTRACTION_HTML_ISBN <> "" Then
            EXTRACTION_HTML_ISBN = Trim_complexe(EXTRACTION_HTML_ISBN)
            EXTRACTION_HTML_ISBN = EXTRACTION_HTML_ISBN.Replace("-", "")
        End If
        If EXTRACTION_HTML_ISBN = "" Then
            ' The JSON "isbn" value is only read when the meta tag gave nothing, and it is cleaned
            ' the same way.
            BALISE_HTML_IMAGE1 = """isbn"":"""
            BALISE_HTML_IMAGE2 = """"
            EXTRACTION_HTML_ISBN = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
            If EXTRACTION_HTML_ISBN <> "" Then
                EXTRACTION_HTML_ISBN = Trim_complexe(EXTRACTION_HTML_ISBN)
                EXTRACTION_HTML_ISBN = EXTRACTION_HTML_ISBN.Replace("-", "")
            End If
        End If
        If EXTRACTION_HTML_ISBN <> "" Then
            ' The ISBN is cut to TextISBN.MaxLength before display.
            EXTRACTION_HTML_ISBN = Mid(EXTRACTION_HTML_ISBN, 1, FrmIMPORT.TextISBN.MaxLength)
            FrmIMPORT.TextISBN.Text = EXTRACTION_HTML_ISBN
            FrmIMPORT.CheckISBN.Checked = EXTRACTION_HTML_ISBN <> ""
        End If


        '  Recuperation du genre du livre
        '*********************************

        '<span itemprop="title">Manga</span>
        BALISE_HTML_IMAGE1 = "<span itemprop=""title"">"
        BALISE_HTML_IMAGE2 = "</span>"
        ' The breadcrumb title spans are counted, and a genre is taken from them only when there
        ' are more than two.
        numberOfoccurence = CharCount(CODE_HTML, BALISE_HTML_IMAGE1, False)

        If numberOfoccurence > 2 Then
            ' Because the outer test needs a count above 2, this test never holds, and i is always
            ' 2, so the second occurrence is used.
            If numberOfoccurence < 2 Then
                i = numberOfoccurence
            Else
                i = 2
            End If
            ' debut is the first character after the second marker. The marker is 23 characters
            ' long, so a marker at 1000 gives debut 1023, and a "</span>" at 1028 makes Mid take 5
            ' characters.
            Dim debut As Integer = PositionOccurence(CODE_HTML, BALISE_HTML_IMAGE1, i) + BALISE_HTML_IMAGE1.Length
            Dim fin As Integer = InStr(debut, CODE_HTML, BALISE_HTML_IMAGE2)

            ' InStr returns 0 when the end marker is missing. The extraction runs only when both
            ' positions are positive and the start comes before the end.
            If debut <= 0 Or fin <= 0 Or debut >= fin Then
            Else
                EXTRACTION_HTML_GENRE = Mid(CODE_HTML, debut, fin - debut)
            End If
        End If


        If EXTRACTION_HTML_GENRE = "" Then
            ' The fallback reads the name of breadcrumb position 2 from the JSON ListItem data and
            ' decodes its accents.
            BALISE_HTML_IMAGE1 = """ListItem"",""position"":2,""name"":"""
            BALISE_HTML_IMAGE2 = """"
            EXTRACTION_HTML_GENRE = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)
            EXTRACTION_HTML_GENRE = DecodagePersoAccent(EXTRACTION_HTML_GENRE)
        End If

        If EXTRACTION_HTML_GENRE <> "" Then
            ' The genre is trimmed and cut to txtgenre.MaxLength.
            EXTRACTION_HTML_GENRE = Trim_complexe(EXTRACTION_HTML_GENRE)
            EXTRACTION_HTML_GENRE = Mid(EXTRACTION_HTML_GENRE, 1, FrmIMPORT.txtgenre.MaxLength)
            FrmIMPORT.txtgenre.Text = EXTRACTION_HTML_GENRE
            ' Selection du CheckBox uniquement si un genre a été trouvé
            FrmIMPORT.CheckGenre.Checked = EXTRACTION_HTML_GENRE <> ""
        End If


        ' Recuperation du Prix du livre
        ' *****************************
        BALISE_HTML_IMAGE1 = "Commander ce livre à"
        ' The price is first read between the order text and the euro sign.
        BALISE_HTML_IMAGE2 = "€"
        EXTRACTION_HTML_PRIX = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, False)

        If EXTRACTION_HTML_PRIX = "" Then
            ' The final-price span is the fallback, and its content can still hold the euro sign,
            ' which the next block removes.
            BALISE_HTML_IMAGE1 = "<span class=""final-price"">"
            BALISE_HTML_IMAGE2 = "</span>"
            EXTRACTION_HTML_PRIX = ExtractEntreBalises(CODE_HTML, BALISE_HTML_IMAGE1, BALISE_HTML_IMAGE2, True)
        End If
        If EXTRACTION_HTML_PRIX <> "" Then
            EXTRACTION_HTML_PRIX = EXTRACTION_HTML_PRIX.Replace("€", "")
            EXTRACTION_HTML_PRIX = Trim_complexe(EXTRACTION_HTML_PRIX)
        End If

        If EXTRACTION_HTML_PRIX <> "" Then
            ' The price is cut before formatting, and its checkbox is based on the raw price, not
            ' on the formatted text.
            EXTRACTION_HTML_PRIX = Mid(EXTRACTION_HTML_PRIX, 1, FrmIMPORT.TextPrix.MaxLength)
            FrmIMPORT.TextPrix.Text = Trim2(formate_prix(EXTRACTION_HTML_PRIX))
            ' Selection du CheckBox uniquement si une prix a été trouvé
            FrmIMPORT.CheckPrix.Checked = Trim2(EXTRACTION_HTML_PRIX) <> ""
        End If

        ' URL EN COURS DE TRAITEMENT
        '****************************
        If URL.Length <= FrmIMPORT.TextURL.MaxLength Then
            ' A URL longer than TextURL.MaxLength is left out entirely rather than truncated,
            ' unlike the other fields.
            FrmIMPORT.TextURL.Text = URL
            FrmIMPORT.CheckLien.Checked = URL <> ""
        End If

        GroupBox1.Visible = False
        ' ShowDialog blocks here until the import form is closed.
        FrmIMPORT.ShowDialog()


    End Sub


    '********************************************************************************************'
    '                       Extraction "hors source" relative aux livres
    ' *******************************************************************************************'

    '----------------------------------------------------------------------------------------------------------
    'COMMENTAIRE : Retourne une chaine de caracteres sans les balises Html
    '-----------------------------------------------------------------------------------------------------------
    Public Shared Function StripHTML(ByVal TexteHTML As String) As String
        ' Every run from "<" to the next ">" is removed, so "<b>Dune</b> 2" becomes "Dune 2"; a
        ' "<" with no later ">" is kept. Being Shared, it needs no form instance.
        Return Regex.Replace(TexteHTML, "(<[^>]+>)", "")
    End Function
    ''' <summary>
    ''' Builds a table from named entities to decimal character codes on each call, then replaces
    ''' each named entity found in the text. Passing Nothing makes the regex call throw
    ''' ArgumentNullException.
    ''' </summary>
    Public Function replace_html_entities(ByVal e_txt As String) As String
        Dim chrs As Hashtable

        ' Hashtable.Add throws on a repeated key, so each entity name may appear only once in the
        ' list below.
        chrs = New Hashtable
        ' Each value is a decimal character code that CInt and ChrW turn into the character:
        ' "&eacute;" maps to 233, giving "é".
        chrs.Add("&quot;", "34")
        chrs.Add("&apos;", "39")
        chrs.Add("&amp;", "38")
        chrs.Add("&lt;", "60")
        chrs.Add("&gt;", "62")
        chrs.Add("&nbsp;", "160")
        chrs.Add("&iexcl;", "161")
        chrs.Add("&curren;", "164")
        chrs.Add("&cent;", "162")
        chrs.Add("&pound;", "163")
        chrs.Add("&yen;", "165")
        chrs.Add("&brvbar;", "166")
        chrs.Add("&sect;", "167")
        chrs.Add("&uml;", "168")
        chrs.Add("&copy;", "169")
        chrs.Add("&ordf;", "170")
        chrs.Add("&laquo;", "171")
        chrs.Add("&not;", "172")
        chrs.Add("&shy;", "173")
        chrs.Add("&reg;", "174")
        chrs.Add("&trade;", "8482")
        chrs.Add("&macr;", "175")
        chrs.Add("&deg;", "176")
        chrs.Add("&plusmn;", "177")
        chrs.Add("&sup2;", "178")
        chrs.Add("&sup3;", "179")
        chrs.Add("&acute;", "180")
        chrs.Add("&micro;", "181")
        chrs.Add("&para;", "182")
        chrs.Add("&middot;", "183")
        chrs.Add("&cedil;", "184")
        chrs.Add("&sup1;", "185")
        chrs.Add("&ordm;", "186")
        chrs.Add("&raquo;", "187")
        chrs.Add("&frac14;", "188")
        chrs.Add("&frac12;", "189")
        chrs.Add("&frac34;", "190")
        chrs.Add("&iquest;", "191")
        chrs.Add("&times;", "215")
        chrs.Add("&divide;", "247")
        chrs.Add("&Agrave;", "192")
        chrs.Add("&Aacute;", "193")
        chrs.Add("&Acirc;", "194")
        chrs.Add("&Atilde;", "195")
        chrs.Add("&Auml;", "196")
        chrs.Add("&Aring;", "197")
        chrs.Add("&AElig;", "198")
        chrs.Add("&Ccedil;", "199")
        chrs.Add("&Egrave;", "200")
        chrs.Add("&Eacute;", "201")
        chrs.Add("&Ecirc;", "202")
        chrs.Add("&Euml;", "203")
        chrs.Add("&Igrave;", "204")
        chrs.Add("&Iacute;", "205")
        chrs.Add("&Icirc;", "206")
        chrs.Add("&Iuml;", "207")
        chrs.Add("&ETH;", "208")
        chrs.Add("&Ntilde;", "209")
        chrs.Add("&Ograve;", "210")
        chrs.Add("&Oacute;", "211")
        chrs.Add("&Ocirc;", "212")
        chrs.Add("&Otilde;", "213")
        chrs.Add("&Ouml;", "214")
        chrs.Add("&Oslash;", "216")
        chrs.Add("&Ugrave;", "217")
        chrs.Add("&Uacute;", "218")
        chrs.Add("&Ucirc;", "219")
        chrs.Add("&Uuml;", "220")
        chrs.Add("&Yacute;", "221")
        chrs.Add("&THORN;", "222")
        chrs.Add("&szlig;", "223")
        chrs.Add("&agrave;", "224")
        chrs.Add("&aacute;", "225")
        chrs.Add("&acirc;", "226")
        chrs.Add("&atilde;", "227")
        chrs.Add("&auml;", "228")
        chrs.Add("&aring;", "229")
        chrs.Add("&aelig;", "230")
        chrs.Add("&ccedil;", "231")
        chrs.Add("&egrave;", "232")
        chrs.Add("&eacute;", "233")
        chrs.Add("&ecirc;", "234")
        chrs.Add("&euml;", "235")
        chrs.Add("&igrave;", "236")
        chrs.Add("&iacute;", "237")
        chrs.Add("&icirc;", "238")
        chrs.Add("&iuml;", "239")
        chrs.Add("&eth;", "240")
        chrs.Add("&ntilde;", "241")
        chrs.Add("&ograve;", "242")
        chrs.Add("&oacute;", "243")
        chrs.Add("&ocirc;", "244")
        chrs.Add("&otilde;", "245")
        chrs.Add("&ouml;", "246")
        chrs.Add("&oslash;", "248")
        chrs.Add("&ugrave;", "249")
        chrs.Add("&uacute;", "250")
        chrs.Add("&ucirc;", "251")
        chrs.Add("&uuml;", "252")
        chrs.Add("&yacute;", "253")
        chrs.Add("&thorn;", "254")
        chrs.Add("&yuml;", "255")
        chrs.Add("&OElig;", "338")
        chrs.Add("&oelig;", "339")
        chrs.Add("&Scaron;", "352")
        chrs.Add("&scaron;", "353")
        chrs.Add("&Yuml;", "376")
        chrs.Add("&circ;", "710")
        chrs.Add("&tilde;", "732")
        chrs.Add("&ensp;", "8194")
        chrs.Add("&emsp;", "8195")
        chrs.Add("&thinsp;", "8201")
        chrs.Add("&zwnj;", "8204")
        chrs.Add("&zwj;", "8205")
        chrs.Add("&lrm;", "8206")
        chrs.Add("&rlm;", "8207")
        chrs.Add("&ndash;", "8211")
        chrs.Add("&mdash;", "8212")
        chrs.Add("&lsquo;", "8216")
        chrs.Add("&rsquo;", "8217")
        chrs.Add("&sbquo;", "8218")
        chrs.Add("&ldquo;", "8220")
        chrs.Add("&rdquo;", "8221")
        chrs.Add("&bdquo;", "8222")
        chrs.Add("&dagger;", "8224")
        chrs.Add("&Dagger;", "8225")
        chrs.Add("&hellip;", "8230")
        chrs.Add("&permil;", "8240")
        chrs.Add("&lsaquo;", "8249")
        chrs.Add("&rsaquo;", "8250")
        chrs.Add("&euro;", "8364")

        ' Only named entities of 2 to 6 letters or digits match, so numeric forms such as "&#233;"
        ' are left as they are; every name in the table fits that length.
        Dim rex As New Regex("&[a-zA-Z0-9]{2,6}\;", RegexOptions.IgnoreCase)
        Dim m As Match
        ' The regex ignores case but the Hashtable keys are case-sensitive, so "&EACUTE;" matches
        ' the pattern yet is not in the table and stays unchanged, while "&Eacute;" and "&eacute;"
        ' each map to their own character.
        If rex.IsMatch(e_txt) Then

            For Each m In rex.Matches(e_txt)
                Try
                    ' Matches are taken from the text before any replacement, and Replace swaps
                    ' every copy at once, so a repeated entity is handled on its first match and
                    ' later matches find nothing. An entity produced by decoding "&amp;", as
                    ' "&amp;lt;" giving "&lt;", is not in that list and is only decoded when a
                    ' later match has the same text.
                    ' An entity missing from the table is left as it is.
                    If chrs.ContainsKey(m.Value) Then e_txt = Replace(e_txt, m.Value, ChrW(CInt(chrs(m.Value))))
                Catch ex As Exception


                End Try

            Next
        End If

        ' Text with no matching entity is returned unchanged.
        Return e_txt
    End Function
End Class
