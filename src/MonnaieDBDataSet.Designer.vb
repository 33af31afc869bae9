Option Strict Off
Option Explicit On

''' <summary>
''' The typed DataSet of the book database: one table per table of DataBooksDB.mdb, with the
''' columns that the table adapters fill. No typed row members are used by the program.
''' </summary>
<Global.System.Serializable(),
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),
 Global.System.ComponentModel.ToolboxItem(True)>
Partial Public Class MonnaieDBDataSet
    Inherits Global.System.Data.DataSet

    Private tableMonnaie As MonnaieDataTable
    Private tablePays As ListeDataTable
    Private tableDevises As ListeDataTable
    Private tableMatière As ListeDataTable
    Private tableCouleur As ListeDataTable
    Private tableCategorie As ListeDataTable
    Private tableEtat As ListeDataTable
    Private tableSequence As SequenceDataTable
    Private tableDate As DateDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "MonnaieDBDataSet"
        Me.tableMonnaie = New MonnaieDataTable()
        Me.tablePays = New ListeDataTable("Pays")
        Me.tableDevises = New ListeDataTable("Devises")
        Me.tableMatière = New ListeDataTable("Matière")
        Me.tableCouleur = New ListeDataTable("Couleur")
        Me.tableCategorie = New ListeDataTable("Categorie")
        Me.tableEtat = New ListeDataTable("Etat")
        Me.tableSequence = New SequenceDataTable()
        Me.tableDate = New DateDataTable()
        For Each t As Global.System.Data.DataTable In New Global.System.Data.DataTable() {tableMonnaie, tablePays, tableDevises, tableMatière,
                                                                                       tableCouleur, tableCategorie, tableEtat, tableSequence, tableDate}
            MyBase.Tables.Add(t)
        Next
    End Sub

    Public ReadOnly Property Monnaie() As MonnaieDataTable
        Get
            Return Me.tableMonnaie
        End Get
    End Property

    Public ReadOnly Property Pays() As ListeDataTable
        Get
            Return Me.tablePays
        End Get
    End Property

    Public ReadOnly Property Devises() As ListeDataTable
        Get
            Return Me.tableDevises
        End Get
    End Property

    Public ReadOnly Property Matière() As ListeDataTable
        Get
            Return Me.tableMatière
        End Get
    End Property

    Public ReadOnly Property Couleur() As ListeDataTable
        Get
            Return Me.tableCouleur
        End Get
    End Property

    Public ReadOnly Property Categorie() As ListeDataTable
        Get
            Return Me.tableCategorie
        End Get
    End Property

    Public ReadOnly Property Etat() As ListeDataTable
        Get
            Return Me.tableEtat
        End Get
    End Property

    Public ReadOnly Property Sequence() As SequenceDataTable
        Get
            Return Me.tableSequence
        End Get
    End Property

    Public ReadOnly Property [Date]() As DateDataTable
        Get
            Return Me.tableDate
        End Get
    End Property

    ''' <summary>The books: 31 columns, in the order of MonnaieTableAdapter's command 0.</summary>
    <Global.System.Serializable()>
    Partial Public Class MonnaieDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("Monnaie")
            Dim texte As Type = GetType(String), entier As Type = GetType(Integer), jour As Type = GetType(Date)
            Dim colonnes As Object(,) = {
                {"Seq", entier}, {"COL_TYPE", texte}, {"Pays", texte}, {"Devises", texte}, {"Valeur estimée", texte},
                {"Matière", texte}, {"Epoque", texte}, {"Notes", texte}, {"Avers", GetType(Byte())}, {"NbTirage", texte},
                {"Qtite", entier}, {"Diametre", texte}, {"Poid", texte}, {"Page", entier}, {"Rangee", entier},
                {"Position", entier}, {"Possession", entier}, {"Categorie", texte}, {"DateAcquisition", jour},
                {"Particularite", texte}, {"Etat", texte}, {"Percee", entier}, {"Graveur", texte}, {"Perso", texte},
                {"Classeur", texte}, {"CommPerso", texte}, {"Aacheter", entier}, {"Prété", entier}, {"PrétéLe", jour},
                {"Année", texte}, {"Num1", entier}}
            For i As Integer = 0 To colonnes.GetUpperBound(0)
                Me.Columns.Add(New Global.System.Data.DataColumn(CStr(colonnes(i, 0)), CType(colonnes(i, 1), Type), Nothing, Global.System.Data.MappingType.Element))
            Next
        End Sub
    End Class

    ''' <summary>A reference list: one text column named like its table.</summary>
    <Global.System.Serializable()>
    Partial Public Class ListeDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New(nom As String)
            MyBase.New(nom)
            Me.Columns.Add(New Global.System.Data.DataColumn(nom, GetType(String), Nothing, Global.System.Data.MappingType.Element))
        End Sub
    End Class

    ''' <summary>The last number given in each library.</summary>
    <Global.System.Serializable()>
    Partial Public Class SequenceDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("Sequence")
            Me.Columns.Add("Seq", GetType(Integer))
            Me.Columns.Add("COL_TYPE", GetType(String))
            Me.Columns.Add("Commentaire", GetType(String))
        End Sub
    End Class

    <Global.System.Serializable()>
    Partial Public Class DateDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("Date")
            Me.Columns.Add("Date", GetType(Date))
        End Sub
    End Class
End Class
