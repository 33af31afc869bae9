<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Navigateur
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents pnl_NavigMenu As System.Windows.Forms.Panel
    Friend WithEvents Label_adresse_incorrecte As System.Windows.Forms.Label
    Friend WithEvents cbx_Adresse As System.Windows.Forms.ComboBox
    Friend WithEvents pnl_BoutonOk As System.Windows.Forms.Panel
    Friend WithEvents pct_Ok As System.Windows.Forms.PictureBox
    Friend WithEvents pnl_NavigDwn As System.Windows.Forms.Panel
    Friend WithEvents pnl_NavigUp As System.Windows.Forms.Panel
    Friend WithEvents pnl_Boutons As System.Windows.Forms.Panel
    Friend WithEvents pct_Stop As System.Windows.Forms.PictureBox
    Friend WithEvents pct_Home As System.Windows.Forms.PictureBox
    Friend WithEvents pct_Refresh As System.Windows.Forms.PictureBox
    Friend WithEvents pct_Back As System.Windows.Forms.PictureBox
    Friend WithEvents pct_Fwd As System.Windows.Forms.PictureBox
    Friend WithEvents pnl_Liens As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents stb_EnBas As System.Windows.Forms.StatusBar
    Friend WithEvents pnl_View As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    Friend WithEvents ButtonIMPORT As System.Windows.Forms.Button
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents PictureNavDroitOff As System.Windows.Forms.PictureBox
    Friend WithEvents PictureNavGaucheOff As System.Windows.Forms.PictureBox
    Friend WithEvents PictureNavDroit As System.Windows.Forms.PictureBox
    Friend WithEvents PictureNavGauche As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ButtonImporter As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Navigateur))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.pnl_NavigMenu = New System.Windows.Forms.Panel()
        Me.Label_adresse_incorrecte = New System.Windows.Forms.Label()
        Me.cbx_Adresse = New System.Windows.Forms.ComboBox()
        Me.pnl_BoutonOk = New System.Windows.Forms.Panel()
        Me.pct_Ok = New System.Windows.Forms.PictureBox()
        Me.pnl_NavigDwn = New System.Windows.Forms.Panel()
        Me.pnl_NavigUp = New System.Windows.Forms.Panel()
        Me.pnl_Boutons = New System.Windows.Forms.Panel()
        Me.pct_Stop = New System.Windows.Forms.PictureBox()
        Me.pct_Home = New System.Windows.Forms.PictureBox()
        Me.pct_Refresh = New System.Windows.Forms.PictureBox()
        Me.pct_Back = New System.Windows.Forms.PictureBox()
        Me.pct_Fwd = New System.Windows.Forms.PictureBox()
        Me.pnl_Liens = New System.Windows.Forms.Panel()
        Me.ButtonIMPORT = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ButtonImporter = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.stb_EnBas = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.pnl_View = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WebView21 = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.PictureNavDroit = New System.Windows.Forms.PictureBox()
        Me.PictureNavGauche = New System.Windows.Forms.PictureBox()
        Me.PictureNavDroitOff = New System.Windows.Forms.PictureBox()
        Me.PictureNavGaucheOff = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnl_NavigMenu.SuspendLayout()
        Me.pnl_BoutonOk.SuspendLayout()
        CType(Me.pct_Ok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Boutons.SuspendLayout()
        CType(Me.pct_Stop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_Home, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_Refresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_Back, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_Fwd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Liens.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_View.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureNavDroit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureNavGauche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureNavDroitOff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureNavGaucheOff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem4})
        Me.MenuItem1.Text = "&Fichier"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "&Importer la Fiche"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "&Quitter"
        '
        'pnl_NavigMenu
        '
        Me.pnl_NavigMenu.Controls.Add(Me.Label_adresse_incorrecte)
        Me.pnl_NavigMenu.Controls.Add(Me.cbx_Adresse)
        Me.pnl_NavigMenu.Controls.Add(Me.pnl_BoutonOk)
        Me.pnl_NavigMenu.Controls.Add(Me.pnl_NavigDwn)
        Me.pnl_NavigMenu.Controls.Add(Me.pnl_NavigUp)
        Me.pnl_NavigMenu.Controls.Add(Me.pnl_Boutons)
        Me.pnl_NavigMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_NavigMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnl_NavigMenu.Name = "pnl_NavigMenu"
        Me.pnl_NavigMenu.Size = New System.Drawing.Size(752, 35)
        Me.pnl_NavigMenu.TabIndex = 2
        '
        'Label_adresse_incorrecte
        '
        Me.Label_adresse_incorrecte.AutoSize = True
        Me.Label_adresse_incorrecte.ForeColor = System.Drawing.Color.Blue
        Me.Label_adresse_incorrecte.Location = New System.Drawing.Point(359, 11)
        Me.Label_adresse_incorrecte.Name = "Label_adresse_incorrecte"
        Me.Label_adresse_incorrecte.Size = New System.Drawing.Size(94, 13)
        Me.Label_adresse_incorrecte.TabIndex = 4
        Me.Label_adresse_incorrecte.Text = "adresse incorrecte"
        Me.Label_adresse_incorrecte.Visible = False
        '
        'cbx_Adresse
        '
        Me.cbx_Adresse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbx_Adresse.Location = New System.Drawing.Point(190, 7)
        Me.cbx_Adresse.Name = "cbx_Adresse"
        Me.cbx_Adresse.Size = New System.Drawing.Size(516, 21)
        Me.cbx_Adresse.TabIndex = 0
        Me.cbx_Adresse.Text = "https://www.editeur-logiciel.example"
        '
        'pnl_BoutonOk
        '
        Me.pnl_BoutonOk.Controls.Add(Me.pct_Ok)
        Me.pnl_BoutonOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnl_BoutonOk.Location = New System.Drawing.Point(706, 7)
        Me.pnl_BoutonOk.Name = "pnl_BoutonOk"
        Me.pnl_BoutonOk.Size = New System.Drawing.Size(46, 22)
        Me.pnl_BoutonOk.TabIndex = 1
        '
        'pct_Ok
        '
        Me.pct_Ok.AccessibleDescription = "ok"
        Me.pct_Ok.AccessibleName = "ok"
        Me.pct_Ok.Image = CType(resources.GetObject("pct_Ok.Image"), System.Drawing.Image)
        Me.pct_Ok.Location = New System.Drawing.Point(5, 2)
        Me.pct_Ok.Name = "pct_Ok"
        Me.pct_Ok.Size = New System.Drawing.Size(36, 24)
        Me.pct_Ok.TabIndex = 0
        Me.pct_Ok.TabStop = False
        '
        'pnl_NavigDwn
        '
        Me.pnl_NavigDwn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_NavigDwn.Location = New System.Drawing.Point(190, 29)
        Me.pnl_NavigDwn.Name = "pnl_NavigDwn"
        Me.pnl_NavigDwn.Size = New System.Drawing.Size(562, 6)
        Me.pnl_NavigDwn.TabIndex = 2
        '
        'pnl_NavigUp
        '
        Me.pnl_NavigUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_NavigUp.Location = New System.Drawing.Point(190, 0)
        Me.pnl_NavigUp.Name = "pnl_NavigUp"
        Me.pnl_NavigUp.Size = New System.Drawing.Size(562, 7)
        Me.pnl_NavigUp.TabIndex = 1
        '
        'pnl_Boutons
        '
        Me.pnl_Boutons.Controls.Add(Me.pct_Stop)
        Me.pnl_Boutons.Controls.Add(Me.pct_Home)
        Me.pnl_Boutons.Controls.Add(Me.pct_Refresh)
        Me.pnl_Boutons.Controls.Add(Me.pct_Back)
        Me.pnl_Boutons.Controls.Add(Me.pct_Fwd)
        Me.pnl_Boutons.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnl_Boutons.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Boutons.Name = "pnl_Boutons"
        Me.pnl_Boutons.Size = New System.Drawing.Size(190, 35)
        Me.pnl_Boutons.TabIndex = 0
        '
        'pct_Stop
        '
        Me.pct_Stop.AccessibleDescription = "Arrêter"
        Me.pct_Stop.AccessibleName = "Arrêter"
        Me.pct_Stop.Image = CType(resources.GetObject("pct_Stop.Image"), System.Drawing.Image)
        Me.pct_Stop.Location = New System.Drawing.Point(125, 5)
        Me.pct_Stop.Name = "pct_Stop"
        Me.pct_Stop.Size = New System.Drawing.Size(24, 24)
        Me.pct_Stop.TabIndex = 4
        Me.pct_Stop.TabStop = False
        '
        'pct_Home
        '
        Me.pct_Home.AccessibleDescription = "home"
        Me.pct_Home.AccessibleName = "home"
        Me.pct_Home.Image = CType(resources.GetObject("pct_Home.Image"), System.Drawing.Image)
        Me.pct_Home.Location = New System.Drawing.Point(157, 5)
        Me.pct_Home.Name = "pct_Home"
        Me.pct_Home.Size = New System.Drawing.Size(24, 24)
        Me.pct_Home.TabIndex = 3
        Me.pct_Home.TabStop = False
        '
        'pct_Refresh
        '
        Me.pct_Refresh.AccessibleDescription = "actualiser"
        Me.pct_Refresh.AccessibleName = "actualiser"
        Me.pct_Refresh.Image = CType(resources.GetObject("pct_Refresh.Image"), System.Drawing.Image)
        Me.pct_Refresh.Location = New System.Drawing.Point(93, 5)
        Me.pct_Refresh.Name = "pct_Refresh"
        Me.pct_Refresh.Size = New System.Drawing.Size(24, 24)
        Me.pct_Refresh.TabIndex = 2
        Me.pct_Refresh.TabStop = False
        '
        'pct_Back
        '
        Me.pct_Back.AccessibleDescription = "précédent"
        Me.pct_Back.AccessibleName = "précédent"
        Me.pct_Back.ErrorImage = Nothing
        Me.pct_Back.Image = CType(resources.GetObject("pct_Back.Image"), System.Drawing.Image)
        Me.pct_Back.InitialImage = Nothing
        Me.pct_Back.Location = New System.Drawing.Point(6, 5)
        Me.pct_Back.Name = "pct_Back"
        Me.pct_Back.Size = New System.Drawing.Size(36, 24)
        Me.pct_Back.TabIndex = 0
        Me.pct_Back.TabStop = False
        '
        'pct_Fwd
        '
        Me.pct_Fwd.AccessibleDescription = "suivant"
        Me.pct_Fwd.AccessibleName = "suivant"
        Me.pct_Fwd.Image = CType(resources.GetObject("pct_Fwd.Image"), System.Drawing.Image)
        Me.pct_Fwd.Location = New System.Drawing.Point(49, 5)
        Me.pct_Fwd.Name = "pct_Fwd"
        Me.pct_Fwd.Size = New System.Drawing.Size(36, 24)
        Me.pct_Fwd.TabIndex = 1
        Me.pct_Fwd.TabStop = False
        '
        'pnl_Liens
        '
        Me.pnl_Liens.Controls.Add(Me.ButtonIMPORT)
        Me.pnl_Liens.Controls.Add(Me.Button1)
        Me.pnl_Liens.Controls.Add(Me.Button3)
        Me.pnl_Liens.Controls.Add(Me.Button2)
        Me.pnl_Liens.Controls.Add(Me.ButtonImporter)
        Me.pnl_Liens.Controls.Add(Me.PictureBox1)
        Me.pnl_Liens.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Liens.Location = New System.Drawing.Point(0, 35)
        Me.pnl_Liens.Name = "pnl_Liens"
        Me.pnl_Liens.Size = New System.Drawing.Size(752, 47)
        Me.pnl_Liens.TabIndex = 3
        '
        'ButtonIMPORT
        '
        Me.ButtonIMPORT.AccessibleDescription = "Importer la fiche"
        Me.ButtonIMPORT.AccessibleName = "Importer la fiche"
        Me.ButtonIMPORT.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonIMPORT.BackColor = System.Drawing.Color.LemonChiffon
        Me.ButtonIMPORT.Enabled = False
        Me.ButtonIMPORT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonIMPORT.ForeColor = System.Drawing.Color.DarkRed
        Me.ButtonIMPORT.Image = CType(resources.GetObject("ButtonIMPORT.Image"), System.Drawing.Image)
        Me.ButtonIMPORT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonIMPORT.Location = New System.Drawing.Point(471, 4)
        Me.ButtonIMPORT.Name = "ButtonIMPORT"
        Me.ButtonIMPORT.Size = New System.Drawing.Size(235, 37)
        Me.ButtonIMPORT.TabIndex = 4
        Me.ButtonIMPORT.Text = "&IMPORTER LA FICHE"
        Me.ButtonIMPORT.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = "atteindre site chapitre"
        Me.Button1.AccessibleName = "atteindre site chapitre"
        Me.Button1.ForeColor = System.Drawing.Color.Brown
        Me.Button1.Location = New System.Drawing.Point(118, 10)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "LaLibrairie.com"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.AccessibleDescription = "atteindre site amazon"
        Me.Button3.AccessibleName = "atteindre site amazon"
        Me.Button3.ForeColor = System.Drawing.Color.Green
        Me.Button3.Location = New System.Drawing.Point(224, 10)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(100, 24)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Amazon.fr"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.AccessibleDescription = "atteindre site RueDuCommerce"
        Me.Button2.AccessibleName = "atteindre site RueDuCommerce"
        Me.Button2.ForeColor = System.Drawing.Color.DarkViolet
        Me.Button2.Location = New System.Drawing.Point(330, 10)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 24)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Decitre.fr"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ButtonImporter
        '
        Me.ButtonImporter.AccessibleDescription = "atteindre site france-loisirs"
        Me.ButtonImporter.AccessibleName = "atteindre site france-loisirs"
        Me.ButtonImporter.ForeColor = System.Drawing.Color.Blue
        Me.ButtonImporter.Location = New System.Drawing.Point(5, 10)
        Me.ButtonImporter.Name = "ButtonImporter"
        Me.ButtonImporter.Size = New System.Drawing.Size(107, 24)
        Me.ButtonImporter.TabIndex = 0
        Me.ButtonImporter.Text = "FranceLoisirs.com"
        Me.ButtonImporter.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.PictureBox1.Location = New System.Drawing.Point(467, 1)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(244, 43)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'stb_EnBas
        '
        Me.stb_EnBas.Location = New System.Drawing.Point(0, 684)
        Me.stb_EnBas.Name = "stb_EnBas"
        Me.stb_EnBas.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.stb_EnBas.Size = New System.Drawing.Size(752, 27)
        Me.stb_EnBas.TabIndex = 0
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        '
        'pnl_View
        '
        Me.pnl_View.Controls.Add(Me.GroupBox2)
        Me.pnl_View.Controls.Add(Me.WebView21)
        Me.pnl_View.Controls.Add(Me.PictureNavDroit)
        Me.pnl_View.Controls.Add(Me.PictureNavGauche)
        Me.pnl_View.Controls.Add(Me.PictureNavDroitOff)
        Me.pnl_View.Controls.Add(Me.PictureNavGaucheOff)
        Me.pnl_View.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_View.Location = New System.Drawing.Point(0, 82)
        Me.pnl_View.Name = "pnl_View"
        Me.pnl_View.Size = New System.Drawing.Size(752, 602)
        Me.pnl_View.TabIndex = 5
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.ForeColor = System.Drawing.Color.SlateGray
        Me.GroupBox2.Location = New System.Drawing.Point(134, 111)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(485, 85)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(94, 98)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "bbbbb"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(123, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Notice importée avec succès"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WebView21
        '
        Me.WebView21.CreationProperties = Nothing
        Me.WebView21.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebView21.Location = New System.Drawing.Point(0, 0)
        Me.WebView21.Name = "WebView21"
        Me.WebView21.Size = New System.Drawing.Size(752, 602)
        Me.WebView21.TabIndex = 5
        Me.WebView21.ZoomFactor = 1.0R
        '
        'PictureNavDroit
        '
        Me.PictureNavDroit.AccessibleDescription = "suivant"
        Me.PictureNavDroit.AccessibleName = "suivant"
        Me.PictureNavDroit.Image = CType(resources.GetObject("PictureNavDroit.Image"), System.Drawing.Image)
        Me.PictureNavDroit.Location = New System.Drawing.Point(54, 67)
        Me.PictureNavDroit.Name = "PictureNavDroit"
        Me.PictureNavDroit.Size = New System.Drawing.Size(36, 24)
        Me.PictureNavDroit.TabIndex = 4
        Me.PictureNavDroit.TabStop = False
        Me.PictureNavDroit.Visible = False
        '
        'PictureNavGauche
        '
        Me.PictureNavGauche.AccessibleDescription = "précédent"
        Me.PictureNavGauche.AccessibleName = "précédent"
        Me.PictureNavGauche.ErrorImage = Nothing
        Me.PictureNavGauche.Image = CType(resources.GetObject("PictureNavGauche.Image"), System.Drawing.Image)
        Me.PictureNavGauche.InitialImage = Nothing
        Me.PictureNavGauche.Location = New System.Drawing.Point(12, 67)
        Me.PictureNavGauche.Name = "PictureNavGauche"
        Me.PictureNavGauche.Size = New System.Drawing.Size(36, 24)
        Me.PictureNavGauche.TabIndex = 3
        Me.PictureNavGauche.TabStop = False
        Me.PictureNavGauche.Visible = False
        '
        'PictureNavDroitOff
        '
        Me.PictureNavDroitOff.AccessibleDescription = "suivant"
        Me.PictureNavDroitOff.AccessibleName = "suivant"
        Me.PictureNavDroitOff.Image = CType(resources.GetObject("PictureNavDroitOff.Image"), System.Drawing.Image)
        Me.PictureNavDroitOff.Location = New System.Drawing.Point(54, 21)
        Me.PictureNavDroitOff.Name = "PictureNavDroitOff"
        Me.PictureNavDroitOff.Size = New System.Drawing.Size(36, 24)
        Me.PictureNavDroitOff.TabIndex = 2
        Me.PictureNavDroitOff.TabStop = False
        Me.PictureNavDroitOff.Visible = False
        '
        'PictureNavGaucheOff
        '
        Me.PictureNavGaucheOff.AccessibleDescription = "précédent"
        Me.PictureNavGaucheOff.AccessibleName = "précédent"
        Me.PictureNavGaucheOff.ErrorImage = Nothing
        Me.PictureNavGaucheOff.Image = CType(resources.GetObject("PictureNavGaucheOff.Image"), System.Drawing.Image)
        Me.PictureNavGaucheOff.InitialImage = Nothing
        Me.PictureNavGaucheOff.Location = New System.Drawing.Point(12, 21)
        Me.PictureNavGaucheOff.Name = "PictureNavGaucheOff"
        Me.PictureNavGaucheOff.Size = New System.Drawing.Size(36, 24)
        Me.PictureNavGaucheOff.TabIndex = 1
        Me.PictureNavGaucheOff.TabStop = False
        Me.PictureNavGaucheOff.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.ForeColor = System.Drawing.Color.SlateGray
        Me.GroupBox1.Location = New System.Drawing.Point(134, 102)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(485, 85)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(94, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 18)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "bbbbb"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(26, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(428, 18)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Import de la fiche en cours. Veuillez patienter svp..."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm_Navigateur
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(752, 711)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnl_View)
        Me.Controls.Add(Me.stb_EnBas)
        Me.Controls.Add(Me.pnl_Liens)
        Me.Controls.Add(Me.pnl_NavigMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frm_Navigateur"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.pnl_NavigMenu.ResumeLayout(False)
        Me.pnl_NavigMenu.PerformLayout()
        Me.pnl_BoutonOk.ResumeLayout(False)
        CType(Me.pct_Ok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Boutons.ResumeLayout(False)
        CType(Me.pct_Stop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_Home, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_Refresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_Back, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_Fwd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Liens.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_View.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.WebView21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureNavDroit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureNavGauche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureNavDroitOff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureNavGaucheOff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Sub ListerAdresse()
        Dim i As Integer = 0
        'si le fichier Adresse n'existe pas, il est créé (à l'installation)
        If System.IO.File.Exists(ListeAdresse) = False Then
            Ecrire = System.IO.File.CreateText(ListeAdresse)
            Ecrire.Close()

        End If
        'on alimente la combobox adresse du navigateur
        Lire = New System.IO.StreamReader(ListeAdresse)
        While Not (Lire.Peek = -1 Or i = 50)
            cbx_Adresse.Items.Add(Lire.ReadLine)
            i += 1
        End While
        Lire.Close()
    End Sub
End Class
