' Fills the import dialog with book data scraped from the Amazon product page shown in the browser
' form's WebView. The page HTML is read from CODE_HTML_PAGE and the product-details block is cut
' out of it. Then ISBN, publisher, publication date, page count, genre, title, authors, cover
' image, summary, price and the page URL are each found between start and end markers, and further
' markers are tried in order whenever a result is empty or implausible. Each field fills a
' FrmIMPORT text box only when it is non-empty, and the matching check box shows whether a value
' was found. Order matters: brute and CHAINE_DEBUT/CHAINE_FIN are reused buffers, p loses a block
' before the author search, and later steps read editeur and isbn13 set earlier.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports Newtonsoft.Json.Linq


Partial Public Class frm_Navigateur

#Region "IMPORT AMAZON"
    ''' <summary>
    ''' Runs top to bottom with no return value; its only outputs are FrmIMPORT's controls, the
    ''' Accueil.EnvoyerPHP2 log events and the modal dialog shown at the end. CODE_HTML_PAGE must
    ''' already hold the HTML of the page currently shown in WebView21.
    ''' </summary>
    Private Sub importAmazon()
        ' Process-wide setting that also governs the WebClient image downloads further down.
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim p As String  ' page html
        Dim url As String

        ' Reused buffer: first the product-details block, later the image tag text, then the
        ' summary.
        Dim brute As String
        Dim titre, Auteur As String
        Dim genre As String = ""
        Dim image_URL As String
        Dim isbn13 As String
        Dim editeur As String = ""
        Dim DateParution, prix As String
        Dim nbPages As String
        ' ff and r are scratch strings reused by several unrelated steps below.
        Dim ff, r As String
        Dim i1, i2 As Integer


        ' Author slots for the field-author scan; index 0 is never used, so up to 20 authors fit
        ' in indexes 1 to 20.
        Dim Tauteur() As String
        Dim cc As String
        cc = ""

        '**************************************
        GENRE = ""
        DateParution = ""
        isbn13 = ""
        '***************************************
        ' nettoyage zones ecran

        FrmIMPORT.Reset_Champs()
        '****************************************************************************************
        ff = WebView21.Source.ToString
        ' Keeps only the address before the query string, decoding an escaped question mark first;
        ' for example ".../dp/123%3Fref=x" becomes ".../dp/123".
        ff = ff.Replace("%3F", "?")
        i2 = InStr(ff, "?")
        If i2 > 0 Then
            ff = Mid(ff, 1, i2 - 1)
        End If

        'on lance la recup du code html
        url = ff

        ' With this flag set, the Else branch below takes the HTML already captured from the
        ' WebView rather than requesting the URL.
        PASSER_REQUETE_AMZ = True

        Try
            If PASSER_REQUETE_AMZ = False Then
                p = ReadHtmlFromUrl(url)
                ' Verif sur la présence de "tails sur le produit" ou du bloc detailBullets, qui sont utilisés dans le parsing, sinon le livre "Google" provoquait un bug
                If Not p.Contains("tails sur le produit") And Not p.Contains("<div id=""detailBullets_feature_div"">") Then ' Dans ce cas on a un problème avec le user-agent et il faut attendre avant de réessayer
                    Accueil.EnvoyerPHP2("CHANGEMENT_USER_AGENT", "NUM_UA_COURANT:" & USER_AGENT_COURANT.ToString & "|NB_TENTATIVES_REUSSIES_AVEC_UA:" & NB_IMPORTS_AVEC_USER_AGENT_COURANT)
                    If USER_AGENT_COURANT < NB_USER_AGENT Then
                        USER_AGENT_COURANT += 1
                    Else 'Si on arrive à la fin de la liste de User-Agent, il faut les changer
                        PASSER_REQUETE_AMZ = True
                        Accueil.EnvoyerPHP2(NB_USER_AGENT & "_USER_AGENTS_DOWN", "")
                    End If
                    p = CODE_HTML_PAGE
                    NB_IMPORTS_AVEC_USER_AGENT_COURANT = 0
                Else
                    NB_IMPORTS_AVEC_USER_AGENT_COURANT += 1
                End If
            Else
                ' Lets pending UI messages run before CODE_HTML_PAGE is read.
                Application.DoEvents() ' Permet de garantir la MAJ de la variable avec le HTML de la page
                p = CODE_HTML_PAGE
            End If
        Catch ex As Exception
            Accueil.EnvoyerPHP2("RATTRAPAGE-URL-AMAZON", url)
            p = CODE_HTML_PAGE
        End Try

        ' The details block starts at the French heading text when present, otherwise at the
        ' detailBullets container.
        Dim CHAINE_DEBUT As String = "tails sur le produit"
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "<div id=""detailBullets_feature_div"">"
        End If

        ' Books end the block at the ISBN-13 entry; other products fall back to the ASIN entry.
        Dim CHAINE_FIN As String = "ISBN-13"
        If Not p.Contains(CHAINE_FIN) Then ' Le bloc code ci-dessous "ASIN" est propre aux autres produits qui ne sont pas des livres
            CHAINE_FIN = "ASIN:"
        End If

        ' brute stays empty when the start marker is absent, which empties every value derived
        ' from it below.
        brute = ""
        i1 = InStr(p, CHAINE_DEBUT)
        If i1 > 0 Then
            ' ff is now everything after the start marker.
            ff = Mid(p, i1 + CHAINE_DEBUT.Length)
            ' InStr is 1-based and returns 0 when absent, so i2 is the 0-based index of the end
            ' marker, or -1 when it is missing.
            i2 = InStr(ff, CHAINE_FIN) - 1
            ' A missing end marker (i2 = -1) and one at the very first character (i2 = 0) both
            ' take the Else branch.
            If i2 > 0 Then
                ' Keeps the first i2 + 1000 characters, so the end marker and the text after it,
                ' where the ISBN value sits, stay in the block; for example, with ISBN-13 starting
                ' at index 300, the first 1300 characters are kept.
                brute = ff.Remove(i2 + 1000, ff.Length - (i2 + 1000))
                brute = replace_html_entities(brute)
            Else ' Cas où la chaine recherchée inclue une astérisque
                ' Without an end marker the block is taken as the first 5000 characters after the
                ' start marker.
                brute = ff
                brute = Mid(brute, 1, 5000)
            End If
        End If
        ' An empty block is only logged; the fallbacks below still search the whole page for the
        ' other fields.
        If brute = "" Then
            Accueil.EnvoyerPHP2("CHAINE_BRUTE_VIDE_SUR_IMPORT_NAVIGATEUR_AMZ", url)
        End If
        '******************************************************************************************************************************
        'récupération partie code html détail du produit

        '*****************************************************************************************************************************
        r = brute

        ' The ISBN is read from r, a copy taken before the colons are stripped from brute further
        ' down.
        CHAINE_DEBUT = "ISBN-13"
        CHAINE_FIN = "</LI>"
        If Not r.Contains(CHAINE_FIN) Then
            CHAINE_FIN = "</li>"
        End If
        isbn13 = ExtractEntreBalises(r, CHAINE_DEBUT, CHAINE_FIN, True)
        ' Keeps letters and digits only, so "978-2-07-036822-8" becomes "9782070368228".
        isbn13 = System.Text.RegularExpressions.Regex.Replace(isbn13, "[^0-9a-zA-Z]", "")
        ' Cut to the box's MaxLength, as is done for most fields below before they are shown.
        isbn13 = Mid(isbn13, 1, FrmIMPORT.TextISBN.MaxLength)

        ' Each field follows the same rule: the text box is written only with a non-empty value,
        ' and the check box reflects whether a value was found.
        If isbn13 <> "" Then
            FrmIMPORT.TextISBN.Text = isbn13
        End If
        FrmIMPORT.CheckISBN.Checked = (isbn13 <> "")
        '**************************************************************************************************************************************************************

        '**************************************************************************************************************************************************************
        '***********************************************************************************************************************************************
        'recuperation editeur date parution et genre et nombre de pages

        If brute <> "" Then
            ' Removing the colons lets the label markers below match the value that follows
            ' directly.
            brute = brute.Replace(":", "")

            ' The partial label matches the publisher entry whatever the accented first letter
            ' looks like.
            CHAINE_DEBUT = "diteur"
            CHAINE_FIN = "</LI>"
            If Not brute.Contains(CHAINE_FIN) Then
                CHAINE_FIN = "</li>"
            End If

            ' ff holds the raw publisher entry, usually the name followed by the date in
            ' parentheses.
            ff = Trim(ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True))
            ' A result over 100 characters is treated as a wrong match, and the search is redone
            ' with the full accented label.
            If ff.Length > 100 Then
                CHAINE_DEBUT = "Éditeur"
                CHAINE_FIN = "</LI>"
                If Not brute.Contains(CHAINE_FIN) Then
                    CHAINE_FIN = "</li>"
                End If
                ff = Trim(ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True))
            End If

            DateParution = ""
            ' Without a parenthesis the whole entry is the publisher and no date is taken from it.
            editeur = ff
            ' Splits at the first parenthesis: for "Gallimard (3 mars 2005)", i1 = 11, editeur =
            ' "Gallimard " and DateParution = "3 mars 2005", the closing parenthesis being dropped
            ' by the length ff.Length - i1 - 1 = 11.
            If ff.Contains("(") Then
                i1 = InStr(ff, "(")
                editeur = Mid(ff, 1, i1 - 1)
                DateParution = Mid(ff, i1 + 1, ff.Length - i1 - 1)
            End If

            ' When the publisher entry has no date, the subtitle span of the whole page is used,
            ' with its full opening tag as the start marker.
            If DateParution = "" Then
                ' AUTRES METHODES DATE PARUTION
                Dim rg As Regex = New Regex("<span id=""productSubtitle""[^>]*>")
                CHAINE_DEBUT = rg.Match(p).Groups(0).Value
                CHAINE_FIN = "</span>" ' de forme : 03 janvier 2000

                DateParution = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            End If
            ' Nettoyage du livre BEDE  (exemple LE CLAN DES SIDE) pour ne garder que le nom de l'éditeur
            editeur = decode(editeur)
            ' Utilisation RegEx au lieu du InStr
            Dim rgPointVirgule As Regex = New Regex("\;(.|\n)*")
            ' The pattern matches from the first semicolon to the end of the text, so everything
            ' from that semicolon on is cut; "Dargaud; Édition 1" becomes "Dargaud".
            CHAINE_DEBUT = rgPointVirgule.Match(editeur).Groups(0).Value
            If CHAINE_DEBUT <> "" Then
                ' The matched text begins with the first semicolon, so InStr gives that
                ' semicolon's position.
                i1 = InStr(editeur, CHAINE_DEBUT)
                editeur = Mid(editeur, 1, i1 - 1)
            End If
            editeur = TraitementCHR63(editeur)
            ' Publication sur Amazon Market Place
            If LCase(editeur) = "independently published" Then
                ' Compared in lower case, so any capitalisation of this label is replaced.
                editeur = "Auto édition"
            End If

            ' This truncation runs after the cleaning, so the limit applies to the final text.
            editeur = Mid(editeur, 1, FrmIMPORT.TextEditeur.MaxLength)
            If editeur <> "" Then
                FrmIMPORT.TextEditeur.Text = editeur
            End If
            FrmIMPORT.CheckEditeur.Checked = (editeur <> "")

            '************************************************************************************************************************************
            DateParution = ConvertStringEnAnnee(DateParution)
            ' The parution box is always overwritten, even with an empty value, and its check box
            ' follows the trimmed text.
            FrmIMPORT.TextParution.Text = DateParution
            FrmIMPORT.CheckDateParution.Checked = (Trim(FrmIMPORT.TextParution.Text) <> "")
            '************************************************************************************************************************************

            nbPages = ""
            ' The HTML form of the page count is preferred; the bare word is the fallback.
            CHAINE_FIN = "pages</span>"
            If Not brute.Contains(CHAINE_FIN) Then
                CHAINE_FIN = "pages"
            End If
            Dim s, ss As String
            Dim i, j As Integer
            i = 0

            ' The first occurrence of the end marker is taken as the page count position.
            i1 = InStr(brute, CHAINE_FIN)
            If i1 > 0 Then
                ' j + 1 = i1 - 5, so the five characters just before "pages" are read; for "...
                ' 352 pages" they are " 352 ", giving 352.
                j = i1 - 6
                s = Mid(brute, j + 1, 5)

                ' Val then reads the digits left after non-digits are removed; no digits gives 0.
                ss = SupprimerCaracteresNonChiffres(s)
                i = Val(ss)
                ' BUG EN PROD on scan des numéros dans d'autres rubriques si aucun nombre de pages n'a été trouvé
                If i < 6 Then i = 0

            End If
            '1er essai
            If i = 0 Then ' on retente une autre méthode
                ' Second attempt: the tag carrying pageCountAvailable anywhere in the page, read
                ' up to the word "pages".
                Dim rg As Regex = New Regex("<[^<]*pageCountAvailable[^>]*>")
                CHAINE_DEBUT = rg.Match(p).Groups(0).Value
                ' brute is switched to the full page here, so the two later attempts also search
                ' the whole page and not only the details block.
                brute = p
                CHAINE_FIN = "pages"
                ' Val returns 0 when the text does not start with a number, which moves on to the
                ' next attempt.
                i = Val(ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True))
            End If
            If i = 0 Then
                ' Third attempt: the entity-encoded "Longueur :" label.
                CHAINE_DEBUT = "Longueur&nbsp;:"
                CHAINE_FIN = "pages"
                i = Val(SupprimerCaracteresNonChiffres(ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True)))
            End If
            If i = 0 Then
                ' Last attempt: the printed-edition page-count label.
                CHAINE_DEBUT = "Nombre de pages de l'édition imprimée"
                CHAINE_FIN = "pages"
                i = Val(SupprimerCaracteresNonChiffres(ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True)))
            End If

            '**********************************************************************************************************************************
            If Val(i) > 0 Then
                ' Str adds a leading space for the sign, for example " 352", hence the Trim on the
                ' next line.
                nbPages = Str(Val(i))
                FrmIMPORT.txtNbPages.Text = Trim(nbPages)
                FrmIMPORT.CheckNbPages.Checked = True
            Else
                FrmIMPORT.CheckNbPages.Checked = False
            End If

        End If
        ' **************************************************************************************************************

        If editeur = "" Then
            ' Reached when the details block gave no publisher or was empty; the page's data-brand
            ' attribute is used instead.
            CHAINE_DEBUT = "data-brand="""
            CHAINE_FIN = """"
            editeur = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            editeur = decode(editeur)
            If editeur <> "" Then
                editeur = Mid(editeur, 1, FrmIMPORT.TextEditeur.MaxLength)
                FrmIMPORT.TextEditeur.Text = editeur
            End If
            FrmIMPORT.CheckEditeur.Checked = (editeur <> "")
        End If

        '****************************************************************************************************************************
        'récupération genre sur amazon.fr
        '****************************************************************************************************************************
        Dim r1 As Regex = New Regex("<[^<]*""wayfinding-breadcrumbs_container""[^>]*>")
        ' The breadcrumb container's opening tag, matched as a whole, is used as the start marker;
        ' its text runs to the next closing div.
        CHAINE_DEBUT = r1.Match(p).Groups(0).Value
        CHAINE_FIN = "</div>"
        Dim newGenreAvecTirets As String = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
        ' Nettoyage du RESULTAT : Exemple après
        If newGenreAvecTirets.Length > 0 Then
            ' The entity is turned into the real separator so a single split pattern handles both
            ' forms.
            newGenreAvecTirets = newGenreAvecTirets.Replace("&rsaquo;", "›")
            ' Splits on the separator and swallows the spaces around it.
            Dim splitRegex As New Regex("\s*›\s*")

            ' At most 10 parts, with the search starting at the second character of the text.
            Dim ResultatGenre() = splitRegex.Split(newGenreAvecTirets, 10, 1) ' On limite à 10 résultats
            If ResultatGenre.Length > 0 Then
                ' Lower-case genre names recognised as-is; a breadcrumb level matching one of them
                ' wins.
                Dim listOfGenres = New List(Of String) From {"actu, politique et société", "art, musique et cinéma", "manga", "michelin", "cuisine et vins", "histoire", "sciences humaines", "bandes dessinées", "livres pour enfants", "romans et littérature", "romans policiers", "romans policiers et polars", "thrillers", "scolaire et parascolaire", "dictionnaires, langues et encyclopédies", "fantasy", "histoire de l'art", "informatique et internet", "guides de voyage", "tourisme et voyages", "religions et spiritualités", "sciences, techniques et médecine", "livres scolaires et parascolaires", "scolaire et parascolaire", "nature et animaux", "livres anglais et étrangers"}
                ' Levels that are never taken as a genre in the second pass: the publisher name
                ' and generic words.
                Dim listOfUselessWords = New List(Of String) From {LCase(editeur), "genres", "livres"}
                Dim indexFin As Integer
                ' Looks at no more than three levels, from the deepest (index 2) up to the top
                ' (index 0); with a one-level breadcrumb only index 0 is checked.
                indexFin = Math.Min(2, ResultatGenre.Length - 1)
                ' Boucle sur les 3 premiers éléments (levels 2 à 0) pour trouver un genre
                For indexGenre = indexFin To 0 Step -1
                    ResultatGenre(indexGenre) = Trim_complexe(ResultatGenre(indexGenre))
                    ' The level keeps its original capitalisation; only the comparison is in lower
                    ' case.
                    If listOfGenres.Contains(LCase(ResultatGenre(indexGenre))) Then
                        genre = ResultatGenre(indexGenre)
                        Exit For
                    End If
                Next
                ' Si aucune des tailles de chaînes n'est un genre alors on cherche la première de la liste qui est plus grande que 1 et qui n'est pas dans la liste des mots inutiles)
                If genre = "" Then
                    ' The first loop trimmed every level it visited, and without a match it
                    ' visited them all, so this pass sees trimmed text.
                    For indexGenre = indexFin To 0 Step -1
                        ' Takes the deepest level longer than one character that is neither the
                        ' publisher nor a generic word.
                        If ResultatGenre(indexGenre).length > 1 And not listOfUselessWords.Contains(LCase(ResultatGenre(indexGenre))) Then
                            genre = ResultatGenre(indexGenre)
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' Nettoyage du RESULTAT : Exemple après
        If genre.Length > 0 Then
            ' Maps breadcrumb labels to the names used in the genre list, matching any
            ' capitalisation.
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Romans policiers et polars", "Romans policiers", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Livres scolaires et parascolaires", "Scolaire et Parascolaire", RegexOptions.IgnoreCase)
            ' The ".*" also replaces everything after the label, so any subcategory text is
            ' dropped.
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Littérature française.*", "Romans et littérature", RegexOptions.IgnoreCase)


            ' These labels are navigation entries rather than genres and are blanked out; a genre
            ' made only of one of them becomes empty.
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Le Top Nouveautés Livres:", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Nos auteurs", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Livres de référence", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Nouveautés par rubriques", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Étiquettes, onglets séparateurs et tampons", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Custom Stores", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Auteurs de A à Z", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Les collections", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Séries Folio", "", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Rubriques associées", "", RegexOptions.IgnoreCase)
            ' Removes the ellipsis left by shortened breadcrumb labels.
            genre = genre.Replace("...", "")


            ' Second mapping pass; it runs after the blanking above, so it sees the already
            ' cleaned text.
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Michelin", "Guides de voyage", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Tous les âges", "Livres pour enfants", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Romans policiers et polars", "Romans policiers", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Livres scolaires et parascolaires", "Scolaire et Parascolaire", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Policier et Suspense", "Romans policiers", RegexOptions.IgnoreCase)
            genre = System.Text.RegularExpressions.Regex.Replace(genre, "Voyages thématiques", "Guides de voyage", RegexOptions.IgnoreCase)
            ' Replaces any text ending in "pour enfants", including what comes before it, with the
            ' single children's category.
            genre = System.Text.RegularExpressions.Regex.Replace(genre, ".*pour enfants", "Livres pour enfants", RegexOptions.IgnoreCase)
        End If
        ' Only genres of 1 to 69 characters are kept; anything longer is cleared, which also
        ' leaves the check box unticked.
        If (genre.Length > 0 And genre.Length < 70) Then
            genre = Mid(genre, 1, FrmIMPORT.txtgenre.MaxLength)
        Else
            genre = ""
        End If
        FrmIMPORT.txtgenre.Text = genre
        FrmIMPORT.CheckGenre.Checked = (genre <> "")

        '************************************************************************************************************************************

        '******************************************************************************************************************************
        'recuperation titre
        '**********************************************************************************************************************************
        CHAINE_DEBUT = "id=""productTitle"""
        ' Id markers are tried in order: quoted and unquoted forms, first for print then for ebook
        ' titles, and the last one tried stays as the marker when none matches.
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=productTitle"
        End If
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=""ebooksProductTitle"""
        End If
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=ebooksProductTitle"
        End If

        ' The upper-case closing tag is used when the page contains it anywhere.
        CHAINE_FIN = "</SPAN>"
        If Not p.Contains(CHAINE_FIN) Then
            CHAINE_FIN = "</span>"
        End If
        ' The text starts right after the id attribute, so the rest of the opening tag comes
        ' first, for example ` class="a-size-large">Title`.
        titre = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)
        If titre <> "" Then
            ' The "<x" prefix turns that left-over tag tail into a complete tag, so StripHTML
            ' removes it together with the other markup.
            titre = "<x" & titre ' (ajout x)
        End If
        If (Mid(titre, 1, 1) = ">") Then
            titre = Mid(titre, 2, titre.Length - 1)
        End If

        '*********************
        titre = StripHTML(titre)

        ' Fallback for older layouts; the lower-case marker keeps its two spaces after h1.
        If titre = "" Then
            CHAINE_DEBUT = "<h1  class=""parseasinTitle"">"
            CHAINE_FIN = "</h1>"
            If Not p.Contains(CHAINE_DEBUT) Then
                CHAINE_DEBUT = "<H1 class=""parseasinTitle"">"
                CHAINE_FIN = "</H1>"
            End If
            titre = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
        End If

        ' Last resort: the page's title element, with the site prefix removed.
        If titre = "" Then
            CHAINE_DEBUT = "<title>"
            CHAINE_FIN = "</title>"
            titre = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)
            ' Everything from "eBook:" on is cut, keeping only the text before it.
            If titre.Contains("eBook:") Then ' Virer le terme souvent présent devant le titre pour les Ebooks dans la balise <TITLE>
                i1 = InStr(titre, "eBook:")
                titre = Mid(titre, 1, i1 - 1)
            End If
            titre = titre.Replace("Amazon.fr -", "")
            '******************************************************************************************************************************
        End If
        ' Removes binding labels in both parenthesised and bracketed forms.
        titre = titre.Replace("(Broché)", "")
        titre = titre.Replace("(Poche)", "")
        titre = titre.Replace("(Reliure inconnue)", "")
        titre = titre.Replace("[Broché]", "")
        titre = titre.Replace("[Poche]", "")
        titre = titre.Replace("[Reliure inconnue]", "")
        titre = titre.Replace("[Format Kindle]", "")


        ' Line breaks are removed between the two trims, so Trim_complexe sees the title on one
        ' line.
        titre = Trim2(titre)
        titre = titre.Replace(vbCr, "")
        titre = titre.Replace(vbLf, "")

        titre = Trim_complexe(titre)
        titre = decode(titre)

        ' Truncation happens after decoding, so the limit counts decoded characters.
        titre = Mid(titre, 1, FrmIMPORT.TxtTitre.MaxLength)
        If titre <> "" Then
            FrmIMPORT.TxtTitre.Text = titre
        End If
        FrmIMPORT.CheckTitre.Checked = (titre <> "")
        '************************************************************************************************************************************


        '***********************************************************************************************
        'recuperation auteur amazon
        '***********************************************************************************************
        Tauteur = New String(20) {}
        ' Auteur starts empty; each fallback below runs only while it stays empty.
        Auteur = ""
        ff = ""

        ' A 500-character block at the back-link marker is removed from p, so author links there
        ' are not picked up; p stays shortened for the image, summary and price searches too.
        i1 = InStr(p, "breadcrumb-back-link")
        If i1 > 0 Then
            p = p.Remove(i1, 500)
        End If

        ' Set per name: true when the name's span text contains "auteur".
        Dim Contributeur As Boolean = False
        Dim RESULTAT As String
        ' RESULTAT is the not yet scanned part of the page; each pass cuts it after the tag it
        ' handled.
        RESULTAT = p

        ' Continues while an author class, with or without " notFaded", remains in the unscanned
        ' text.
        While Regex.IsMatch(RESULTAT, "class=""author( notFaded){0,1}""")
            ' Matches the whole opening tag holding that class; it needs a space after the class
            ' value, unlike the loop test.
            Dim R2 As Regex = New Regex("<[^<]* class=""author( notFaded){0,1}"" [^>]*>")
            CHAINE_DEBUT = R2.Match(RESULTAT).Groups(0).Value
            CHAINE_FIN = "</span>"
            ' If the loop test matched but no complete tag was found, the Else branch empties
            ' RESULTAT so the loop ends.
            If CHAINE_DEBUT.Length > 0 Then
                Dim nom As String
                ' Text between the author tag and the next closing span: the name followed by its
                ' role label.
                nom = ExtractEntreBalises(RESULTAT, CHAINE_DEBUT, CHAINE_FIN, True)
                ' Read before the parentheses are cut, since the role label is inside them.
                Contributeur = LCase(nom).Contains("auteur")
                ' Removes any text in braces.
                nom = Regex.Replace(nom, "({[^}]+})", "") ''' On retire tout ce qui est dans des médiaboîtes de texte (dom1)
                ' Si on supprime tout ce qui est dans des parenthèses on risque de supprimer des parties du prénom et du nom !
                nom = nom.Replace("(de)", "de")
                ' Everything from the first parenthesis on is cut, dropping the role label;
                ' "Victor Hugo (Auteur)" becomes "Victor Hugo".
                i1 = InStr(nom, "(")
                If i1 > 0 Then
                    nom = Mid(nom, 1, i1 - 1)
                End If

                ' Moves past this tag so the next pass finds the following author.
                RESULTAT = Mid(RESULTAT, InStr(RESULTAT, CHAINE_DEBUT) + CHAINE_DEBUT.Length)
                nom = Trim_complexe(nom)

                ' The first name found is always kept; later ones are appended only when labelled
                ' as author, so "Jean Dupont (Illustrations)" is left out.
                If Auteur = "" Then
                    Auteur = nom
                Else
                    If Contributeur Then
                        Auteur = Auteur + ", " + nom
                    End If
                End If
            Else
                ' The loop then ends.
                RESULTAT = ""
            End If
        End While
        ' Second method: the author-name column of a card layout, matched by its class.
        If Auteur = "" Then
            Dim R3 As Regex = New Regex("<[^<]*card_style_authorNameColumn__1YFry"">")
            CHAINE_DEBUT = R3.Match(p).Groups(0).Value
            CHAINE_FIN = "</div>"
            Auteur = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            ' A result over 150 characters is treated as a wrong match and discarded.
            If Auteur.Length > 150 Then
                Auteur = ""
            End If
        End If

        If Auteur = "" Then

            ' Third method: author search links, in lower or upper case, each ending at the next
            ' encoded ampersand.
            CHAINE_DEBUT = "field-author="

            If Not p.Contains(CHAINE_DEBUT) Then
                CHAINE_DEBUT = UCase(CHAINE_DEBUT)
            End If

            CHAINE_FIN = "&amp;"

            If Not p.Contains(CHAINE_FIN) Then
                CHAINE_FIN = UCase(CHAINE_FIN)
            End If

            '''On récupère le nombre d'occurences de CHAINE_DEBUT
            Dim i_CHAINE_DEBUT As Integer = CInt(CharCount(p, CHAINE_DEBUT, False))
            ' CharCount counts the start-marker occurrences in p before the scan.
            Dim i_CHAINE_FIN As Integer
            Dim Occur As Integer
            Dim start As Integer
            Dim AuteurDejaAjoute As Boolean = False ' Permet de savoir si un auteur a déjà été ajouté à la liste

            ' Any error in this scan is ignored and Auteur keeps whatever it held at that point.
            Try
                If i_CHAINE_DEBUT > 0 Then
                    ' Capped at 20 to fit the slots of Tauteur.
                    If i_CHAINE_DEBUT > 20 Then
                        i_CHAINE_DEBUT = 20
                    End If

                    For Occur = 1 To i_CHAINE_DEBUT ' Pour chaque occurence de CHAINE_DEBUT
                        ' Start of the name: just after the Occur-th occurrence of the marker.
                        start = CInt(PositionOccurence(p, CHAINE_DEBUT, Occur) + CHAINE_DEBUT.Length)
                        ' Searches for the end marker from the name's start, not from the start of
                        ' the page.
                        i_CHAINE_FIN = InStr(start, p, CHAINE_FIN)

                        ' Slots whose bounds fail this test stay Nothing.
                        If start > 0 And i_CHAINE_FIN > 0 And start < i_CHAINE_FIN Then
                            'On récupère l'auteur TMP     
                            cc = Mid(p, start, i_CHAINE_FIN - start)
                            ' The name is taken from start up to the end marker, then
                            ' entity-decoded and trimmed.
                            cc = replace_html_entities(cc)

                            cc = Trim_complexe(cc)

                            ' A ">" means the span ran into markup, so the slot is left empty
                            ' rather than kept.
                            If cc.Contains(">") Then ' pour ne pas garder les informations avant le nom de l'auteur
                                cc = ""
                            End If
                            ' Search-link names encode spaces as "+", which is turned back into a
                            ' space.
                            Tauteur(Occur) = DecodeString(cc)
                            Tauteur(Occur) = Tauteur(Occur).Replace("+", " ") ' Pour s'assurer que les + sont remplacés par des espaces
                        End If
                    Next

                    'Création d'un String contenant chaque auteur séparé par une virgule
                    Auteur = Tauteur(1)

                    ' Joins the slots with ", ", skipping a name already seen earlier in any
                    ' capitalisation: "Hugo", "hugo", "Dupont" give "Hugo, Dupont".
                    For s1 = 2 To i_CHAINE_DEBUT
                        For s2 = 1 To s1 - 1
                            ' Compares with every earlier slot, including empty ones.
                            If LCase(Tauteur(s2)) = LCase(Tauteur(s1)) Then
                                AuteurDejaAjoute = True
                            End If
                        Next

                        ' Empty slots are not appended.
                        If AuteurDejaAjoute = False Then
                            If Tauteur(s1) <> "" Then
                                Auteur = Auteur + ", " + Tauteur(s1)
                            End If
                        End If

                        ' Reset for the next slot.
                        AuteurDejaAjoute = False
                    Next
                    ' If the decoded text still contains a percent sign followed by two upper-case
                    ' hex digits, the undecoded text is URL-decoded instead.
                    Dim chaineDecodee As String = DecodeString(Auteur)
                    If (chaineDecodee Like "*%[0-9A-F][0-9A-F]*") Then
                        Auteur = System.Net.WebUtility.UrlDecode(Auteur)
                    Else
                        Auteur = chaineDecodee
                    End If
                End If

                ' An empty first slot leaves a leading comma, which is dropped here.
                If Mid(Auteur, 1, 1) = "," Then
                    Auteur = Mid(Auteur, 2, Auteur.Length)

                End If
                Auteur = Trim_complexe(Auteur)

            Catch ex As Exception
            End Try
        End If
        ' Last method: the first author search link only, decoded the same way.
        If Auteur = "" Then
            CHAINE_DEBUT = "field-author="
            CHAINE_FIN = "&amp;"
            Auteur = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            Auteur = replace_html_entities(Auteur)
            Auteur = DecodeString(Auteur)
        End If
        ' Applied to every method's result, not only to the search-link ones.
        Auteur = Auteur.Replace("+", " ")
        Auteur = decode(Auteur)
        If Auteur <> "" Then
            ' Cut to the box's MaxLength only when a name was found.
            Auteur = Mid(Auteur, 1, FrmIMPORT.TxtAuteur.MaxLength)
            FrmIMPORT.TxtAuteur.Text = Auteur
        End If
        FrmIMPORT.CheckAuteur.Checked = (Auteur <> "")

        '************************************************************************************************************************************************************************************************
        'recuperation URL image
        '************************************************************************************************************************************************************************************************
        'Image Livre
        FrmIMPORT.PictureBoxLivre.Image = Nothing

        ' Markers for the cover image element, tried in the same order as for the title.
        CHAINE_DEBUT = "id=""imgBlkFront"""
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=imgBlkFront"
        End If
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=""ebooksImgBlkFront"""
        End If
        If Not p.Contains(CHAINE_DEBUT) Then
            CHAINE_DEBUT = "id=ebooksImgBlkFront"
        End If
        ' Takes the rest of the element's opening tag, up to its first ">".
        CHAINE_FIN = ">"
        brute = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)

        ' First choice: the src attribute of that tag.
        CHAINE_DEBUT = "src="""
        CHAINE_FIN = """"
        image_URL = ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True)
        ' A value not starting with "http" is treated as unusable, and the URL is read from the
        ' dynamic-image attribute instead.
        If Mid(Trim(image_URL), 1, 4) <> "http" Then
            CHAINE_DEBUT = "data-a-dynamic-image"
            CHAINE_FIN = "}"
            ' That attribute lists URLs; the text up to the first closing brace is kept.
            image_URL = ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True)
            CHAINE_DEBUT = "https://"
            If Not image_URL.Contains(CHAINE_DEBUT) Then CHAINE_DEBUT = "http://"
            CHAINE_FIN = """"
            ' Takes the first URL with the scheme found, up to its closing quote.
            image_URL = ExtractEntreBalises(image_URL, CHAINE_DEBUT, CHAINE_FIN, True)
            ' The scheme marker is put back in front of the extracted remainder.
            image_URL = CHAINE_DEBUT & image_URL
        Else
            ' Image_URL OK
        End If

        '************************************
        ' Autres méthode si image_URL trop court
        '************************************
        If image_URL.Length < 20 Then
            ' Next method when the URL is shorter than 20 characters: the src set in an inline
            ' image script.
            CHAINE_DEBUT = "var i=new Image"
            CHAINE_FIN = "</script>"
            If Not p.Contains(CHAINE_FIN) Then
                CHAINE_FIN = UCase(CHAINE_FIN)
            End If
            brute = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            ' Accepts src with or without spaces around the equals sign.
            CHAINE_DEBUT = "src = """
            If Not brute.Contains(CHAINE_DEBUT) Then
                CHAINE_DEBUT = "src="""
            End If
            CHAINE_FIN = """"
            image_URL = ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, True)
            ' Mid reads the last three characters, so a URL ending in ".js" is rejected.
            If ((image_URL.Length > 3) AndAlso (Mid(image_URL, image_URL.Length - 2, 3) = ".js")) Then
                image_URL = "" ' Cas du livre Ariane
            End If
        End If

        ' Two further methods: the "large" entry of the colorImages script data, then the iUrl
        ' script variable.
        If image_URL.Length < 20 Then
            CHAINE_DEBUT = "var colorImages"
            CHAINE_FIN = "}"
            brute = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)
            ' The first "large" value after the colorImages declaration, up to its closing quote.
            CHAINE_DEBUT = "large"":"""
            CHAINE_FIN = """"
            image_URL = ExtractEntreBalises(brute, CHAINE_DEBUT, CHAINE_FIN, False)

            If image_URL.length < 20 Then
                CHAINE_DEBUT = "var iUrl = """
                CHAINE_FIN = """"
                image_URL = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)
            End If
        End If
        Dim motifSticker As String

        ' Thumbnail overlay suffix that is cut out of the image URL.
        motifSticker = "._BO2,204,203,200_PIsitb-sticker-arrow-click"
        If image_URL.Contains(motifSticker) Then
            i1 = InStr(image_URL, motifSticker)
            ' Covers the text from the suffix up to four characters before the end, so the last
            ' four (the extension) stay; "abc" + suffix + "_SX300_.jpg" becomes "abc.jpg".
            ff = Mid(image_URL, i1, image_URL.Length - i1 - 3)
            image_URL = image_URL.Replace(ff, "")
        End If
        ' ********************************** 
        If image_URL.Length > 5 Then
            ' The image is read from the network with this client and loaded into the picture box.
            Dim client As New WebClientTimeOut(9000)
            Dim rawlink As Stream

            Try
                rawlink = client.OpenRead(image_URL)
                FrmIMPORT.PictureBoxLivre.Image = Image.FromStream(rawlink)

                rawlink.Dispose()

            Catch ex As Exception
                ' One retry after a 200 ms pause, with TLS 1.2 set again; both failures and a
                ' successful retry are logged.
                Try
                    Accueil.EnvoyerPHP2("PB_image_amazon(1er_essai_import_par_navigateur)|ISBN:" + isbn13, ex.Message)
                    System.Threading.Thread.Sleep(200)

                    ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                    rawlink = client.OpenRead(image_URL)
                    FrmIMPORT.PictureBoxLivre.Image = Image.FromStream(rawlink)
                    rawlink.Dispose()
                    Accueil.EnvoyerPHP2("OK_image_amazon(2eme_essai)", "")
                Catch ex2 As Exception
                    FrmIMPORT.PictureBoxLivre.Image = Nothing
                    Accueil.EnvoyerPHP2("PB_image_amazon(1er_et_2eme_essai)", ex2.Message)
                End Try

            End Try
            ' Reached whether the download worked or not, since both errors are caught above.
            client.Dispose()
        End If

        ' The image check box depends only on whether a picture was loaded.
        FrmIMPORT.CheckImage.Checked = (FrmIMPORT.PictureBoxLivre.Image IsNot Nothing)

        '************************************************************************************************************************************************************************************************
        'récupération résumé
        '************************************************************************************************************************************************************************************************
        brute = ""

        ' Summary candidates from different page layouts; the longest one found is kept.
        Dim resume1, resume2, resume3 As String
        resume2 = ""
        resume1 = ""
        resume3 = ""
        ' The summary is limited to the MaxLength of the notes box on the main form.
        Dim i_max_resume As Integer = Accueil.NotesTextBox.MaxLength
        Dim rr As Regex
        'Cherche tous les elements <div id="bookDescription_feature_div" 
        rr = New Regex("<[^<]*div id=""bookDescription_feature_div""[^>]*>")
        ' The opening tag of the book description block, matched with its attributes.
        CHAINE_DEBUT = rr.Match(p).Groups(0).Value
        CHAINE_FIN = "</div>"
        If Not p.Contains(CHAINE_FIN) Then
            CHAINE_FIN = "</DIV>"
        End If
        ' First candidate: the book description block.
        resume1 = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)

        ' Second candidate: the tabbed overview block.
        rr = New Regex("<[^<]*esktopTabbedDescriptionOverviewContent_feature_div[^>]*>")
        CHAINE_DEBUT = rr.Match(p).Groups(0).Value
        CHAINE_FIN = "</div>"
        If Not p.Contains(CHAINE_FIN) Then
            CHAINE_FIN = "</DIV>"
        End If
        resume2 = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
        ' Keeps the longer of the first two candidates; on equal length the second is kept.
        If resume1.Length > resume2.Length Then
            brute = resume1
        Else
            brute = resume2
        End If
        ' Third method, only when both are empty; its use is logged with the ISBN.
        If brute.Length = 0 Then
            rr = New Regex("<[^<]*data-csa-c-content-id=""drengr_desktopTabbedDescriptionOverviewContent""[^>]*>")
            CHAINE_DEBUT = rr.Match(p).Groups(0).Value
            CHAINE_FIN = "</div>"
            If Not p.Contains(CHAINE_FIN) Then
                CHAINE_FIN = "</DIV>"
            End If
            brute = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            If brute.Length > 0 Then
                Accueil.EnvoyerPHP2("3emeMETHODE_RESUME", isbn13)
            End If
        End If
        ' Under 600 characters the back-cover text is also tried, with an entity-encoded heading
        ' first, and it replaces the current summary only if longer.
        If brute.Length < 600 Then
            ' Autre méthode pour IMPORT NAVIGATEUR AMZ p ex. Où est le GOOGLE?
            Dim resume4 As String = ""
            CHAINE_DEBUT = "Quatri&#232;me de couverture"
            If Not p.Contains(CHAINE_DEBUT) Then
                CHAINE_DEBUT = "Quatrième de couverture"
            End If
            CHAINE_FIN = "</div>"
            If Not p.Contains(CHAINE_FIN) Then
                CHAINE_FIN = "</DIV>"
            End If
            resume4 = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
            If resume4.Length > brute.Length Then
                brute = resume4
                Accueil.EnvoyerPHP2("5eme methode (QuatriemeDeCouverture):", isbn13)
            End If
        End If

        ' An empty summary is logged with the ISBN and URL; the description box then keeps its
        ' value from the reset at the start.
        If brute = "" Then
            Accueil.EnvoyerPHP2("RESUME_VIDE", isbn13 & "|" & url)
        End If
        Dim DECODESource As String
        If brute <> "" Then

            brute = Trim(brute)
            ' A leading "Amazon.fr" (9 characters) is dropped from the summary.
            If Mid(brute, 1, 9) = "Amazon.fr" Then
                brute = Trim(Mid(brute, 10, brute.Length))
            End If

            ' Same choice as for the authors: if percent-hex sequences remain after DecodeString,
            ' URL decoding is applied to the raw text.
            DECODESource = DecodeString(brute)
            If (DECODESource Like "*%[0-9A-F][0-9A-F]*") Then
                brute = System.Net.WebUtility.UrlDecode(brute)
            Else
                brute = DECODESource
            End If

            ' Comments and style blocks are removed before the remaining tags are stripped.
            brute = VirerCommentaire(brute)

            brute = VirerStyle(brute)
            'interpreter les balises et retirer les autres
            brute = StripHTML(brute)
            brute = decode(brute)
            brute = replace_html_entities(brute)

            r = ""
            If brute <> "" Then
                r = brute
            End If
            ' Line breaks are removed, so the summary ends up as a single line.
            r = r.Replace(vbLf, "")
            r = r.Replace(vbCr, "")
            r = Trim_complexe(r)
            r = r.Replace("Vos articles vus récemment et vos recommandations en vedette", "")

            ' Cut to four characters under the limit and " ..." added, so a maximum of 2000 gives
            ' 1996 characters plus the ellipsis, exactly 2000.
            If Len(r) > i_max_resume Then
                r = Mid(Trim(r), 1, i_max_resume - 4) + " ..."
            End If

            '*************************************************************************************************************************************************************
            FrmIMPORT.txtdescription.Text = r
            '**************************************************************************************************************************************************************
            FrmIMPORT.CheckResume.Checked = (r <> "")
        End If
        '************************************************************************************************************************************************************************************************
        'récupération prix
        '************************************************************************************************************************************************************************************************

        Dim rp As Regex
        ' Price span matched by its classes; its text is read up to the closing span.
        rp = New Regex("<[^<]*a-size-base a-color-price[^>]*>")
        CHAINE_DEBUT = rp.Match(p).Groups(0).Value
        CHAINE_FIN = "</span>"
        If Not p.Contains(CHAINE_FIN) Then
            CHAINE_FIN = "</SPAN>"
        End If
        prix = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, False)
        ' Val stops at the first non-numeric character, so an empty or text-only result gives 0
        ' and triggers the fallback.
        prix = Trim_complexe(formate_prix(prix))
        ' Val("12,50") is 12, so a decimal comma does not trigger the fallback.
        If Val(prix) = 0 Then 'Autre méthode si la méthode principale a échoué
            CHAINE_DEBUT = "<span class=""a-color-base"">"
            If Not p.Contains(CHAINE_DEBUT) Then
                CHAINE_DEBUT = "<SPAN class=""a-color-base"">"
            End If
            CHAINE_FIN = "</span>"
            If Not p.Contains(CHAINE_FIN) Then
                CHAINE_FIN = "</SPAN>"
            End If
            ' Fallback: the first span with the plain base colour class.
            prix = ExtractEntreBalises(p, CHAINE_DEBUT, CHAINE_FIN, True)
        End If
        ' Keeps digits and commas, so "12,50 €" becomes "12,50".
        prix = SupprimerCaracteresNonChiffresOuVirgule(prix)


        ' The price box and its check box are always overwritten, even with an empty value.
        prix = Mid(prix, 1, FrmIMPORT.TextPrix.MaxLength)
        FrmIMPORT.TextPrix.Text = prix
        FrmIMPORT.CheckPrix.Checked = (prix <> "")

        '************************************************************************************************************************************************************************************************
        'recuperation URL saisie manuelle
        '************************************************************************************************************************************************************************************************
        If url.Length <= FrmIMPORT.TextURL.MaxLength Then
            ' A URL longer than the box's MaxLength leaves the URL field and its check box
            ' untouched.
            FrmIMPORT.TextURL.Text = url
            FrmIMPORT.CheckLien.Checked = (url <> "")
        End If
        '************************************************************************************************************************************************************************************************
        GroupBox1.Visible = False
        ' Shown modally, so this method returns only after the import dialog is closed.
        FrmIMPORT.ShowDialog()

        '************************************************************************************************************************************************************************************************

    End Sub
#End Region

End Class
