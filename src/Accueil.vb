' Declares, for the partial form class Accueil, the Windows Forms controls, the typed-dataset
' components for MonnaieDBDataSet, and a block of public state fields. Controls declared
' WithEvents can have handlers attached through Handles clauses elsewhere in the class. Every
' public field is plain instance state that any code holding a reference to the form can read or
' write. No field is initialized here, so each one starts at its type's default value: False, zero
' or Nothing.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Resources
Imports System.Net
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json.Linq

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Accueil

    ''' <summary>
    ''' Holds components owned by the form and stays Nothing until it is assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A WithEvents field sends its events to methods that declare Handles on it, and assigning a
    ''' new object to the field moves those handlers to the new object automatically.
    ''' </summary>
    Friend WithEvents CouleurTableAdapter As MonnaieDBDataSetTableAdapters.CouleurTableAdapter
    Friend WithEvents AversPictureBox As PictureBox
    Friend WithEvents DateBindingSource As BindingSource
    Friend WithEvents DateTableAdapter As MonnaieDBDataSetTableAdapters.DateTableAdapter
    ''' <summary>
    ''' The two Pays binding sources are separate objects, so each keeps its own current position
    ''' and filter even when both read the same data.
    ''' </summary>
    Friend WithEvents PaysBindingSource2 As BindingSource
    Friend WithEvents PaysBindingSource1 As BindingSource
    Friend WithEvents SQLQueryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Friend WithEvents TableauRécapitulatifToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    ''' <summary>
    ''' Events of this print document reach the class through WithEvents, so page rendering runs in
    ''' whichever method declares Handles MyPrintDocument.
    ''' </summary>
    Friend WithEvents MyPrintDocument As Printing.PrintDocument
    Friend WithEvents QuantitéTextBox As TextBox
    Friend WithEvents AperçuAvantImpressionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Button6 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents txtBoxPosition As TextBox
    Friend WithEvents txtboxRangee As TextBox
    Friend WithEvents TxtBoxPage As TextBox
    Friend WithEvents txtboxPoid As TextBox
    Friend WithEvents TxtboxDiametre As TextBox
    Friend WithEvents CheckBoxPossession As CheckBox
    Friend WithEvents CategorieBindingSource As BindingSource
    Friend WithEvents CategorieTableAdapter As MonnaieDBDataSetTableAdapters.CategorieTableAdapter
    Friend WithEvents EtatBindingSource As BindingSource
    Friend WithEvents EtatTableAdapter As MonnaieDBDataSetTableAdapters.EtatTableAdapter
    Friend WithEvents CheckBoxPercee As CheckBox
    Friend WithEvents TextBoxClasseur As TextBox
    Friend WithEvents ComboBoxCategorie As ComboBox
    Friend WithEvents TextBoxParticularite As TextBox
    Friend WithEvents ComboBoxEtat As ComboBox
    Friend WithEvents TextBoxGraveur As TextBox
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents TxtBoxDateAcq As TextBox
    Friend WithEvents ValeurEstimeeTextBox As TextBox
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents PaysLabel As Label
    Friend WithEvents DevisesLabel As Label
    Friend WithEvents MatièreLabel As Label
    Friend WithEvents EpoqueLabel As Label
    Friend WithEvents NotesLabel As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ToolStripNewVersionDispo As ToolStripStatusLabel
    Friend WithEvents GénérerFichierImageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As ToolStripSeparator
    Friend WithEvents ImporterViaLeCodeBarreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As ToolStripSeparator
    Friend WithEvents ImporterViaCodeBarreToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents CouverturesMosaïqueToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DecitrefrToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton4 As ToolStripButton
    Friend WithEvents CompacterLaBaseDeDonnéesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripSeparator
    Friend WithEvents BtAvers As Button
    Friend WithEvents Button_Sup_Image As Button
    Friend WithEvents Button_Paste As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem24 As ToolStripMenuItem
    Friend WithEvents CollerLimageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SupprimerLimageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents SupprimerTSMenu As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem27 As ToolStripSeparator
    Friend WithEvents DupliquerTSMenu As ToolStripMenuItem
    Friend WithEvents DeplacerTSMenu As ToolStripMenuItem
    Friend WithEvents TransfererTSMenu As ToolStripMenuItem
    Friend WithEvents QuestionsFréquentesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem20 As ToolStripSeparator
    Friend WithEvents ChercherImageDeLaCouvertureToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RechercherLimageToolStripMenuItem As ToolStripMenuItem

#Region "DECLARATIONS"
    ''' <summary>
    ''' Not WithEvents, so any events it raises would need AddHandler, and it is Nothing until an
    ''' instance is created.
    ''' </summary>
    Private MyDataGridViewPrinter As DataGridViewPrinter
    ''' <summary>
    ''' Dim at class level is Private, the same access as the Private fields around it.
    ''' </summary>
    Dim chaine1 As String

    'DECLARATIONS

    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    'DECLARATION DES VARIABLES

    Public RECHARGER_PAYS As Boolean
    ''' <summary>
    ''' These Boolean flags start as False, so each stays cleared until some code sets it.
    ''' </summary>
    Public RECHARGER_DEVISE As Boolean
    Public RECHARGER_CATEGORIE As Boolean
    Public RECHARGER_ETAT As Boolean
    Public RECHARGER_COULEUR As Boolean
    Public RECHARGER_MATIERE As Boolean
    Public CHAMPS_FILTRE As String
    Public VALEUR_FILTRE As String
    Public CHAMPS_FILTRE_RECAP As String
    Public VALEUR_FILTRE_RECAP As String
    ''' <summary>
    ''' These defaults are held as strings, so any numeric or Boolean use needs an explicit
    ''' conversion, and before assignment they are Nothing.
    ''' </summary>
    Public NBEXEMPLAIRES_DEFAUT As String
    Public POSSESSION_DEFAUT As String
    Public PARTICULARITE_DEFAUT As String
    Public AACHETER_DEFAUT As String
    Public DATE_DEFAUT As String
    Public SYMBOLE_DEVISE As String
    Public NUMERO_THEME As Integer
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until a ReDim or an assignment sizes it,
    ''' and indexing it earlier throws NullReferenceException.
    ''' </summary>
    Public COLONNES_A_EXPORTER() As Boolean
    Public MODE_AFFICHAGE_IMAGE As String
    Public AFFICHAGE_BORDURE_IMAGE As Boolean
    Public HAUTEUR_IMAGE As Integer
    Public LARGEUR_IMAGE As Integer
    Public BACK_COULEUR_IMAGE As String
    ''' <summary>
    ''' One As clause covers both names, so STATUT2 is also Int16, limited to -32768 through 32767.
    ''' </summary>
    Public STATUTLICENCE, STATUT2 As Int16
    Public FLAGSUP As String

    ''' <summary>
    ''' A single As String applies to all four names in this declaration, and likewise on the next
    ''' line.
    ''' </summary>
    Public LIBELLE_NBPAGES, LIBELLE_APPRECIATION, LIBELLE_DATEACQUISITION, LIBELLE_NOTESPERSO As String
    Public LIBELLE_NBEXEMPLAIRES, LIBELLE_PARTICULARITE, LIBELLE_MOTSCLES As String
    Public FLAG_SUP_ADD As Boolean
    Public DERNIERE_RECHERCHE As String
    Public SPAYS As String
    Public SPOSSESSION1 As String
    Public SPOSSESSION2 As String
    Public STHEME As String
    Public SDESIGNATION As String
    Public SANNEE As String
    Public SDOUBLE1 As String
    Public SDOUBLE2 As String
    Public SPRETE1 As String
    Public SPRETE2 As String
    Public SREF As String
    Public SSTATUT As String
    Public LIEN_VISIBLE As Boolean
    Public NOM_WELVIVIA_COURANTE As String
    ''' <summary>
    ''' These form references hold Nothing until assigned, so callers must test for Nothing before
    ''' using them.
    ''' </summary>
    Public FrmNAV As frm_Navigateur
    Public CNXSTRING As String
    Public REDESSINER As Boolean
    Public DRAG_COLONNE As Boolean
    Public DEMARRAGE As Boolean
    Public AR As String
    Public AC As String

    Public VCOMP As Boolean
    Public ENCREATION As Boolean
    Public LANCEUNIQUE As Integer
    ''' <summary>
    ''' Int32 is the same type as Integer, so this field mixes freely with the other Integer fields.
    ''' </summary>
    Public WINDOWS_STATE As Int32
    Public LIAISON_IMAGE As Boolean
    Public SAVE_IMAGE As Boolean
    Public NBENVOI As Integer

    Public VERSION_COURANTE As String
    ''' <summary>
    ''' As Int16, these reference dimensions cannot exceed 32767, and larger values overflow on
    ''' assignment.
    ''' </summary>
    Public LARGEUR_REF As Int16
    Public HAUTEUR_REF As Int16

    ''' <summary>
    ''' Single keeps about seven significant digits, which is enough for scale units but not for
    ''' exact decimal values.
    ''' </summary>
    Public UNITE_H As Single
    Public UNITE_V As Single
    Public FENETRE_IMPORTATION_INVISIBLE As Boolean
    Public RESTAURE_EXIT As Boolean

    Public ORIGINE_LANCRECAP As String
    ''' <summary>
    ''' As a private field without WithEvents, its download events need AddHandler, and it is
    ''' Nothing until a WebClient is created.
    ''' </summary>
    Private webClient As WebClient

    Public TEST_BLOCAGE_CONN As Boolean
    Public CHAINE_CONNECTEUR As String

    Public STRINGSORT As String
    Public RESETSORT As Boolean
    ''' <summary>
    ''' Like COLONNES_A_EXPORTER, this array has no bounds until a ReDim or an assignment gives it
    ''' some.
    ''' </summary>
    Public ORDRE_EXCEL() As Integer
    Public TABLEUR_IMP As String
    Public TAILLE_POLICE As Integer
    Public NUMCOURANT As Integer
    Public POLICE As String
    Public COEFVERTICAL As Single
    Public SCALEFACTORX As Single
    Public SCALEFACTORY As Single
    ''' <summary>
    ''' RX and RY are Int64 while MouseX and MouseY are Integer, so copying RX into an Integer is a
    ''' narrowing conversion that fails above 2147483647.
    ''' </summary>
    Public RX As Int64
    Public RY As Int64
    Public NEW_VERSION As String


    Public FrmRecap As Recap

    ''' <summary>
    ''' Shared, so a single value exists for all Accueil instances and is reachable as
    ''' Accueil.MouseX without a form reference.
    ''' </summary>
    Public Shared MouseX As Integer
    Public Shared MouseY As Integer
    ''' <summary>
    ''' Starts as False, like every other Boolean field here.
    ''' </summary>
    Public DEJA_COMPACTEE As Boolean

    ''' <summary>
    ''' Both label strings are Nothing until assigned, so string operations on them before that
    ''' throw.
    ''' </summary>
    Public LAB1 As String
    Public LAB2 As String
#End Region


End Class
