Partial Class Accueil

    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TextBoxWelviviaCourante As System.Windows.Forms.TextBox
    Friend WithEvents SequenceBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SequenceTableAdapter As Welvivia.MonnaieDBDataSetTableAdapters.SequenceTableAdapter
    Friend WithEvents NameNuméro_Fiche As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CollectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NouvelleCollectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OuvrirUneCollectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SupprimerUneCollectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RéinitialiserLaBaseDeDonnéeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Public Sub New()
        RECHARGER_PAYS = False
        RECHARGER_DEVISE = False
        RECHARGER_CATEGORIE = False
        RECHARGER_ETAT = False
        RECHARGER_COULEUR = False
        RECHARGER_MATIERE = False
        CHAMPS_FILTRE = "Afficher tout"
        VALEUR_FILTRE = ""
        CHAMPS_FILTRE_RECAP = "Afficher tout"
        VALEUR_FILTRE_RECAP = ""
        COLONNES_A_EXPORTER = New Boolean(50) {}
        STATUT2 = 0
        FLAG_SUP_ADD = False
        DERNIERE_RECHERCHE = ""
        FrmNAV = New frm_Navigateur()
        REDESSINER = False
        DRAG_COLONNE = False
        DEMARRAGE = True
        AR = ""
        AC = ""
        VCOMP = False
        ENCREATION = False
        LIAISON_IMAGE = True
        SAVE_IMAGE = False
        NBENVOI = 0
        VERSION_COURANTE = "4.50"
        LANCEUNIQUE = 0
        WINDOWS_STATE = 0
        FENETRE_IMPORTATION_INVISIBLE = False
        RESTAURE_EXIT = False
        ORIGINE_LANCRECAP = ""
        webClient = New System.Net.WebClient()
        TEST_BLOCAGE_CONN = False
        CHAINE_CONNECTEUR = ""
        STRINGSORT = ""
        RESETSORT = True
        ORDRE_EXCEL = New Integer(50) {}
        NEW_VERSION = ""
        FrmRecap = New Recap()
        DEJA_COMPACTEE = False
        LAB1 = ""
        LAB2 = ""
        InitializeComponent()
        Application.EnableVisualStyles()
        Application.DoEvents()
    End Sub

    Friend WithEvents BindingNavigatorAddNewItem As ToolStripSplitButton

    Friend WithEvents CHAPITRECOMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FRANCELOISIRSCOMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AmazoncomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents TextBoxCommentaires As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAacheter As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxDatePret As System.Windows.Forms.TextBox
    Friend WithEvents DateTimePicker2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ReversDataGridViewImageColumn As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Qtite2DataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DiametreOLDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PoidOLDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Possession2DataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Percee2DataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ValeurEstiméeOLDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PossessionOLDDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PerceeOLDDataGridViewCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents PrixAchatDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton

    Friend WithEvents ButtonEditer As System.Windows.Forms.Button

    Friend WithEvents txtLien As System.Windows.Forms.Label
    Friend WithEvents SaisieManuelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportDepuisInternetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents QuitterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Num As DataGridViewTextBoxColumn
    Friend WithEvents Titre As DataGridViewTextBoxColumn
End Class
