' Main-form lifecycle code. Activated reloads the lookup tables whose shared RECHARGER_* flags
' other code has raised, and runs one-time startup dialogs. Load sizes the window, prepares
' per-user folders and sets the licence status from a random-access file and registry values.
' FormClosing saves the current record and occasionally runs database maintenance. The rest are
' helpers: custom field captions, picture box layout and colour themes. The code shares globals
' (DEMARRAGE, STATUTLICENCE, NBENVOI and others) with the rest of the program, and each flag is
' cleared here once its work is done.
Imports System.IO

Partial Public Class Accueil

    ''' <summary>
    ''' Activated fires every time the form regains focus, for example after a dialog closes. Each
    ''' block is therefore gated by a flag and clears that flag before doing its work, so a reload
    ''' runs once per request and not on every activation.
    ''' </summary>
    Private Sub Accueil_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Dim IDCours As String


        If RECHARGER_PAYS = True Then
            RECHARGER_PAYS = False
            ' The current text is saved before Fill because refilling the bound table can change
            ' the combo text. ValeurExistante then checks whether the saved value still exists in
            ' the table, and the combo is cleared if it no longer does.
            IDCours = PaysComboBox.Text
            PaysTableAdapter.Fill(MonnaieDBDataSet.Pays)
            PaysTableAdapter.Dispose()
            If ValeurExistante("Pays", IDCours) = True Then
                PaysComboBox.Text = IDCours
            Else
                PaysComboBox.Text = ""
            End If
        End If

        If RECHARGER_DEVISE = True Then
            RECHARGER_DEVISE = False
            DevisesTableAdapter.Fill(MonnaieDBDataSet.Devises)
            DevisesTableAdapter.Dispose()
            ' The Monnaie table is refilled only for the current collection
            ' (NOM_WELVIVIA_COURANTE). Any error is swallowed so that the rest of the activation
            ' still runs.
            Try
                MonnaieTableAdapter.FillByCOLLECTYPE(MonnaieDBDataSet.Monnaie, NOM_WELVIVIA_COURANTE)
                MonnaieTableAdapter.Dispose()
            Catch ex As Exception
            End Try
        End If

        If RECHARGER_CATEGORIE = True Then
            RECHARGER_CATEGORIE = False
            IDCours = ComboBoxCategorie.Text
            CategorieTableAdapter.Fill(MonnaieDBDataSet.Categorie)
            CategorieTableAdapter.Dispose()
            If ValeurExistante("Categorie", IDCours) = True Then
                ComboBoxCategorie.Text = IDCours
            Else
                ComboBoxCategorie.Text = ""
            End If
        End If

        If RECHARGER_ETAT = True Then
            RECHARGER_ETAT = False
            IDCours = ComboBoxEtat.Text
            EtatTableAdapter.Fill(MonnaieDBDataSet.Etat)
            EtatTableAdapter.Dispose()
            If ValeurExistante("Etat", IDCours) = True Then
                ComboBoxEtat.Text = IDCours
            Else
                ComboBoxEtat.Text = ""
            End If
        End If

        If RECHARGER_COULEUR = True Then
            RECHARGER_COULEUR = False
            IDCours = CouleurComboBox.Text
            CouleurTableAdapter.Fill(MonnaieDBDataSet.Couleur)
            CouleurTableAdapter.Dispose()
            If ValeurExistante("Couleur", IDCours) = True Then
                CouleurComboBox.Text = IDCours
            Else
                CouleurComboBox.Text = ""
            End If
        End If

        If RECHARGER_MATIERE = True Then
            RECHARGER_MATIERE = False
            IDCours = MatièreComboBox.Text
            MatièreTableAdapter.Fill(MonnaieDBDataSet.Matière)
            MatièreTableAdapter.Dispose()
            If ValeurExistante("Matière", IDCours) = True Then
                MatièreComboBox.Text = IDCours
            Else
                MatièreComboBox.Text = ""
            End If
        End If

        ' REDESSINER lets other code request a full repaint the next time this form is activated.
        If REDESSINER = True Then
            Me.Refresh()
            REDESSINER = False
        End If
        ' The report goes out only when AR is set, at most once per activation cycle guarded by
        ' LANCEUNIQUE, and no more than 20 times in total counted by NBENVOI. The payload is
        ' "AC|AR|licence flag" plus "platform|version|GCA"; GCA is the hardware-source tag that
        ' Load writes, defaulting to "A".
        If AR <> "" Then
            If NBENVOI < 20 Then
                If LANCEUNIQUE = 0 Then
                    LANCEUNIQUE = 1
                    NBENVOI = NBENVOI + 1
                    Dim ST As Boolean
                    ' This is a comparison, not an assignment: ST becomes True only when Load has
                    ' set STATUTLICENCE to 3.
                    ST = STATUTLICENCE = 3
                    EnvoyerPHP2(AC & "|" & AR & "|" & ST, getOSPlatForm2() & "|" & VERSION_COURANTE & "|" & GetSetting("RxField", "ListItem", "GCA", "A"))
                End If
            End If
        End If

        dvrine()
        TextBoxWelviviaCourante.Text = NOM_WELVIVIA_COURANTE
        ' This block runs on the first activation only. With at most one record in Monnaie the
        ' new-collection dialog is forced. Otherwise, a maximum sequence of 0 for the current
        ' collection opens the collection chooser. Errors are ignored.
        If DEMARRAGE = True Then
            DEMARRAGE = False
            Call initchamp()
            Try
                Dim nbmonnaie = MonnaieTableAdapter.CountDeMonnaie() 'pour completer la collection  
                If nbmonnaie <= 1 Then
                    Me.WindowState = FormWindowState.Normal
                    NouvelleCollection.ShowDialog()
                    Me.BringToFront()

                Else
                    Dim seq = SequenceTableAdapter.MaxSeq(NOM_WELVIVIA_COURANTE)
                    If Val(seq.ToString) = 0 Then
                        OuvrirCollection.ShowDialog()
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns whether a row exists whose column, named the same as the table, matches the value. A
    ''' new connection is opened on CNXSTRING for each call. An empty value skips the query and
    ''' returns the default False. Any query error returns True, so the caller keeps the combo text
    ''' rather than clearing it. The table name is concatenated into the SQL, and callers here pass
    ''' only literal table names.
    ''' </summary>
    Private Function ValeurExistante(TtableChamp As String, Vvaleur As String) As Boolean
        Dim READER As OleDb.OleDbDataReader
        Dim CNX As New OleDb.OleDbConnection
        CNX.ConnectionString = CNXSTRING
        Dim SELTABLE As New OleDb.OleDbCommand
        CNX.Open()
        SELTABLE.Connection = CNX
        SELTABLE.CommandType = CommandType.Text
        Try
            If Vvaleur <> "" Then
                SELTABLE.CommandText = "SELECT * FROM " & TtableChamp & " where " & TtableChamp & " like ?;"
                ' OleDb binds parameters by position to the "?" placeholders, so the parameter
                ' name plays no part in matching.
                SELTABLE.Parameters.AddWithValue("@valeur", Vvaleur)
                READER = SELTABLE.ExecuteReader()
                If READER.HasRows = True Then
                    ValeurExistante = True
                Else
                    ValeurExistante = False
                End If
                READER.Close()
            End If
        Catch ex As Exception
            ValeurExistante = True
        End Try
        ' The connection is closed on both the success path and the error path, because the Catch
        ' does not leave the function.
        CNX.Close()
    End Function

    ''' <summary>
    ''' When RESTAURE_EXIT is set, closing skips saving, window-state persistence and maintenance
    ''' entirely.
    ''' </summary>
    Private Sub Accueil_FormClosing(eventSender As Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If RESTAURE_EXIT Then Exit Sub
        SaveEnregistrement()
        ' A minimized state is never stored, so the next launch does not start minimized. Load
        ' reads this "WST" value back.
        If Me.WindowState <> FormWindowState.Minimized Then SaveSetting("RxField", "ListItem", "WST", Me.WindowState)
        Dim r As Random = New Random()
        Randomize()
        Dim R1, R2 As Integer
        R1 = 1
        R2 = 30
        ' Random.Next(1, 30) returns a value from 1 to 29. Each maintenance branch below therefore
        ' runs on roughly one close in 29.
        Dim VAL As Integer = r.Next(R1, R2)

        ' LAB1 and LAB2 are set before the progress form is shown so that it displays them.
        ' DoEvents lets that form paint before the long duplicate scan blocks the UI thread.
        If VAL = 3 Then
            LAB1 = "Compactage en cours"
            LAB2 = ""
            ReparationEnCours.Show()
            Application.DoEvents()
            Call Detect_et_Suppression_Doublons()
            If ReparationEnCours.Visible Then
                ReparationEnCours.Close()
            End If
        ElseIf VAL = 5 Then
            ' Compaction is skipped if DEJA_COMPACTEE shows it has already run in this session.
            If DEJA_COMPACTEE = False Then
                Compacter_la_Base(True, False)
            End If
        End If
    End Sub

    Private Sub Accueil_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' These two controls are moved off-screen, which hides them while keeping them on the
        ' form.
        CheckBoxPrétéCaché.Location = New Point(-300, -300)
        GroupBox1.Location = New Point(-300, -300)
        MonnaieDataGridView.DefaultCellStyle.ForeColor = Color.Black
        ' The default "2" is FormWindowState.Maximized, so a first launch with no stored state
        ' opens maximized.
        WINDOWS_STATE = Val(GetSetting("RxField", "ListItem", "WST", "2"))
        Dim WidhtEcran As Integer = Screen.PrimaryScreen.WorkingArea.Width
        Dim HeightEcran As Integer = Screen.PrimaryScreen.WorkingArea.Height

        ' RX and RY hold the screen resolution. Below 900 pixels wide, the collection-name box is
        ' pushed off-screen to free space.
        If RX < 900 Then
            TextBoxWelviviaCourante.Left = -600
        End If
        If RX < 800 Or RY < 590 Then
            MsgBox("Votre résolution d'écran est de " & RX & "*" & RY & vbCrLf &
                   "Pour une bonne utilisation du logiciel il est conseillé d'utiliser une résolution d'au moins 900 x 600 en taille de police normale (96 ppp).")
        End If
        ' On 1024x768 or smaller, the form is maximized and sized to the working area. Otherwise
        ' the saved state is restored and the form is centred. For example, a working width of
        ' 1920 and a form width of 1000 give Left = 460.
        If RX <= 1024 And RY <= 768 Then
            WindowState = FormWindowState.Maximized
            Me.Width = WidhtEcran
            Me.Height = HeightEcran
            Me.Location = New Point(0, 0)
        Else
            Me.WindowState = WINDOWS_STATE
            Me.Left = CInt((WidhtEcran - Me.Width) / 2)
            ' If the form is larger than the working area it is maximized. Top is computed after
            ' this test, using the same centring formula as Left.
            If Me.Height > Screen.PrimaryScreen.WorkingArea.Height Or Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then
                WindowState = FormWindowState.Maximized
            End If
            Me.Top = CInt((HeightEcran - Me.Height) / 2)
        End If

        ' Per-user data lives under LocalApplicationData\MesLivres. Sauvegardes is created empty.
        ' Livres and Config are copied from the install folder only when absent, so existing user
        ' copies are never overwritten.
        Dim LOCPATH As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        If My.Computer.FileSystem.DirectoryExists(LOCPATH & "\MesLivres\Sauvegardes") = False Then
            Dim Dir As New DirectoryInfo(LOCPATH)
            Dir.CreateSubdirectory("MesLivres\Sauvegardes")
        End If

        If My.Computer.FileSystem.DirectoryExists(LOCPATH & "\MesLivres\Livres") = False Then
            My.Computer.FileSystem.CopyDirectory(My.Application.Info.DirectoryPath & "\Livres",
                                                 LOCPATH & "\MesLivres\Livres",
                                                 False)
        End If

        If My.Computer.FileSystem.DirectoryExists(LOCPATH & "\MesLivres\Config") = False Then
            My.Computer.FileSystem.CopyDirectory(My.Application.Info.DirectoryPath & "\Config",
                                                 LOCPATH & "\MesLivres\Config",
                                                 False)
        End If
        ' vérification licence
        Dim sers As String = ""
        Dim fichs As String
        ' The licence status starts as evaluation (1) and becomes 3 only when the stored serial
        ' matches below.
        STATUTLICENCE = 1

        Dim fnumss As Short = FreeFile()
        Dim LOCAL_APP_PATH = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        If My.Computer.FileSystem.DirectoryExists(LOCAL_APP_PATH & "\System") = False Then
            Dim dira As New DirectoryInfo(LOCAL_APP_PATH)
            dira.CreateSubdirectory("System")
        End If
        Dim sDirApp As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\System"
        fichs = sDirApp & "\fmeonc.fcd"
        ' The file is opened in Random mode with 15-byte records. Record 4 is read only when the
        ' file is not empty; otherwise sers stays empty and the comparison below fails.
        FileOpen(fnumss, fichs, OpenMode.Random, , , 15)
        If Not EOF(fnumss) Then
            FileGet(fnumss, sers, 4)
        End If
        FileClose(fnumss)

        Dim valseryn As String = GetSetting("RxField", "ListItem", "VDS", "0")
        ' The expected serial is derived from the registry value VDS. It is the absolute integer
        ' parts of its cosine and sine, each scaled by one million, summed together with a fixed
        ' offset.
        Dim vservalid As Double = Math.Abs(Int(Math.Cos(Val(valseryn)) * 1000000)) + Math.Abs(Int(Math.Sin(Val(valseryn)) * 1000000)) + 11805234

        ' On a match the form switches to the full edition. The category combo's Tag becomes "1"
        ' instead of "0", and the unlock menu is disabled. When VCOMP is set, the demo collection
        ' is renamed once, and the RCD setting records that this rename has been done.
        If Val(sers) = vservalid Then
            ComboBoxCategorie.Tag = "1"
            Me.Text = "Mes Livres Edition Standard - Version Complète"
            DéverrouillageToolStripMenuItem.Enabled = False
            STATUTLICENCE = 3
            If VCOMP Then
                If GetSetting("RxField", "ListItem", "RCD", "0") <> "1" Then '(car demandeoption present ds les 2
                    Renommer_Welvivia_Demo()
                    SaveSetting("RxField", "ListItem", "RCD", "1")
                End If
            End If
        Else
            Dim VSERIAL As Double
            ' VDS is generated only while it is still zero, so the serial is chosen on the first
            ' run and reused afterwards. The source is the disk serial if, after cleaning, it is
            ' longer than 4 characters. Otherwise the baseboard serial is used under the same
            ' rule. Failing both, a random number is used. GCA records which source was chosen.
            If Val(valseryn) = 0 Then

                Dim DSerialnumber As String = GetDriveSerialNumber()
                DSerialnumber = Trim(DSerialnumber)
                DSerialnumber = Replace(DSerialnumber, " ", "")
                DSerialnumber = Replace(DSerialnumber, "_", "")
                DSerialnumber = Supprimer20ADroite(DSerialnumber)
                If DSerialnumber IsNot Nothing AndAlso DSerialnumber.Length > 4 Then
                    SaveSetting("RxField", "ListItem", "GCA", "Di:" & DSerialnumber)
                    Dim s As String = transform(DSerialnumber)
                    VSERIAL = Val(s)
                Else
                    Dim DSnBaseboord As String = GetBaseBoardSerialNumber()
                    DSnBaseboord = Trim(DSnBaseboord)
                    DSnBaseboord = Replace(DSnBaseboord, " ", "")
                    DSnBaseboord = Replace(DSnBaseboord, "_", "")

                    If DSnBaseboord IsNot Nothing AndAlso DSnBaseboord.Length > 4 Then
                        SaveSetting("RxField", "ListItem", "GCA", "Bi:" & DSnBaseboord)
                        Dim s As String = transform(DSnBaseboord)
                        VSERIAL = Val(s)
                    Else
                        SaveSetting("RxField", "ListItem", "GCA", "A")
                        Randomize()
                        ' Int(Rnd() * 90000000) lies between 0 and 89999999, so VSERIAL always has
                        ' eight digits, from 10000000 to 99999999.
                        VSERIAL = 10000000 + Int((Rnd() * 90000000))

                    End If

                End If

                SaveSetting("RxField", "ListItem", "VDS", VSERIAL)

                ' These four settings receive random values once, alongside VDS. Since Rnd() is
                ' below 1, DRR for example falls between 1000000 and 9999998.
                SaveSetting("RxField", "ListItem", "DRR", 1000000 + Int((Rnd() * 8999999)))
                SaveSetting("RxField", "ListItem", "FRT", 100000000 + Int((Rnd() * 899999)))
                SaveSetting("RxField", "ListItem", "GER", 20000000 + Int((Rnd() * 899999)))
                SaveSetting("RxField", "ListItem", "FLL", 10000000 + Int((Rnd() * 899999)))
            End If

            ' The evaluation title depends on the record count. More than 40 records gives the
            ' plain evaluation title; 40 or fewer, including a failed count treated as 0, gives
            ' the title that states the 40-record limit.
            Dim nbmonn As Integer
            Try
                nbmonn = MonnaieTableAdapter.CountDeMonnaie
            Catch ex As Exception
                nbmonn = 0
            End Try
            If nbmonn > 40 Then
                Me.Text = "Mes Livres Edition Standard - Version d'évaluation"
            Else
                Me.Text = "Mes Livres Edition Standard - Version d'évaluation limitée à 40 fiches"
            End If
            ComboBoxCategorie.Tag = "0"
        End If

        TsUserConnecte.Text = "        "

        Redimensionner()

        ' The side buttons are given the combo box height so that they line up with the combo
        ' rows.
        Dim hc As Integer = PaysComboBox.Height
        Button6.Height = hc
        Button12.Height = hc
        Button9.Height = hc
        Button10.Height = hc
        Button11.Height = hc
        DRAG_COLONNE = True
        AjusterLargeurColonneNum()
        ' The first-launch marker is written once and left at "Y" on every later launch.
        If GetSetting("RxField", "ListItem", "PREMLANCV3.04", "N") <> "Y" Then
            SaveSetting("RxField", "ListItem", "PREMLANCV3.04", "Y")
        End If
    End Sub

    ''' <summary>
    ''' Each custom caption global replaces both a form label and the grid header of the column with
    ''' that name. An empty global restores the built-in French default. Each named grid column must
    ''' exist, since a missing name yields no column and setting its HeaderText then throws.
    ''' </summary>
    Sub LibellePersonnalise()
        If LIBELLE_NBPAGES <> "" Then
            Label7.Text = LIBELLE_NBPAGES
            MonnaieDataGridView.Columns("NbPages").HeaderText = LIBELLE_NBPAGES
        Else
            Label7.Text = "Nb de pages"
            MonnaieDataGridView.Columns("NbPages").HeaderText = "Nb pages"
        End If

        If LIBELLE_APPRECIATION <> "" Then
            EpoqueLabel.Text = LIBELLE_APPRECIATION
            ' The tooltip text is the same in both branches. Only the Appréciation caption changes
            ' the menu item text.
            ToolTip1.SetToolTip(Button11, "Ajouter ou supprimer des éléments")
            MonnaieDataGridView.Columns("Appréciation").HeaderText = LIBELLE_APPRECIATION
            CouleurToolStripMenuItem1.Text = LIBELLE_APPRECIATION
        Else
            EpoqueLabel.Text = "Appréciation"
            ToolTip1.SetToolTip(Button11, "Ajouter ou supprimer des éléments")
            MonnaieDataGridView.Columns("Appréciation").HeaderText = "Appréciation"
            CouleurToolStripMenuItem1.Text = "Appréciation"
        End If

        If LIBELLE_DATEACQUISITION <> "" Then
            Label13.Text = LIBELLE_DATEACQUISITION
            MonnaieDataGridView.Columns("DateAcquisition").HeaderText = LIBELLE_DATEACQUISITION
        Else
            Label13.Text = "Date Acquisition"
            MonnaieDataGridView.Columns("DateAcquisition").HeaderText = "Date Acquisition"
        End If
        If LIBELLE_NOTESPERSO <> "" Then
            Label18.Text = LIBELLE_NOTESPERSO
            MonnaieDataGridView.Columns("CommPerso").HeaderText = LIBELLE_NOTESPERSO
        Else
            Label18.Text = "Notes perso."
            MonnaieDataGridView.Columns("CommPerso").HeaderText = "Notes perso."
        End If
        If LIBELLE_NBEXEMPLAIRES <> "" Then
            Label22.Text = LIBELLE_NBEXEMPLAIRES
            MonnaieDataGridView.Columns("Nbexemplaires").HeaderText = LIBELLE_NBEXEMPLAIRES
        Else
            Label22.Text = "Nb exemplaires"
            MonnaieDataGridView.Columns("Nbexemplaires").HeaderText = "Nb exemplaires"
        End If
        If LIBELLE_PARTICULARITE <> "" Then
            Label16.Text = LIBELLE_PARTICULARITE
            MonnaieDataGridView.Columns("Particularité").HeaderText = LIBELLE_PARTICULARITE
        Else
            Label16.Text = "Particularité"
            MonnaieDataGridView.Columns("Particularité").HeaderText = "Particularité"
        End If
        If LIBELLE_MOTSCLES <> "" Then
            Label6.Text = LIBELLE_MOTSCLES
            MonnaieDataGridView.Columns("MotsClés").HeaderText = LIBELLE_MOTSCLES
        Else
            Label6.Text = "Mots clés"
            MonnaieDataGridView.Columns("MotsClés").HeaderText = "Mots clés"
        End If

    End Sub
    ''' <summary>
    ''' Border and background come from display globals, and an unrecognised colour name falls back
    ''' to white. If the configured size cannot be applied, the box falls back to 160x195.
    ''' </summary>
    Public Sub affichage_images()
        If AFFICHAGE_BORDURE_IMAGE = False Then
            AversPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Else
            AversPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End If
        Select Case BACK_COULEUR_IMAGE
            Case "Transparent"
                AversPictureBox.BackColor = Color.Transparent
            Case "Noir"
                AversPictureBox.BackColor = Color.Black
            Case "Gris"
                AversPictureBox.BackColor = Color.Silver
            Case Else
                AversPictureBox.BackColor = Color.White
        End Select

        Try
            AversPictureBox.Width = LARGEUR_IMAGE
            AversPictureBox.Height = HAUTEUR_IMAGE
        Catch ex As Exception
            AversPictureBox.Width = 160
            AversPictureBox.Height = 195
        End Try
        ' The picture box is centred between BtAvers's right edge (minus 2) and PaysComboBox's
        ' left edge. For example, DD=100, FF=400 and width 160 give vdeca=70 and Left=170. An odd
        ' gap such as 141/2=70.5 is rounded to the nearest even integer when assigned to Integer.
        Dim DD As Integer = BtAvers.Left + BtAvers.Width - 2
        Dim FF As Integer = PaysComboBox.Left
        Dim vdeca As Integer = (FF - DD - AversPictureBox.Width) / 2
        AversPictureBox.Left = DD + vdeca
    End Sub

    ''' <summary>
    ''' Cases 0 to 8 each pick a palette. Any other number leaves the colour locals at their default
    ''' value and the form background unchanged. NumTheme is passed ByRef but is not modified.
    ''' </summary>
    Sub Change_Theme(ByRef NumTheme As Integer)

        Dim CoulLabel As Color
        Dim CouleurBackControle As Color
        Dim CouleurForeControl As Color
        Dim CoulBackGridAlter As Color
        Dim CoulRowSelect As Color
        Dim CoulBackGridstyle As Color
        Dim CoulFroreRowstyle As Color
        Dim Coulgrid As Color
        Dim CoulGrpBox As Color
        Dim CoulStatusStrip As Color

        Select Case NumTheme
            ' "Case = 0" matches 0 in the same way as "Case 0".
            Case = 0
                CoulLabel = Color.White
                CouleurBackControle = Color.White
                CouleurForeControl = Color.SaddleBrown
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.Maroon
                CoulBackGridstyle = Color.LightGray
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.Silver
                ' In themes 0, 1 and 8, CouleurBackControle is assigned twice, and the later White
                ' value is the one applied.
                CouleurBackControle = Color.White
                Me.BackColor = Color.DimGray
                CoulGrpBox = Color.White
                CoulStatusStrip = Color.White
            Case 1
                CoulLabel = Color.Blue
                CouleurBackControle = Color.Moccasin
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.SaddleBrown
                CoulBackGridstyle = Color.LightGray
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.Silver
                CouleurBackControle = Color.White
                Me.BackColor = Color.Khaki
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.White
            Case 2
                CoulLabel = Color.DarkGreen
                CouleurBackControle = Color.White
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.DarkOliveGreen
                CoulBackGridstyle = Color.FromArgb(197, 214, 177)
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.Silver
                Me.BackColor = Color.FromArgb(247, 251, 200)
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.WhiteSmoke
            Case 3
                CoulLabel = Color.Black
                CouleurBackControle = Color.WhiteSmoke
                CouleurForeControl = Color.Maroon
                CoulBackGridAlter = Color.OldLace
                CoulRowSelect = Color.Black
                CoulBackGridstyle = Color.WhiteSmoke
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.LightGray
                Me.BackColor = Color.White
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.White
            Case 4
                CoulLabel = Color.Maroon
                CouleurBackControle = Color.FromArgb(233, 234, 221)
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.Maroon
                CoulBackGridstyle = Color.FromArgb(233, 234, 221)
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.DarkGray
                Me.BackColor = Color.White
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.White
            Case 5
                CoulLabel = Color.DarkOliveGreen
                CouleurBackControle = Color.White
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.DarkOliveGreen
                CoulBackGridstyle = Color.FromArgb(187, 217, 45)
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.DarkGray
                Me.BackColor = Color.WhiteSmoke
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.White
            Case 6
                CoulLabel = Color.Maroon
                CouleurBackControle = Color.White
                CouleurForeControl = Color.FromArgb(64, 0, 0)
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.Maroon
                CoulBackGridstyle = Color.Silver
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.DarkGray
                Me.BackColor = Color.FloralWhite
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.FloralWhite
            Case 7
                CoulLabel = Color.Navy
                CouleurBackControle = Color.White
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.White
                CoulRowSelect = Color.Maroon
                CoulBackGridstyle = Color.FromArgb(176, 218, 249)
                CoulFroreRowstyle = Color.Black
                Coulgrid = Color.LightGray
                Me.BackColor = Color.FromArgb(190, 228, 254)
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.WhiteSmoke
            Case 8
                CoulLabel = Color.Blue
                CouleurBackControle = Color.Moccasin
                CouleurForeControl = Color.Black
                CoulBackGridAlter = Color.LemonChiffon
                CoulRowSelect = Color.Blue
                CoulBackGridstyle = Color.LightGray
                CoulFroreRowstyle = Color.Blue
                Coulgrid = Color.Tan
                CouleurBackControle = Color.White
                Me.BackColor = Color.FromArgb(247, 251, 200)
                CoulGrpBox = Color.BlueViolet
                CoulStatusStrip = Color.White
        End Select

        ' Only the form's direct children are recoloured. Controls nested inside group boxes or
        ' panels keep their colours.
        For Each c As Control In Me.Controls
            If TypeOf c Is Label Or TypeOf c Is CheckBox Then
                c.ForeColor = CoulLabel
            End If
            If TypeOf c Is ComboBox Or TypeOf c Is TextBox Then
                c.ForeColor = CouleurForeControl
                c.BackColor = CouleurBackControle
            End If
        Next

        ' LabelAfficherTout is a Label, so the loop above recoloured it. These lines must come
        ' after the loop to keep its fixed colours.
        LabelAfficherTout.ForeColor = Color.DarkGreen
        LabelAfficherTout.BackColor = Color.WhiteSmoke

        MonnaieDataGridView.AlternatingRowsDefaultCellStyle.BackColor = CoulBackGridAlter
        ' Alternating grid rows take the theme's row-select colour as their text colour, so those
        ' rows read differently from the others.
        MonnaieDataGridView.AlternatingRowsDefaultCellStyle.ForeColor = CoulRowSelect

        MonnaieDataGridView.RowsDefaultCellStyle.BackColor = CoulBackGridstyle
        MonnaieDataGridView.RowsDefaultCellStyle.ForeColor = CoulFroreRowstyle

        MonnaieDataGridView.GridColor = Coulgrid

        GroupBoxJoursPret.ForeColor = CoulGrpBox
        StatusStrip1.BackColor = CoulStatusStrip

    End Sub
End Class
