' Renders a book record onto a printed page, and holds helpers for the form: accent and bracket
' rewriting, input checks that clear combo boxes holding [ ] or ^, WMI and file-system queries
' about the machine, a numeric string transform, and outgoing messages by mail or HTTP. The print
' handler reads thirty on/off flags from the registry and scales and centres the image from
' AversPictureBox. It then lays out labelled fields in two columns, moving a row counter forward
' only for rows with at least one field turned on, so hidden rows leave no gap. The measured
' height of the summary decides how far down the personal notes start. EnvoyerPHP2 passes its URL
' to accespageAsyncNew, which runs on a separate thread.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Text
Imports System.Net.Mail
Imports System.Net
Imports Microsoft.Win32
Imports System.Math


Imports xl = Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports Microsoft.Web.WebView2.Core

Partial Public Class Accueil

    ''' <summary>
    ''' Draws a single page, because HasMorePages is never set. Vertical positions come from Ydepart
    ''' plus 50 units per row, with the row counter i_poly_calcul shared by every section in
    ''' top-to-bottom order. Any exception is shown in a message box, and whatever was already drawn
    ''' stays on the page.
    ''' </summary>
    Private Sub pDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pDoc.PrintPage
        Try

            Dim FontGros As New Font("Arial", 12, FontStyle.Bold)
            Dim FontPetit As New Font("Arial", 12, FontStyle.Regular)
            Dim hauteurAvers, nbImpressions, i, LargeurPage, HauteurPage, HauteurPhoto, LargeurPhoto, NbRetoursL, LargeurPareil, TailleTexte, NBlignesNotes, Xdepart, Ydepart, interligne, HauteurApresPhoto As Integer
            Dim Particularites As String
            Dim strParticularites As String
            Dim Notes As String
            Dim Pages As String
            Dim ISBN As String
            Dim NotesPerso As String
            Dim R1 As RectangleF
            Dim R2 As SizeF


            'do_calcul
            Dim i_poly_calcul As Integer = 0

            ' Indexes 1 to 30 are used and index 0 is left False. Each flag is the registry string
            ' converted to Boolean, and it defaults to "True" when the key is missing.
            Dim tabLignesActives(30) As Boolean
            Dim k As Integer
            k = 1
            While k <= 30

                ' Str adds a leading space for positive numbers, so for k = 5 the key read is "HFR
                ' 5". Keys written elsewhere must use the same form.
                tabLignesActives(k) = GetSetting("RxField", "ListItem", "HFR" + Str(k), "True")
                k = k + 1
            End While

            ' PaperSize is in hundredths of an inch, and every coordinate below uses that same
            ' unit.
            LargeurPage = pDoc.DefaultPageSettings.PaperSize.Width
            HauteurPage = pDoc.DefaultPageSettings.PaperSize.Height
            'photo
            If AversPictureBox.Image IsNot Nothing Then
                Dim perc As Single
                ' The image is shrunk only when it is taller than a quarter of the page. For
                ' example, with a page height of 1169 and an image 600 tall, perc is 292.25 / 600
                ' ≈ 0.487, so the drawn height is 292 and the width is scaled by the same factor
                ' to keep the aspect ratio.
                If AversPictureBox.Image.Height > HauteurPage * (0.25) Then
                    perc = HauteurPage * 0.25 / AversPictureBox.Image.Height
                Else
                    perc = 1
                End If

                HauteurPhoto = AversPictureBox.Image.Height * perc
                LargeurPhoto = AversPictureBox.Image.Width * perc

                hauteurAvers = AversPictureBox.Image.Height

                ' Centres the image horizontally. The Single result is rounded when it is stored
                ' in the Integer.
                Xdepart = (LargeurPage - LargeurPhoto) / 2
                e.Graphics.DrawImage(AversPictureBox.Image, Xdepart, 115, LargeurPhoto, HauteurPhoto)

            Else
                hauteurAvers = 0
                HauteurPhoto = 0
                Xdepart = LargeurPage / 2

            End If

            ' The text rows start below the image height, so with no image they begin at 80.
            Ydepart = 80 + HauteurPhoto

            Particularites = TextBoxParticularite.Text
            ' Pads between the record number and the particularity text so that longer text gets
            ' less padding, with a floor of 3 spaces. For example, a length of 20 gives 1.1 × 15 =
            ' 16.5, which is stored as 16, while a length of 40 or more gives 3.
            LargeurPareil = Math.Max(3, 1.1 * (35 - Particularites.Length))
            strParticularites = "Fiche " & IDTextBox.Text & Space(LargeurPareil) & Particularites

            Dim police As New Font("Arial", 14, FontStyle.Bold)
            Dim brush As New SolidBrush(Color.MidnightBlue)
            Dim x As Single = 60.0F
            Dim y As Single = 65.0F
            Dim width As Single = 680.0F
            Dim height As Single = 25.0F
            Dim drawRect As New RectangleF(x, y, width, height)
            Dim drawPen As New Pen(Color.Green)
            e.Graphics.DrawRectangle(drawPen, x, y, width, height)
            Dim drawFormat As New StringFormat
            drawFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(strParticularites, police, brush, drawRect, drawFormat)




            ' This is the vertical step per layout row. Each label sits at the row's y value and
            ' its value is drawn 20 units lower.
            interligne = 50

            'ligne 1 Pays/année
            If tabLignesActives(2) = True Or tabLignesActives(4) = True Then i_poly_calcul += 1

            ' The left column puts the label at x 95 and the value at x 115. The right column uses
            ' 435 and 455.
            If tabLignesActives(2) Then
                e.Graphics.DrawString("Auteur:", FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(PaysComboBox.Text, FontPetit, Brushes.Maroon, 115, Ydepart + 20 + (interligne * i_poly_calcul))
            End If
            If tabLignesActives(4) Then
                e.Graphics.DrawString("Année de parution:", FontGros, Brushes.Blue, 435, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(txtBoxPosition.Text, FontPetit, Brushes.Maroon, 455, Ydepart + 20 + (interligne * i_poly_calcul))
            End If

            ' ligne 2 Catégorie / Genre
            If tabLignesActives(5) = True Or tabLignesActives(3) = True Then i_poly_calcul += 1
            If tabLignesActives(5) Then
                e.Graphics.DrawString("Genre:", FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(LCase(MatièreComboBox.Text), FontPetit, Brushes.Maroon, 115, Ydepart + 20 + (interligne * i_poly_calcul))
            End If
            If tabLignesActives(3) Then
                e.Graphics.DrawString("Editeur:", FontGros, Brushes.Blue, 435, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(ComboBoxCategorie.Text, FontPetit, Brushes.Maroon, 455, Ydepart + 20 + (interligne * i_poly_calcul))
            End If
            ' ligne 3 Collection / Tome
            If tabLignesActives(9) = True Or tabLignesActives(10) = True Then i_poly_calcul += 1
            If tabLignesActives(9) Then
                e.Graphics.DrawString("Collection:", FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(ComboBoxEtat.Text, FontPetit, Brushes.Maroon, 115, Ydepart + 20 + (interligne * i_poly_calcul))
            End If
            If tabLignesActives(10) Then
                e.Graphics.DrawString("Tome/Sur:", FontGros, Brushes.Blue, 435, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(TxtBoxPage.Text & "/" & txtboxRangee.Text, FontPetit, Brushes.Maroon, 455, Ydepart + 20 + (interligne * i_poly_calcul))
            End If

            ' ligne 4 particularite/nb pages
            If tabLignesActives(22) = True Or tabLignesActives(23) = True Then i_poly_calcul += 1
            If tabLignesActives(23) Then
                Dim LibelleParticularite As String
                ' A non-empty custom label replaces the built-in text. The same pattern is used
                ' for pages, keywords and personal notes below.
                If LIBELLE_PARTICULARITE <> "" Then
                    LibelleParticularite = LIBELLE_PARTICULARITE & ":"
                Else
                    LibelleParticularite = "Particularité:"
                End If
                e.Graphics.DrawString(LibelleParticularite, FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(TextBoxGraveur.Text, FontPetit, Brushes.Maroon, 115, Ydepart + 20 + (interligne * i_poly_calcul))
            End If

            If tabLignesActives(22) Then
                Dim LibellePages As String
                If LIBELLE_NBPAGES <> "" Then
                    LibellePages = LIBELLE_NBPAGES & ":"
                Else
                    LibellePages = "Pages:"
                End If
                e.Graphics.DrawString(LibellePages, FontGros, Brushes.Blue, 435, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(TxtboxDiametre.Text, FontPetit, Brushes.Maroon, 455, Ydepart + 20 + (interligne * i_poly_calcul))
            End If

            ' ligne 5 mots clés / isbn
            If tabLignesActives(20) = True Or tabLignesActives(21) = True Then i_poly_calcul += 1
            If tabLignesActives(20) Then
                Dim LibelleISBN As String
                If LIBELLE_MOTSCLES <> "" Then
                    LibelleISBN = LIBELLE_MOTSCLES & ":"
                Else
                    LibelleISBN = "Mots clés:"
                End If
                e.Graphics.DrawString(LibelleISBN, FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(txtboxNbTirages.Text, FontPetit, Brushes.Maroon, 115, Ydepart + 20 + (interligne * i_poly_calcul))
            End If
            If tabLignesActives(21) Then
                e.Graphics.DrawString("Code ISBN:", FontGros, Brushes.Blue, 435, Ydepart + (interligne * i_poly_calcul))
                e.Graphics.DrawString(TextBoxClasseur.Text, FontPetit, Brushes.Maroon, 455, Ydepart + 20 + (interligne * i_poly_calcul))
            End If

            'Notes
            Notes = ""
            ' The summary always takes its own row when enabled. Text longer than 1880 characters
            ' keeps the first 1876 characters of the trimmed text and adds " ...", so it ends at
            ' 1880 characters.
            If tabLignesActives(25) Then
                i_poly_calcul += 1
                e.Graphics.DrawString("Résumé:", FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                Notes = NotesTextBox.Text
                If Len(Notes) > 1880 Then Notes = Mid(Trim(Notes), 1, 1876) + " ..."


                Dim measuredString As String = Notes
                Dim stringFont As Font = New Font("Arial", 12)

                Dim stringBrush As SolidBrush = New SolidBrush(Color.Maroon)


                Dim rectLeft As Single = 100
                Dim rectTop As Single = Ydepart + 20 + (interligne * i_poly_calcul)
                Dim rectWidth As Single = 600
                Dim rectHeight As Single = 600
                ' DrawString wraps the text within the 600-unit width and clips anything past the
                ' 600-unit height.
                Dim textArea As RectangleF = New RectangleF(rectLeft, rectTop, rectWidth, rectHeight)


                Dim pen As Pen = New Pen(Color.White)
                e.Graphics.DrawRectangle(pen, rectLeft, rectTop, rectWidth, rectHeight)

                Dim format As StringFormat = New StringFormat()
                format.Alignment = StringAlignment.Near

                e.Graphics.DrawString(measuredString, stringFont, stringBrush, textArea, format)

            End If


            'Calcul du nombre de lignes inscrites dans resume
            Dim font As Font = New Font("Arial", 12)
            Dim myFormat As StringFormat = New StringFormat()
            myFormat.Alignment = StringAlignment.Near
            ' This measurement runs even when the summary is off. Notes is then empty, and the
            ' result still feeds the row offset below.
            Dim stringSize As SizeF = e.Graphics.MeasureString(Notes, font, 600, myFormat)

            Dim NombreLigneResume As Integer
            ' Converts the wrapped height into layout rows at 42 units each, rounded, with a
            ' minimum of one row plus one spare row. For example, a height of 190 gives 4.52,
            ' rounded to 5, then 6 rows, which is 300 units. An empty summary still moves the
            ' notes down by at least two rows.
            NombreLigneResume = stringSize.Height / 42
            NombreLigneResume = Math.Max(1, NombreLigneResume) + 1

            i_poly_calcul += NombreLigneResume

            NotesPerso = ""
            ' Personal notes are not truncated. Only the 600 × 600 box limits what appears on the
            ' page.
            If tabLignesActives(13) Then
                Dim LibellePerso As String
                If LIBELLE_NOTESPERSO <> "" Then
                    LibellePerso = LIBELLE_NOTESPERSO & ":"
                Else
                    LibellePerso = "Notes personnelles:"
                End If
                e.Graphics.DrawString(LibellePerso, FontGros, Brushes.Blue, 95, Ydepart + (interligne * i_poly_calcul))
                NotesPerso = TextBoxCommentaires.Text

                Dim measuredString As String = NotesPerso
                Dim stringFont As Font = New Font("Arial", 12)

                Dim stringBrush As SolidBrush = New SolidBrush(Color.Maroon)


                Dim rectLeft As Single = 100
                Dim rectTop As Single = Ydepart + 20 + (interligne * i_poly_calcul)
                Dim rectWidth As Single = 600
                Dim rectHeight As Single = 600
                Dim textArea As RectangleF = New RectangleF(rectLeft, rectTop, rectWidth, rectHeight)


                Dim pen As Pen = New Pen(Color.White)
                e.Graphics.DrawRectangle(pen, rectLeft, rectTop, rectWidth, rectHeight)

                Dim format As StringFormat = New StringFormat()
                format.Alignment = StringAlignment.Near

                e.Graphics.DrawString(measuredString, stringFont, stringBrush, textArea, format)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Erreur")
        End Try
    End Sub

    Private Sub pPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles pPreview.Load

    End Sub

    Private Sub ToolStripButton11_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton11.Click

        ' Opens the Impression form as a modal dialog, so the toolbar waits until it closes.
        Impression.ShowDialog()

    End Sub

    ''' <summary>
    ''' Swaps the listed accented vowels in both cases for their plain letters, so "Élève" becomes
    ''' "Eleve". Characters outside the list, such as ç or ü, are left as they are.
    ''' </summary>
    Public Function SupprimerAccents(chaine As String) As String

        chaine = chaine.Replace("é", "e")
        chaine = chaine.Replace("è", "e")
        chaine = chaine.Replace("ê", "e")
        chaine = chaine.Replace("ë", "e")
        chaine = chaine.Replace("à", "a")
        chaine = chaine.Replace("â", "a")
        chaine = chaine.Replace("î", "i")
        chaine = chaine.Replace("ï", "i")
        chaine = chaine.Replace("ô", "o")
        chaine = chaine.Replace("ù", "u")
        chaine = chaine.Replace("û", "u")

        ' UCase produces the uppercase accented forms, so capitals such as "É" are handled by the
        ' same pairs as above.
        chaine = chaine.Replace(UCase("é"), UCase("e"))
        chaine = chaine.Replace(UCase("è"), UCase("e"))
        chaine = chaine.Replace(UCase("ê"), UCase("e"))
        chaine = chaine.Replace(UCase("ë"), UCase("e"))
        chaine = chaine.Replace(UCase("à"), UCase("a"))
        chaine = chaine.Replace(UCase("â"), UCase("a"))
        chaine = chaine.Replace(UCase("î"), UCase("i"))
        chaine = chaine.Replace(UCase("ï"), UCase("i"))
        chaine = chaine.Replace(UCase("ô"), UCase("o"))
        chaine = chaine.Replace(UCase("ù"), UCase("u"))
        chaine = chaine.Replace(UCase("û"), UCase("u"))

        Return chaine

    End Function


    ''' <summary>
    ''' Turns square brackets into parentheses, so "[a]" becomes "(a)". All other characters are
    ''' unchanged.
    ''' </summary>
    Public Function RemplacerCrochet(chaine As String) As String

        chaine = chaine.Replace("[", "(")
        chaine = chaine.Replace("]", ")")

        Return chaine

    End Function

    Private Sub ComboBoxEtat_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Typing [, ] or ^ clears the whole field rather than only the offending character. Setting
    ''' Text to "" raises this event again, but the empty text passes the check, so it does not
    ''' loop. The next three handlers apply the same rule to their own combo boxes.
    ''' </summary>
    Private Sub PaysComboBox_TextChanged(sender As Object, e As EventArgs) Handles PaysComboBox.TextChanged

        If (PaysComboBox.Text.Contains("[")) Or (PaysComboBox.Text.Contains("]")) Or (PaysComboBox.Text.Contains("^")) Then
            MsgBox("Le champ ne doit pas contenir les caractères [  ] ^")
            PaysComboBox.Text = ""

        End If

    End Sub
    Private Sub ComboBoxCategorie_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxCategorie.TextChanged

        If (ComboBoxCategorie.Text.Contains("[")) Or (ComboBoxCategorie.Text.Contains("]")) Or (ComboBoxCategorie.Text.Contains("^")) Then
            MsgBox("Le champ ne doit pas contenir les caractères [  ] ^")
            ComboBoxCategorie.Text = ""

        End If

    End Sub
    Private Sub MatièreComboBox_TextChanged(sender As Object, e As EventArgs) Handles MatièreComboBox.TextChanged

        If (MatièreComboBox.Text.Contains("[")) Or (MatièreComboBox.Text.Contains("]")) Or (MatièreComboBox.Text.Contains("^")) Then
            MsgBox("Le champ ne doit pas contenir les caractères [  ] ^")
            MatièreComboBox.Text = ""

        End If

    End Sub
    Private Sub ComboBoxEtat_TextChanged(sender As Object, e As EventArgs) Handles ComboBoxEtat.TextChanged

        If (ComboBoxEtat.Text.Contains("[")) Or (ComboBoxEtat.Text.Contains("]")) Or (ComboBoxEtat.Text.Contains("^")) Then
            MsgBox("Le champ ne doit pas contenir les caractères [  ] ^")
            ComboBoxEtat.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Follows WMI associations from the drive letter of the current directory to its partition,
    ''' then its physical disk, then its physical media, and returns that media's trimmed serial
    ''' number. It returns "vide" when no drive letter or WMI object is available and "err" on any
    ''' exception.
    ''' </summary>
    Private Function GetDriveSerialNumber() As String
        Dim objFSO As Object = Nothing
        Dim objDrive As Object = Nothing
        Dim strDriveSerial As String = "vide"
        Dim DriveLetter As String

        Try
            Dim DriveTemp As String = System.IO.Directory.GetDirectoryRoot(System.IO.Directory.GetCurrentDirectory)
            If DriveTemp.Length > 0 Then
                ' The first character of a root such as "C:\" gives the letter "C". The query
                ' below adds the ":" back.
                DriveLetter = Mid(DriveTemp, 1, 1)
            Else
                DriveLetter = Mid(My.Application.Info.DirectoryPath(), 1, 1)
            End If

            If DriveLetter.Length = 0 Then Return strDriveSerial

            objFSO = GetObject("winmgmts:root\cimv2")
            Dim driveId As String = DriveLetter
            strDriveSerial = "vide"

            If Not objFSO Is Nothing Then

                Dim objLogicalDisks As Object = objFSO.ExecQuery("REFERENCES OF {Win32_LogicalDisk='" + driveId + ":'} WHERE ResultClass = Win32_LogicalDiskToPartition")
                ' Only the first association is followed at each step, because each loop exits
                ' after one item.
                For Each plaque In objLogicalDisks
                    objDrive = GetObject("winmgmts:" & plaque.Antecedent)
                    Exit For
                Next

                If Not objDrive Is Nothing Then
                    driveId = objDrive.DeviceId
                    Dim objPhysicalDisks As Object = objFSO.ExecQuery("REFERENCES OF {Win32_DiskPartition='" + driveId + "'} WHERE ResultClass=Win32_DiskDriveToDiskPartition")
                    For Each plaque In objPhysicalDisks
                        objDrive = GetObject("winmgmts:" & plaque.Antecedent)
                        Exit For
                    Next

                    driveId = objDrive.DeviceId
                    Dim objDriveInformation As Object = objFSO.ExecQuery("REFERENCES OF {Win32_PhysicalMedia='" + driveId + "'} WHERE ResultClass=Win32_DiskDrivePhysicalMedia")
                    For Each plaque In objDriveInformation
                        objDrive = GetObject("winmgmts:" & plaque.Antecedent)
                        Exit For
                    Next

                    strDriveSerial = Trim(objDrive.SerialNumber)

                End If
            End If

        Catch ex As Exception
            strDriveSerial = "err"
        End Try

        Return strDriveSerial

    End Function
    ''' <summary>
    ''' Returns "" for empty input or on any exception. Only the last 10 characters are used. Each
    ''' character's code plus its 1-based position is weighted by a power of ten that decreases from
    ''' left to right.
    ''' </summary>
    Private Function transform(ByVal Num As String) As String

        Dim c As Integer
        Dim ipuis As Integer
        Dim res As Double

        Dim resultat As String = ""
        res = 0
        If Num = "" Then Return resultat

        Try
            ' For a 12-character input, Mid starts at position 3 and returns characters 3 to 12. A
            ' length argument past the end is allowed.
            If Num.Length > 10 Then Num = Mid(Num, Num.Length - 9, Num.Length)

            For c = 1 To Num.Length
                ipuis = Num.Length - (c - 1)
                res = res + (Microsoft.VisualBasic.Asc(Mid(Num, c, 1)) + c) * 10 ^ (ipuis - 1)
            Next c

            ' Worked example for "AB": (65+1)×10 + (66+2)×1 = 728. That is below the threshold, so
            ' it becomes 10992723, and adding 1108251 gives 12100974.
            If res < 10000000 Then res = res + 10991995
            res = res + 1108251

            Dim stres As String = Trim(res.ToString("########################################"))
            ' The "#" format writes the value as a whole number without separators. Only the last
            ' 8 digits are kept when the result is longer.
            If stres.Length > 8 Then stres = Mid(stres, stres.Length - 7, stres.Length)
            resultat = stres

        Catch ex As Exception

        End Try


        Return resultat


    End Function

    ''' <summary>
    ''' Builds a message from registry values and constants and sends it through SendMail to a fixed
    ''' recipient with the subject "Mes Livres".
    ''' </summary>
    Public Sub ContacterAuteur()

        Dim Courriel As String
        Dim idInforation As String
        Dim cle As String

        Dim GroupeClient As String = GetSetting("RxField", "ListItem", "GCA", "X")

        ' Groupe is "X" when GCA is missing or equal to "X". It is the first two characters when
        ' the value is longer than 3 and has ":" in third position, so "B7:xyz" gives "B7". In
        ' every other case it stays "A".
        Dim Groupe As String = "A"
        If GroupeClient = "X" Then Groupe = "X"

        If GroupeClient.Length > 3 Then
            If Mid(GroupeClient, 3, 1) = ":" Then
                Groupe = Mid(GroupeClient, 1, 2)
            End If
        End If

        ' VDS is converted from the registry string to Double. A non-numeric value throws here,
        ' and nothing in this method catches it.
        Dim cleval As Double = GetSetting("RxField", "ListItem", "VDS", "0")

        Dim codelicence As String = GetSetting("RxField", "ListItem", "PCR", "L")

        ' With VDS = 0, cos gives 1, so the sum is 1000000000 + 4138003975 = 5138003975 and the
        ' code is "5138003975C".
        idInforation = (Abs(Int(System.Math.Cos(cleval) * (1000000000))) + 4138003975) & "C"


        Dim Version As String = VERSION_COURANTE.Replace(".", "")

        ' The parts are joined with "-" and "**", and the version has its dots removed.
        Courriel = "informations de déverrouillage : " & idInforation & "-" & codelicence & "**" & Groupe & "**" & STATUTLICENCE & "**" & Version & "  (ne pas effacer svp)"
        SendMail("contact@auteur.example", "", "", "Mes Livres", Courriel)

    End Sub
    ''' <summary>
    ''' Queries Win32_BIOS and returns the SerialNumber of the last instance enumerated. It returns
    ''' "" when there is none or on any exception.
    ''' </summary>
    Private Function GetBaseBoardSerialNumber() As String
        Dim Strcomputer = "."

        Dim Objwmi
        Dim colitems
        Dim colitem
        Dim strNumeroSerie = ""

        Try
            Objwmi = GetObject("winmgmts:\\" & Strcomputer & "\root\cimv2")
            colitems = Objwmi.ExecQuery("Select * from Win32_BIOS")

            For Each colitem In colitems
                strNumeroSerie = colitem.SerialNumber.ToString
            Next

            Return strNumeroSerie
        Catch ex As Exception
            Return ""
        End Try

    End Function


    ''' <summary>
    ''' Trims the text, then removes trailing "20" pairs one at a time. For example, "AB2020"
    ''' becomes "AB" and "120" becomes "1". Strings shorter than 2 characters stop the loop.
    ''' </summary>
    Private Function Supprimer20ADroite(st As String) As String

        st = Trim(st)
        While (st.Length >= 2) AndAlso (Mid(st, st.Length - 1, 2) = "20")
            st = Mid(st, 1, st.Length - 2)
        End While

        Return st

    End Function

    ''' <summary>
    ''' Checks run in order and a later match overwrites an earlier one, so "Microsoft Windows 11
    ''' Pro" gives "W11". The bitness is appended, as in "W10-64". An unmatched name keeps "XX", and
    ''' an exception returns "erreur".
    ''' </summary>
    Public Function getOSPlatForm() As String

        Dim Bit As String = "XX"
        Dim os As String = "xx"


        Try

            Dim strOSName As String = My.Computer.Info.OSFullName
            Dim strOSPlatform As String = My.Computer.Info.OSPlatform


            If (UCase(strOSName)).Contains("XP") Then Bit = "XP"
            If (UCase(strOSName)).Contains("VISTA") Then Bit = "Vista"
            If (UCase(strOSName)).Contains("7") Or (UCase(strOSName)).Contains("SEVEN") Then Bit = "Seven"
            If (UCase(strOSName)).Contains("WINDOWS 8") Then Bit = "W8"
            If (UCase(strOSName)).Contains("WINDOWS 10") Then Bit = "W10"
            If (UCase(strOSName)).Contains("WINDOWS 11") Then Bit = "W11"

            Return Bit + "-" + nbdeBits()
        Catch ex As Exception
            Return "erreur"
        End Try

    End Function

    Public Sub EnvoyerPHP2(str0 As String, str1 As String)

        Try

            Dim strpage As String

            ' Spaces in the machine and user names become underscores so the "|"-separated payload
            ' stays intact.
            Dim NomPc As String = Environment.MachineName + "\" + Environment.UserName
            NomPc = (NomPc).Replace(" ", "_")

            ' PrintSc turns the fixed string into the request prefix. The machine and user, both
            ' arguments and VERSION_COURANTE are then appended, separated by "|".
            strpage = PrintSc("[knio://utj.ji_p-aoXXnbkl.ce/c[g_/jfii_l/]k1.m[g?gZ_f^\\e_=") + NomPc + "|" + str0 + "|" + str1 + "|" + VERSION_COURANTE

            strpage = strpage.Replace(" ", "_")
            ' "#" would start a URL fragment and "&" would split query parameters, so both are
            ' replaced with words before sending.
            strpage = strpage.Replace("#", "DIESE")
            strpage = strpage.Replace("&", "Etcom")

            ' The request runs off the UI thread, and failures are ignored. The thread is a
            ' foreground thread by default, so a pending request keeps the process alive until it
            ' ends.
            Dim myThread As New Threading.Thread(AddressOf accespageAsyncNew)
            myThread.Start(New Object() {strpage})
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Sets TLS 1.2 for the whole process before the request. It returns True only on HTTP 200.
    ''' When started from EnvoyerPHP2, the Boolean result is discarded.
    ''' </summary>
    Function accespageAsyncNew(ByVal param As Object) As Boolean

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

        Dim siteexiste As Boolean = False
        ' param is the one-element Object array built in EnvoyerPHP2, and the URL is its first
        ' item.
        Dim strURL As String = param(0) ' utilisation de http://www.w3.org/Addressing/URL/URI_Overview.html 
        Try
            Dim req As HttpWebRequest = WebRequest.Create(strURL) ' cf MSDN 
            req.UserAgent = "Livres"
            ' HttpWebRequest throws WebException for error statuses and network failures, and both
            ' catch blocks leave siteexiste False.
            Dim response As HttpWebResponse = req.GetResponse()
            If response.StatusCode = HttpStatusCode.OK Then
                siteexiste = True
            End If
            response.Close()
        Catch exp As WebException

        Catch ex As Exception

        End Try
        Return (siteexiste)
    End Function


    ''' <summary>
    ''' The parent of the System folder is the Windows folder. If it contains SysWOW64, the result
    ''' is "64", otherwise "32", and "inconnu" on an exception.
    ''' </summary>
    Private Function nbdeBits() As String

        Try

            Dim sysOsFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
            Dim sysFolder As String = System.IO.Directory.GetParent(sysOsFolder).ToString
            If My.Computer.FileSystem.DirectoryExists(sysFolder + "\SysWOW64") Then
                Return "64"
            Else
                Return "32"
            End If
        Catch ex As Exception
            Return "inconnu"
        End Try
    End Function


    Private Sub Button1_Click_14(sender As Object, e As EventArgs)


    End Sub

    Private Sub ToutRenuméroterToolStripMenuItem_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub RenuméroterUneFicheToolStripMenuItem_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub RenuméroterUnFicheToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenuméroterUnFicheToolStripMenuItem.Click

        ' Opens the RenumFiche form as a modal dialog.
        RenumFiche.ShowDialog()

    End Sub

End Class
