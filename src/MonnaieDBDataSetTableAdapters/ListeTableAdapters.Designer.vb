Option Strict Off
Option Explicit On

Namespace MonnaieDBDataSetTableAdapters

    ''' <summary>
    ''' What the generated adapters of the reference lists share: a connection, ClearBeforeFill and
    ''' Fill, which reads the whole table.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),
     Global.System.ComponentModel.ToolboxItem(True)>
    Public MustInherit Class TableAdapterDeListe
        Inherits Global.System.ComponentModel.Component

        Private ReadOnly _table As String
        Private _adapter As Global.System.Data.OleDb.OleDbDataAdapter
        Private _connection As Global.System.Data.OleDb.OleDbConnection

        Protected Sub New(table As String)
            MyBase.New()
            _table = table
            Me.ClearBeforeFill = True
        End Sub

        Public Property ClearBeforeFill() As Boolean

        Friend Property Connection() As Global.System.Data.OleDb.OleDbConnection
            Get
                If (Me._connection Is Nothing) Then
                    Me._connection = New Global.System.Data.OleDb.OleDbConnection(MonnaieTableAdapter.ChaineConnexionParDefaut())
                End If
                Return Me._connection
            End Get
            Set(value As Global.System.Data.OleDb.OleDbConnection)
                Me._connection = value
            End Set
        End Property

        Protected Friend ReadOnly Property Adapter() As Global.System.Data.OleDb.OleDbDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me._adapter = New Global.System.Data.OleDb.OleDbDataAdapter()
                    Dim tableMapping As New Global.System.Data.Common.DataTableMapping("Table", _table)
                    Me._adapter.TableMappings.Add(tableMapping)
                End If
                Me._adapter.SelectCommand = New Global.System.Data.OleDb.OleDbCommand("SELECT * FROM `" & _table & "` ORDER BY 1", Me.Connection)
                Return Me._adapter
            End Get
        End Property

        Public Overloads Overridable Function Fill(ByVal dataTable As Global.System.Data.DataTable) As Integer
            If (Me.ClearBeforeFill = True) Then
                dataTable.Clear()
            End If
            Return Me.Adapter.Fill(dataTable)
        End Function

        ''' <summary>Runs a command of the table on this adapter's connection, as the generated methods do.</summary>
        Protected Function Executer(sql As String, scalaire As Boolean, ParamArray valeurs() As Object) As Object
            Dim command As New Global.System.Data.OleDb.OleDbCommand(sql, Me.Connection)
            For Each v As Object In valeurs
                command.Parameters.AddWithValue("?", If(v, Global.System.DBNull.Value))
            Next
            Dim previousConnectionState As Global.System.Data.ConnectionState = command.Connection.State
            If ((command.Connection.State And Global.System.Data.ConnectionState.Open) <> Global.System.Data.ConnectionState.Open) Then
                command.Connection.Open()
            End If
            Try
                If scalaire Then Return command.ExecuteScalar()
                Return command.ExecuteNonQuery()
            Finally
                If (previousConnectionState = Global.System.Data.ConnectionState.Closed) Then
                    command.Connection.Close()
                End If
            End Try
        End Function
    End Class

    Public Class PaysTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Pays")
        End Sub
    End Class

    Public Class DevisesTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Devises")
        End Sub
    End Class

    Public Class MatièreTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Matière")
        End Sub
    End Class

    Public Class CouleurTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Couleur")
        End Sub
    End Class

    Public Class CategorieTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Categorie")
        End Sub
    End Class

    Public Class EtatTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Etat")
        End Sub
    End Class

    ''' <summary>Table Date is bound by name only and never filled.</summary>
    Public Class DateTableAdapter
        Inherits TableAdapterDeListe
        Public Sub New()
            MyBase.New("Date")
        End Sub
    End Class

    ''' <summary>The last number given in each library (COL_TYPE).</summary>
    Public Class SequenceTableAdapter
        Inherits TableAdapterDeListe

        Public Sub New()
            MyBase.New("Sequence")
        End Sub

        ''' <summary>The library's last number; empty when the library has no row.</summary>
        Public Overridable Function MaxSeq(ByVal COL_TYPE As String) As Global.System.Nullable(Of Integer)
            Dim valeur As Object = Executer("SELECT MAX(Seq) FROM `Sequence` WHERE (`COL_TYPE` = ?)", True, COL_TYPE)
            If valeur Is Nothing OrElse TypeOf valeur Is Global.System.DBNull Then Return New Global.System.Nullable(Of Integer)()
            Return New Global.System.Nullable(Of Integer)(CType(valeur, Integer))
        End Function

        Public Overridable Function CreerNewCollection(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String, ByVal Commentaire As String) As Integer
            Return Executer("INSERT INTO `Sequence` (`Seq`, `COL_TYPE`, `Commentaire`) VALUES (?, ?, ?)", False, Seq, COL_TYPE, Commentaire)
        End Function

        Public Overridable Function MettreAJourSequence(ByVal Seq As Global.System.Nullable(Of Integer), ByVal Original_COL_TYPE As String) As Integer
            Return Executer("UPDATE `Sequence` SET `Seq` = ? WHERE (`COL_TYPE` = ?)", False, Seq, Original_COL_TYPE)
        End Function

        Public Overridable Function RenommerSequence(ByVal COL_TYPE As String, ByVal Commentaire As String, ByVal Original_COL_TYPE As String) As Integer
            Return Executer("UPDATE `Sequence` SET `COL_TYPE` = ?, `Commentaire` = ? WHERE (`COL_TYPE` = ?)", False, COL_TYPE, Commentaire, Original_COL_TYPE)
        End Function

        Public Overridable Function DeleteWelvivia(ByVal Original_COL_TYPE As String) As Integer
            Return Executer("DELETE FROM `Sequence` WHERE (`COL_TYPE` = ?)", False, Original_COL_TYPE)
        End Function
    End Class

End Namespace
