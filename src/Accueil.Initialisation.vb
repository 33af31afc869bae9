' Prepares the Accueil window at startup and checks online for a newer release. init_accueil_load
' copies the template Access database into the user's local application data folder if it is
' missing, points every table adapter at that copy, and fills the dataset, retrying each fill
' once. It then reads display defaults from registry settings and scales the controls and the
' window to the primary screen. Finally it starts background threads for the version check and for
' Test_BlocageConnecteurs. The computed image size, the stored sizes in registry settings and the
' last screen metrics are linked, so init_accueil_load must run before centrer_image.
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading.Thread
Imports System.Threading
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Net
Imports System.IO.FileInfo
Imports System.Net.Security
Imports System.Net.ServicePointManager
Imports System.Security.Cryptography.X509Certificates
Imports System.Runtime.InteropServices


Partial Public Class Accueil


    Public Sub init_accueil_load()

        ' Until the PREMLANCV3.04 flag reads "Y", the stored image height and width (HI, LI) are
        ' deleted, so centrer_image falls back to sizes computed from the current layout.
        If GetSetting("RxField", "ListItem", "PREMLANCV3.04", "N") <> "Y" Then
            If GetSetting("RxField", "ListItem", "HI", "") <> "" Then DeleteSetting("RxField", "ListItem", "HI")
            If GetSetting("RxField", "ListItem", "LI", "") <> "" Then DeleteSetting("RxField", "ListItem", "LI")
        End If

        Dim chaine As String
        Dim di As DirectoryInfo

        chaine = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)

        If Not My.Computer.FileSystem.DirectoryExists(chaine & "\MesLivres\Data") Then
            di = New DirectoryInfo(chaine) : di.CreateSubdirectory("MesLivres\Data")
        End If

        ' The template is copied only when no database exists yet, with overwrite False, so an
        ' existing user database is never replaced by the one shipped beside the executable.
        If Not My.Computer.FileSystem.FileExists(chaine & "\MesLivres\Data\DataBooksDB.mdb") Then
            My.Computer.FileSystem.CopyFile(My.Application.Info.DirectoryPath & "\DataBooksDB.mdb", chaine & "\MesLivres\Data\DataBooksDB.mdb", False)
        End If

        Dim CheminBaseDeDonnees As String
        CheminBaseDeDonnees = System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\MesLivres\Data"

        ' Every adapter must get this connection string before its first Fill or MaxSeq call
        ' below, or it would open whatever connection it was built with.
        CNXSTRING = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CheminBaseDeDonnees & "\DataBooksDB.mdb"
        Me.MonnaieTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.PaysTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.CategorieTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.CouleurTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.EtatTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.MatièreTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.DevisesTableAdapter.Connection.ConnectionString = CNXSTRING
        Me.SequenceTableAdapter.Connection.ConnectionString = CNXSTRING

        If STATUTLICENCE <> 3 Then
            ' When STATUTLICENCE is not 3, the collection name defaults to a demo name. Either
            ' way, a name saved under NCC takes precedence.
            NOM_WELVIVIA_COURANTE = GetSetting("RxField", "ListItem", "NCC", "livres demo")
        Else
            NOM_WELVIVIA_COURANTE = GetSetting("RxField", "ListItem", "NCC", "Mes Livres")
        End If

        Dim Seq As String

        ' MaxSeq is tried twice. An empty result means the collection has no Sequence row yet, so
        ' one is created with 0. If the second attempt also throws, the user sees the message and
        ' the Secours dialog, and EnvoyerPHP2 receives a tag and the error text.
        Try
            Try
                Seq = Me.SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE).ToString
            Catch ex As Exception
                Seq = Me.SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE).ToString
            End Try
            If Seq = "" Then Me.SequenceTableAdapter.CreerNewCollection(0, NOM_WELVIVIA_COURANTE, "")
        Catch ex1 As Exception
            MsgBox(ex1.Message, MsgBoxStyle.Critical, "Erreur de fichiers")
            Secours.ShowDialog()
            EnvoyerPHP2("Pb_SequenceTableAdapter.MaxSeq", ex1.Message)
        End Try

        ' Each lookup table follows the same pattern: one retry on failure, then Secours plus a
        ' tagged EnvoyerPHP2 report. The adapter is disposed after filling, and the rows stay in
        ' MonnaieDBDataSet.
        Try
            Try
                Me.SequenceTableAdapter.Fill(Me.MonnaieDBDataSet.Sequence)
            Catch ex As Exception
                Me.SequenceTableAdapter.Fill(Me.MonnaieDBDataSet.Sequence)
            End Try
            Me.SequenceTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("Pb_SequenceTableAdapter.fill", ex.Message)
        End Try


        Try
            Try
                Me.EtatTableAdapter.Fill(Me.MonnaieDBDataSet.Etat)
            Catch ex As Exception
                Me.EtatTableAdapter.Fill(Me.MonnaieDBDataSet.Etat)
            End Try
            Me.EtatTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("EtatTableAdapter.Fill", ex.Message)
        End Try

        Try
            Try
                Me.CategorieTableAdapter.Fill(Me.MonnaieDBDataSet.Categorie)
            Catch ex As Exception
                Me.CategorieTableAdapter.Fill(Me.MonnaieDBDataSet.Categorie)
            End Try
            Me.CategorieTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("CategorieTableAdapter.Fill", ex.Message)
        End Try

        Try
            Try
                Me.DevisesTableAdapter.Fill(Me.MonnaieDBDataSet.Devises)
            Catch ex As Exception
                Me.DevisesTableAdapter.Fill(Me.MonnaieDBDataSet.Devises)
            End Try
            Me.DevisesTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("DevisesTableAdapter.Fill", ex.Message)
        End Try

        Try
            Try
                Me.MatièreTableAdapter.Fill(Me.MonnaieDBDataSet.Matière)
            Catch ex As Exception
                Me.MatièreTableAdapter.Fill(Me.MonnaieDBDataSet.Matière)
            End Try
            Me.MatièreTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("MatièreTableAdapter.Fill", ex.Message)
        End Try

        Try
            Try
                Me.PaysTableAdapter.Fill(Me.MonnaieDBDataSet.Pays)
            Catch ex As Exception
                Me.PaysTableAdapter.Fill(Me.MonnaieDBDataSet.Pays)
            End Try
            Me.PaysTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("Me.PaysTableAdapter.Fill", ex.Message)
        End Try


        Try
            Try
                Me.CouleurTableAdapter.Fill(Me.MonnaieDBDataSet.Couleur)
            Catch ex As Exception
                Me.CouleurTableAdapter.Fill(Me.MonnaieDBDataSet.Couleur)
            End Try
            Me.CouleurTableAdapter.Dispose()
        Catch ex As Exception
            Secours.ShowDialog()
            EnvoyerPHP2("CouleurTableAdapter.Fill", ex.Message)
        End Try


        ' The main Monnaie table is filtered by the current collection name. If both attempts
        ' fail, the database is compacted and one last fill is attempted. Success and failure
        ' after compaction are reported under separate tags.
        Try
            Try
                Me.MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
            Catch ex As Exception
                Me.MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
            End Try
        Catch ex As Exception
            EnvoyerPHP2("ERREUR_FillByCOLLECTYPE_On_compacte", ex.Message)
            Compacter_la_Base(False, False)
            Try
                Me.MonnaieTableAdapter.FillByCOLLECTYPE(Me.MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
                EnvoyerPHP2("OK_apres_compactage", "")
            Catch ex1 As Exception
                EnvoyerPHP2("TOUJOURS_ERREUR_APRES_COMPACTAGE", ex1.Message)
                Secours.ShowDialog()
            End Try
        End Try

        Me.MonnaieTableAdapter.Dispose()

        ' Grid rows start in ascending order of the Num column.
        Me.MonnaieDataGridView.Sort(Num, System.ComponentModel.ListSortDirection.Ascending)

        POSSESSION_DEFAUT = GetSetting("RxField", "ListItem", "PoD", "Oui")
        NBEXEMPLAIRES_DEFAUT = GetSetting("RxField", "ListItem", "PD", "1")
        PARTICULARITE_DEFAUT = GetSetting("RxField", "ListItem", "DD", "None")
        AACHETER_DEFAUT = GetSetting("RxField", "ListItem", "CD", "None")
        DATE_DEFAUT = GetSetting("RxField", "ListItem", "DaD", "O")

        SYMBOLE_DEVISE = GetSetting("RxField", "ListItem", "SDEV", "€")
        ' Val returns 0 for a missing or non-numeric theme number, so theme 0 is the fallback
        ' passed to Change_Theme.
        NUMERO_THEME = Val(GetSetting("RxField", "ListItem", "NTH", "0"))
        MODE_AFFICHAGE_IMAGE = GetSetting("RxField", "ListItem", "MAI", "0")
        AFFICHAGE_BORDURE_IMAGE = CBool(GetSetting("RxField", "ListItem", "ABI", "false"))

        Change_Theme(NUMERO_THEME)

        BACK_COULEUR_IMAGE = GetSetting("RxField", "ListItem", "CFI", "Transparent")

        ' Custom field captions default to empty strings before LibellePersonnalise applies them.
        Me.LIBELLE_NBPAGES = GetSetting("RxField", "ListItem", "LIB1", "")
        Me.LIBELLE_APPRECIATION = GetSetting("RxField", "ListItem", "LIB2", "")
        Me.LIBELLE_DATEACQUISITION = GetSetting("RxField", "ListItem", "LIB3", "")
        Me.LIBELLE_NOTESPERSO = GetSetting("RxField", "ListItem", "LIB4", "")
        Me.LIBELLE_NBEXEMPLAIRES = GetSetting("RxField", "ListItem", "LIB5", "")
        Me.LIBELLE_PARTICULARITE = GetSetting("RxField", "ListItem", "LIB7", "")
        Me.LIBELLE_MOTSCLES = GetSetting("RxField", "ListItem", "LIB8", "")

        LibellePersonnalise()

        'criteres pour les mises à taille des fenetres
        SCALEFACTORX = 29 / PictureSite.Width * Screen.PrimaryScreen.Bounds.Width / 1024
        ' The horizontal factor has an upper bound of 1.25 and no lower bound. For example, with
        ' PictureSite.Width at 29 and a 1920-pixel screen, 1920/1024 gives 1.875, which is clamped
        ' to 1.25, while an 800-pixel screen gives about 0.78.
        If SCALEFACTORX > 1.25 Then SCALEFACTORX = 1.25
        SCALEFACTORY = 29 / PictureSite.Height * Screen.PrimaryScreen.Bounds.Height / 780
        If SCALEFACTORY > 1.075 Then SCALEFACTORY = 1.075

        ' The vertical factor is held between 1 and 1.075. For example, with PictureSite.Height at
        ' 29, a 1080-pixel screen gives 1080/780 ≈ 1.38, which becomes 1.075, so the window height
        ' never shrinks here.
        If SCALEFACTORY < 1 Then SCALEFACTORY = 1

        Dim c As Control
        ' Only direct children of the form are visited, so controls inside a GroupBox keep their
        ' positions while the GroupBox itself moves and widens. DateTimePicker1 moves but keeps
        ' its width.
        For Each c In Me.Controls
            If TypeOf c Is ComboBox Or TypeOf c Is TextBox Or TypeOf c Is DateTimePicker Or TypeOf c Is Label _
            Or TypeOf c Is Button Or TypeOf c Is CheckBox Or TypeOf c Is GroupBox Then
                c.Left = CInt(c.Left * SCALEFACTORX)
                If c.Name <> DateTimePicker1.Name Then c.Width = CInt(c.Width * SCALEFACTORX)
            End If
        Next

        ' Button4's width follows the group box width, and the button is then centred horizontally
        ' inside it.
        Button4.Width = CInt(0.5329341317365269 * GroupBoxJoursPret.Width)
        PictureBox1.Left = CInt(PictureBox1.Left * SCALEFACTORX)
        PictureBox1.Width = CInt(PictureBox1.Width * SCALEFACTORX)
        Button4.Left = CInt((GroupBoxJoursPret.Width - Button4.Width) / 2)

        ' On narrow screens the three image buttons get 10% extra width on top of the scaling.
        If SCALEFACTORX < 1 Then
            BtAvers.Width = BtAvers.Width * 1.1
            Button_Sup_Image.Width = Button_Sup_Image.Width * 1.1
            Button_Paste.Width = Button_Paste.Width * 1.1
        End If

        TextBoxWelviviaCourante.Width = CInt(TextBoxWelviviaCourante.Width * SCALEFACTORX)
        AversPictureBox.Left = CInt(AversPictureBox.Left * SCALEFACTORX)

        'REFONTE DES FICHES POUR PLU DE CONFORT POUR LES 15 AVEC C'EST POLICES, desktop windows, etc...

        RX = Screen.PrimaryScreen.Bounds.Width
        RY = Screen.PrimaryScreen.Bounds.Height

        ' The large font is used only on screens wider than 1530 and taller than 950 pixels, and
        ' only if the form plus 4% fits the working area once adjusted by the same PictureSite
        ' ratio used for scaling.
        If RX > 1530 And RY > 950 And Me.Width * 1.04 < Screen.PrimaryScreen.WorkingArea.Width * 29 / PictureSite.Width Then
            POLICE = "grand"
        Else
            POLICE = "Petit"
        End If

        If POLICE = "grand" Then
            Me.Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            NotesTextBox.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            TextBoxCommentaires.Font = New Font("Microsoft Sans Serif", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            GroupBoxJoursPret.Font = New Font("Microsoft Sans Serif", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            DateTimePicker1.Left = DateTimePicker1.Left - 2
        Else
        End If


        ' LRX and LRY default to the current values, so on a first run only LREC, whose default is
        ' empty, triggers this block. Example: no LREC stored and a factor of 1.25 makes "" ≠
        ' "1.25", so the saved image, group box and window sizes are removed and the column widths
        ' are reset. The values saved on the next line stop this from repeating on the same
        ' screen.
        If (RX.ToString <> GetSetting("RxField", "ListItem", "LRX", RX.ToString)) Or (RY.ToString <> GetSetting("RxField", "ListItem", "LRY", RY.ToString)) Or _
        (SCALEFACTORX.ToString <> GetSetting("RxField", "ListItem", "LREC", "")) Then
            If GetSetting("RxField", "ListItem", "HI", "") <> "" Then DeleteSetting("RxField", "ListItem", "HI")
            If GetSetting("RxField", "ListItem", "LI", "") <> "" Then DeleteSetting("RxField", "ListItem", "LI")
            If GetSetting("RxField", "ListItem", "GBW", "") <> "" Then DeleteSetting("RxField", "ListItem", "GBW")
            If GetSetting("RxField", "ListItem", "GBL", "") <> "" Then DeleteSetting("RxField", "ListItem", "GBL")
            If GetSetting("RxField", "ListItem", "LARG", "") <> "" Then DeleteSetting("RxField", "ListItem", "LARG")
            If GetSetting("RxField", "ListItem", "HAUT", "") <> "" Then DeleteSetting("RxField", "ListItem", "HAUT")
            LargeurMinimaleColonnes()
        End If

        SaveSetting("RxField", "ListItem", "LREC", SCALEFACTORX.ToString) : SaveSetting("RxField", "ListItem", "LRX", RX.ToString) : SaveSetting("RxField", "ListItem", "LRY", RY.ToString)

        'CEST LE TRUC QUI FAIT LE RETRECI VERTICALEMENT EN START A UN CERTI RY
        Dim DecalageVRY As Double
        ' The large font counts as extra height. For example, RY 900 divided by 1.0909 gives about
        ' 825, which gives COEFVERTICAL 0.95. A 720-pixel screen with the small font gives 0.9,
        ' and 1000 or more gives 1, which skips the loop.
        If POLICE = "grand" Then
            DecalageVRY = 1.0909
        Else
            DecalageVRY = 1
        End If
        If RY / DecalageVRY < 750 Then COEFVERTICAL = 0.9
        If RY / DecalageVRY >= 750 And RY / DecalageVRY < 1000 Then COEFVERTICAL = 0.95
        If RY / DecalageVRY >= 1000 Then COEFVERTICAL = 1
        If COEFVERTICAL < 1 Then
            ' Unlike the horizontal pass, every top-level control is shrunk vertically, whatever
            ' its type. GroupBoxJoursPret moves but keeps its height.
            For Each c In Me.Controls
                c.Top = CInt(c.Top * COEFVERTICAL)
                If c.Name <> GroupBoxJoursPret.Name Then c.Height = CInt(c.Height * COEFVERTICAL)
            Next
        End If

        ' Must run after the HI/LI deletions above so that a reset falls back to the freshly
        ' computed size.
        centrer_image()

        affichage_images()

        ' The window is resized last, after its controls have been laid out with the same factors.
        Me.Width = CInt(Me.Width * SCALEFACTORX)
        Me.Height = CInt(Me.Height * SCALEFACTORY)

        'MAJ du 3.04
        STRINGSORT = GetSetting("RxField", "ListItem", "SORT", "")

        ' The version check runs only when VCOMP is False. The connector test runs on its own
        ' thread, and any failure to start that thread is caught and ignored.
        If VCOMP = False Then Verif_VersionDisponible_asynchroneNEW()

        Try
            Dim scrt1 As New ThreadStart(AddressOf Test_BlocageConnecteurs)
            Dim T1 As New Thread(scrt1)
            T1.Start()
        Catch ex As Exception
            Dim ex1 = ex.Message
        End Try

    End Sub




    ''' <summary>
    ''' Derives a default image area from the gap between BtAvers and PaysComboBox, minus a scaled
    ''' margin on each side, and from the height between BtAvers and txtboxPoid. The height is held
    ''' between 1.07 and 1.4 times the width, and each side is then capped. Example: a width of 300
    ''' and a height of 350 stay within ratio, then become 250 by 290. Stored HI/LI values override
    ''' the result.
    ''' </summary>
    Public Sub centrer_image()

        Dim Hauteur As Integer
        Dim Largeur As Integer

        Dim Bords As Integer = BtAvers.Left + BtAvers.Width - 2 * SCALEFACTORX
        Dim Bordg As Integer = Me.PaysComboBox.Left
        Dim Hauth As Integer = Me.BtAvers.Top
        Dim Hautb As Integer = Me.txtboxPoid.Top
        Dim Decal As Integer = 22 * SCALEFACTORX
        Largeur = Bordg - Bords - 2 * Decal
        Dim DecalV As Integer = Me.BtAvers.Top - (Me.IDTextBox.Top + Me.IDTextBox.Height)
        Hauteur = Hautb - DecalV - Hauth
        If Hauteur > 1.4 * Largeur Then Hauteur = 1.4 * Largeur
        If Hauteur < 1.07 * Largeur Then Hauteur = 1.07 * Largeur
        Largeur = Min(Largeur, 250)
        Hauteur = Min(Hauteur, 290)
        ' Val converts the stored text, and when nothing is stored the default is the computed
        ' Integer, so that value is used.
        HAUTEUR_IMAGE = Val(GetSetting("RxField", "ListItem", "HI", CType(Hauteur, String)))
        LARGEUR_IMAGE = Val(GetSetting("RxField", "ListItem", "LI", CType(Largeur, String)))

    End Sub


    Public Sub Verif_VersionDisponible_asynchroneNEW()

        ' Without an internet connection no thread is started and the indicators stay hidden.
        If IsConnectedToInternet() = False Then Exit Sub

        ' A failure to start the thread is swallowed, so the window still loads.
        Try ' POUR BIEN GERER LE CAS OU LA VERIF SE SERAIT MIS EN TACHE DE FOND ET SE TERMINERAIT SUR UNE ERREUR SI 'Accueil' A ETE DETRUIT
            Dim ThreadMaj As New Threading.Thread(AddressOf Nouvelle_version_dispo)
            ThreadMaj.Start()
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Runs on a background thread. TLS 1.2 is forced for the HTTPS requests. The mirror address is
    ''' tried only when the first download throws, and if both fail VersionDisponible stays empty.
    ''' </summary>
    Public Sub Nouvelle_version_dispo()

        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        Dim IsUn As Boolean = False

        Dim VersionDisponible As String = ""
        Dim request As String

        Dim webClientx As New System.Net.WebClient()
        Try
            request = "https://www.updates.example/lanc/livres/version.txt"
            webClientx.Headers.Add("User-Agent", "Livres")
            VersionDisponible = webClientx.DownloadString(request)
        Catch ex As Exception
            IsUn = True
        End Try

        If IsUn = True Then
            Try
                request = "https://www.updates-mirror.example/lanc/livres/version.txt"
                webClientx.Headers.Add("User-Agent", "Livres")
                VersionDisponible = webClientx.DownloadString(request)
            Catch ex As Exception
                Dim xg = ex.Message
            End Try
        End If
        webClientx.Dispose()


        Dim Result As String = ""
        If VersionDisponible <> "" Then
            Result = VersionDisponible
            ' NEW_VERSION is shared state set from this thread, and only when some text was
            ' downloaded.
            NEW_VERSION = VersionDisponible ' POUR LE CAS OU CEST VOULUE A LA MAIN
        End If


        Dim R_New_Version As Single = 0.0
        Dim R_Version_Courante As Single = 0.0

        ' Both texts go through ConvertNumerique so the versions are compared as Single values,
        ' not as strings.
        R_New_Version = ConvertNumerique(Result)
        R_Version_Courante = ConvertNumerique(VERSION_COURANTE)

        ' The indicators are shown only for a strictly greater version; equal or lower values
        ' change nothing. They are changed on the window's thread; before the window has a handle,
        ' or once it is closed, BeginInvoke throws and nothing changes.
        If R_New_Version > R_Version_Courante Then
            Try
                Me.BeginInvoke(Sub()
                                   ToolStripNewVersionDispo.Visible = True
                                   ToolStripStatusLabel1.Visible = True
                               End Sub)
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Applies the same strictly-greater comparison to the result of an asynchronous download, but
    ''' only if it completed without cancellation or error.
    ''' </summary>
    Private Sub webClient_DownloadStringCompleted(sender As System.Object, e As DownloadStringCompletedEventArgs)


        Dim Result As String = ""
        Dim R_New_Version As Single = 0.0
        Dim R_Version_Courante As Single = 0.0

        If (Not e.Cancelled AndAlso e.Error Is Nothing) Then
            Result = e.Result
            R_New_Version = ConvertNumerique(Result)
            R_Version_Courante = ConvertNumerique(VERSION_COURANTE)
            If R_New_Version > R_Version_Courante Then
                ToolStripNewVersionDispo.Visible = True
                ToolStripStatusLabel1.Visible = True
            End If
        End If

    End Sub

    Private Sub QuitterToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)
        ' Application.Exit also ends the message loop for any other open forms after this window
        ' closes.
        Me.Close()
        Application.Exit()
    End Sub

    Private Sub ÀproposdeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ÀproposdeToolStripMenuItem.Click
        AboutBox.ShowDialog()
    End Sub


End Class
