' Stand-in for System.Data.OleDb and the Jet OLE DB engine (Access .mdb files), which do not run here.
' The program's OleDb types are declared here, in that namespace, and hand every command on to SQLite
' through Mono.Data.Sqlite: the .mdb files that the build makes are SQLite databases. It reads
' "Data Source=" from the Jet connection string, binds ? and @name parameters by position as OleDb
' does, turns a date given as a string into a date, matches LIKE without regard to case, and
' rewrites the few Jet statements that SQLite lacks. A reader holds its rows in memory, so no lock
' outlives the command.
Imports System.Data.Common
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' Only some of OleDbType's members are declared, with the same numbers as in
    ''' System.Data.OleDb. Others, such as TinyInt and Guid, are not declared here.
    ''' </summary>
    Public Enum OleDbType
        Empty = 0
        SmallInt = 2
        [Integer] = 3
        [Single] = 4
        [Double] = 5
        Currency = 6
        [Date] = 7
        BSTR = 8
        [Boolean] = 11
        [Decimal] = 14
        BigInt = 20
        Binary = 128
        [Char] = 129
        WChar = 130
        Numeric = 131
        DBDate = 133
        DBTimeStamp = 135
        VarChar = 200
        LongVarChar = 201
        VarWChar = 202
        LongVarWChar = 203
        VarBinary = 204
        LongVarBinary = 205
    End Enum

    ''' <summary>Jet's LIKE: % and _ wildcards, [..] lists, case and accents' case ignored.</summary>
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetLike
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse args(1) Is Nothing OrElse TypeOf args(0) Is DBNull OrElse TypeOf args(1) Is DBNull Then Return Nothing
            Return If(Matches(Convert.ToString(args(0), CultureInfo.InvariantCulture), Convert.ToString(args(1), CultureInfo.InvariantCulture)), 1, 0)
        End Function

        Public Shared Function Matches(pattern As String, value As String) As Boolean
            Dim sb As New StringBuilder("^")
            Dim i As Integer = 0
            While i < pattern.Length
                Dim c As Char = pattern(i)
                If c = "%"c OrElse c = "*"c Then
                    sb.Append(".*")
                ElseIf c = "_"c Then
                    sb.Append(".")
                ElseIf c = "["c AndAlso pattern.IndexOf("]"c, i + 1) > i + 1 Then
                    Dim fin As Integer = pattern.IndexOf("]"c, i + 1)
                    Dim liste As String = pattern.Substring(i + 1, fin - i - 1)
                    If liste.StartsWith("!") Then liste = "^" & liste.Substring(1)
                    sb.Append("[").Append(liste.Replace("\", "\\")).Append("]")
                    i = fin
                Else
                    sb.Append(Regex.Escape(c.ToString()))
                End If
                i += 1
            End While
            sb.Append("$")
            Return Regex.IsMatch(value, sb.ToString(), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
        End Function
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Private Shared _fonctionsEnregistrees As Boolean
        Private _connectionString As String = ""
        Friend Inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = If(value, "")
            End Set
        End Property

        ''' <summary>The file named by "Data Source=" in the Jet connection string.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim m As Match = Regex.Match(_connectionString, "Data Source\s*=\s*([^;]*)", RegexOptions.IgnoreCase)
                If Not m.Success Then Return ""
                ' The path comes back without surrounding quotes, and its backslashes become the
                ' platform's separator. OleDbConnection gives the Data Source exactly as the
                ' connection string writes it.
                Return m.Groups(1).Value.Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This is a fixed value whether the connection is open or closed. OleDbConnection
                ' reports the provider's version and throws while the connection is closed.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub Open()
            If State = ConnectionState.Open Then Throw New InvalidOperationException("La connexion est déjà ouverte.")
            If Not _fonctionsEnregistrees Then
                SqliteFunction.RegisterFunction(GetType(JetLike))
                _fonctionsEnregistrees = True
            End If
            Dim fichier As String = DataSource
            If fichier = "" OrElse Not IO.File.Exists(fichier) Then
                Throw New OleDbException("Fichier introuvable : '" & fichier & "'.")
            End If
            Inner = New SqliteConnection("Data Source=" & fichier & ";Version=3;FailIfMissing=True;Pooling=False")
            Inner.Open()
            Using c As New SqliteCommand("PRAGMA busy_timeout = 5000", Inner)
                c.ExecuteNonQuery()
            End Using
        End Sub

        Public Overrides Sub Close()
            If Inner IsNot Nothing Then
                Inner.Close()
                Inner.Dispose()
                Inner = Nothing
            End If
        End Sub

        ' Disposing only closes: the program opens the same connection again afterwards.
        Protected Overrides Sub Dispose(disposing As Boolean)
            Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Public Shadows Function BeginTransaction() As DbTransaction
            Return BeginDbTransaction(IsolationLevel.Unspecified)
        End Function

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            ' The isolation level is ignored, and the SQLite transaction itself is returned rather
            ' than an OleDbTransaction. On a closed connection, Inner is Nothing, so there is no
            ' InvalidOperationException as OleDbConnection gives.
            Return Inner.BeginTransaction()
        End Function

        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function
    End Class

    Public Class OleDbException
        Inherits DbException

        Public Sub New(message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Private _oleDbType As OleDbType = OleDbType.VarWChar
        Private _typeDonne As Boolean

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Sub New(name As String, dataType As OleDbType)
            ParameterName = name
            OleDbType = dataType
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer)
            Me.New(name, dataType)
            Me.Size = size
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, sourceColumn As String)
            Me.New(name, dataType, size)
            Me.SourceColumn = sourceColumn
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, direction As ParameterDirection, precision As Byte, scale As Byte,
                       sourceColumn As String, sourceVersion As DataRowVersion, sourceColumnNullMapping As Boolean, value As Object)
            Me.New(name, dataType, size, sourceColumn)
            Me.Direction = direction
            Me.Precision = precision
            Me.Scale = scale
            Me.SourceVersion = sourceVersion
            Me.SourceColumnNullMapping = sourceColumnNullMapping
            Me.Value = value
        End Sub

        Public Property OleDbType As OleDbType
            Get
                Return _oleDbType
            End Get
            Set(value As OleDbType)
                _oleDbType = value
                _typeDonne = True
            End Set
        End Property

        Friend ReadOnly Property EstDate As Boolean
            Get
                Return _typeDonne AndAlso (_oleDbType = OleDbType.Date OrElse _oleDbType = OleDbType.DBDate OrElse _oleDbType = OleDbType.DBTimeStamp)
            End Get
        End Property

        ''' <summary>
        ''' These are plain stored values. Setting DbType leaves OleDbType as it was, and the
        ''' reverse, whereas OleDbParameter changes each one with the other.
        ''' </summary>
        Public Overrides Property DbType As DbType = DbType.String
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object
        Public Shadows Property Precision As Byte
        Public Shadows Property Scale As Byte

        ''' <summary>
        ''' This only forgets that a type was given, so EstDate turns false while OleDbType keeps
        ''' its value. OleDbParameter goes back to inferring the type from Value.
        ''' </summary>
        Public Overrides Sub ResetDbType()
            _typeDonne = False
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _liste As New List(Of OleDbParameter)

        Public Overloads Function Add(p As OleDbParameter) As OleDbParameter
            _liste.Add(p)
            Return p
        End Function

        Public Overloads Function Add(name As String, dataType As OleDbType) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType))
        End Function

        Public Overloads Function Add(name As String, dataType As OleDbType, size As Integer) As OleDbParameter
            Return Add(New OleDbParameter(name, dataType, size))
        End Function

        Public Function AddWithValue(name As String, value As Object) As OleDbParameter
            Return Add(New OleDbParameter(name, value))
        End Function

        Default Public Shadows Property Item(index As Integer) As OleDbParameter
            Get
                Return _liste(index)
            End Get
            Set(value As OleDbParameter)
                _liste(index) = value
            End Set
        End Property

        ''' <summary>
        ''' An unknown name gives IndexOf -1, so the list throws ArgumentOutOfRangeException.
        ''' OleDbParameterCollection throws IndexOutOfRangeException instead.
        ''' </summary>
        Default Public Shadows Property Item(name As String) As OleDbParameter
            Get
                Return _liste(IndexOf(name))
            End Get
            Set(value As OleDbParameter)
                _liste(IndexOf(name)) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _liste.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _liste
            End Get
        End Property

        ''' <summary>
        ''' Nothing is added as it stands, and one parameter may sit in several collections.
        ''' OleDbParameterCollection throws in both cases.
        ''' </summary>
        Public Overrides Function Add(value As Object) As Integer
            _liste.Add(CType(value, OleDbParameter))
            Return _liste.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            _liste.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return _liste.Contains(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_liste, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _liste.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _liste.IndexOf(TryCast(value, OleDbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _liste.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            _liste.Insert(index, CType(value, OleDbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            _liste.Remove(TryCast(value, OleDbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _liste.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            _liste.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _liste(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return _liste(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _liste(index) = CType(value, OleDbParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _liste(IndexOf(parameterName)) = CType(value, OleDbParameter)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly _parametres As New OleDbParameterCollection()

        Public Sub New()
        End Sub

        Public Sub New(commandText As String)
            Me.CommandText = commandText
        End Sub

        Public Sub New(commandText As String, connection As OleDbConnection)
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Public Overrides Property CommandText As String = ""
        ''' <summary>
        ''' CommandTimeout is stored but never handed to the SQLite command, so no command times out
        ''' on it.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer = 30
        ''' <summary>
        ''' CommandType is never read: each command runs its CommandText as SQL text, including
        ''' StoredProcedure and TableDirect.
        ''' </summary>
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None
        Public Shadows Property Connection As OleDbConnection
        ''' <summary>
        ''' Transaction is kept but never given to the SQLite command. Nothing checks it against a
        ''' transaction pending on the connection, which OleDbCommand requires before it executes.
        ''' </summary>
        Public Shadows Property Transaction As DbTransaction

        Public Shadows ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parametres
            End Get
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Connection
            End Get
            Set(value As DbConnection)
                Connection = CType(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parametres
            End Get
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return Transaction
            End Get
            Set(value As DbTransaction)
                Transaction = value
            End Set
        End Property

        ''' <summary>
        ''' Cancel and Prepare do nothing here. Traduire rewrites and binds the command afresh at
        ''' each execution.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Using c As SqliteCommand = Traduire()
                Try
                    Return c.ExecuteNonQuery()
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End Using
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Using r As OleDbDataReader = ExecuteReader()
                If r.Read() AndAlso r.FieldCount > 0 Then Return r.GetValue(0)
                Return Nothing
            End Using
        End Function

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Dim table As New DataTable()
            Using c As SqliteCommand = Traduire()
                Try
                    Using r As SqliteDataReader = c.ExecuteReader()
                        For i As Integer = 0 To r.FieldCount - 1
                            Dim nom As String = r.GetName(i)
                            ' A repeated column name gets underscores: columns a, a become a and
                            ' a_. OleDbDataReader keeps both names as returned.
                            While table.Columns.Contains(nom)
                                nom &= "_"
                            End While
                            table.Columns.Add(nom, GetType(Object)).ExtendedProperties("Type") = r.GetFieldType(i)
                        Next
                        While r.Read()
                            Dim valeurs(r.FieldCount - 1) As Object
                            r.GetValues(valeurs)
                            table.Rows.Add(valeurs)
                        End While
                    End Using
                Catch ex As SqliteException
                    Throw New OleDbException(ex.Message, ex)
                End Try
            End Using
            ' With CloseConnection, the connection closes as soon as the rows are in memory,
            ' before the reader is even returned. OleDbDataReader closes it only when the reader
            ' itself is closed.
            If (behavior And CommandBehavior.CloseConnection) <> 0 Then Connection.Close()
            Return New OleDbDataReader(table)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return ExecuteReader(behavior)
        End Function

        ''' <summary>The SQLite command for this Jet command: SQL rewritten, parameters bound by position.</summary>
        Private Function Traduire() As SqliteCommand
            If Connection Is Nothing OrElse Connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("ExecuteReader : la propriété Connection n'a pas été initialisée ou la connexion est fermée.")
            End If
            Dim colonnes As New List(Of String)
            Dim sql As String = JetVersSqlite(CommandText, colonnes)
            Dim c As New SqliteCommand(sql, Connection.Inner)
            Dim datesDeLaTable As HashSet(Of String) = ColonnesDate(Connection.Inner, sql)
            For i As Integer = 0 To _parametres.Count - 1
                Dim p As OleDbParameter = _parametres(i)
                Dim v As Object = If(p.Value, DBNull.Value)
                Dim colonne As String = If(i < colonnes.Count, colonnes(i), Nothing)
                If TypeOf v Is String AndAlso (p.EstDate OrElse (colonne IsNot Nothing AndAlso datesDeLaTable.Contains(colonne))) Then
                    Dim d As Date
                    If Date.TryParse(CStr(v), CultureInfo.CurrentCulture, DateTimeStyles.None, d) Then
                        v = d
                    ElseIf CStr(v).Trim() = "" Then
                        v = DBNull.Value
                    End If
                ElseIf TypeOf v Is Boolean Then
                    v = If(CBool(v), -1, 0)
                End If
                c.Parameters.Add(New SqliteParameter() With {.Value = v})
            Next
            Return c
        End Function

        ''' <summary>The date columns of the table that an INSERT or UPDATE writes to.</summary>
        Private Shared Function ColonnesDate(cnx As SqliteConnection, sql As String) As HashSet(Of String)
            Dim resultat As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Dim m As Match = Regex.Match(sql, "^\s*(?:INSERT\s+INTO|UPDATE)\s+[\[`]?([^\s\[\]`(]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Return resultat
            Using c As New SqliteCommand("PRAGMA table_info(""" & m.Groups(1).Value.Replace("""", "") & """)", cnx)
                Using r As SqliteDataReader = c.ExecuteReader()
                    While r.Read()
                        If Convert.ToString(r("type")).ToUpperInvariant().Contains("DATE") Then resultat.Add(Convert.ToString(r("name")))
                    End While
                End Using
            End Using
            Return resultat
        End Function

        ''' <summary>
        ''' Rewrites Jet SQL for SQLite: @name placeholders become ?, ADD ... autoincrement numbers the
        ''' existing rows, "&gt; ANY (SELECT x" becomes "&gt; (SELECT MIN(x)", and DELETE's table alias is
        ''' given with AS. colonnes receives, for each placeholder, the column it is written to or compared
        ''' with where the text says so.
        ''' </summary>
        Public Shared Function JetVersSqlite(jet As String, colonnes As List(Of String)) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < jet.Length
                Dim c As Char = jet(i)
                If c = "'"c OrElse c = """"c OrElse c = "["c OrElse c = "`"c Then
                    Dim fin As Char = If(c = "["c, "]"c, c)
                    Dim j As Integer = jet.IndexOf(fin, i + 1)
                    If j < 0 Then j = jet.Length - 1
                    sb.Append(jet, i, j - i + 1)
                    i = j + 1
                    Continue While
                End If
                If c = "?"c OrElse (c = "@"c AndAlso i + 1 < jet.Length AndAlso (Char.IsLetterOrDigit(jet(i + 1)) OrElse jet(i + 1) = "_"c)) Then
                    Dim avant As Match = Regex.Match(sb.ToString(), "[\[`]?([\p{L}\w ]*?)[\]`]?\s*(=|<>|<|>|<=|>=|\bLIKE)\s*$", RegexOptions.IgnoreCase)
                    colonnes.Add(If(avant.Success, avant.Groups(1).Value.Trim(), Nothing))
                    sb.Append("?"c)
                    i += 1
                    If c = "@"c Then
                        While i < jet.Length AndAlso (Char.IsLetterOrDigit(jet(i)) OrElse jet(i) = "_"c)
                            i += 1
                        End While
                    End If
                    Continue While
                End If
                sb.Append(c)
                i += 1
            End While
            Dim sql As String = sb.ToString()

            ' INSERT INTO t (a, b, ...) VALUES (?, ?, ...): each placeholder goes to its column.
            Dim ins As Match = Regex.Match(sql, "^\s*INSERT\s+INTO\s+\S+\s*\(([^)]*)\)\s*VALUES\s*\(([^)]*)\)", RegexOptions.IgnoreCase)
            If ins.Success Then
                Dim noms() As String = ins.Groups(1).Value.Split(","c)
                Dim valeurs() As String = ins.Groups(2).Value.Split(","c)
                Dim k As Integer = 0
                For n As Integer = 0 To Math.Min(noms.Length, valeurs.Length) - 1
                    If valeurs(n).Trim() = "?" AndAlso k < colonnes.Count Then
                        colonnes(k) = noms(n).Trim().Trim("["c, "]"c, "`"c)
                        k += 1
                    End If
                Next
            End If

            Dim auto As Match = Regex.Match(sql, "^\s*ALTER\s+TABLE\s+(\S+)\s+ADD\s+(?:COLUMN\s+)?(\S+)\s+(?:autoincrement|counter)\s*;?\s*$", RegexOptions.IgnoreCase)
            If auto.Success Then
                Return "ALTER TABLE " & auto.Groups(1).Value & " ADD " & auto.Groups(2).Value & " INTEGER; UPDATE " &
                    auto.Groups(1).Value & " SET " & auto.Groups(2).Value & " = rowid;"
            End If
            sql = Regex.Replace(sql, ">\s*ANY\s*\(\s*SELECT\s+([^\s,]+)\s+FROM", "> (SELECT MIN($1) FROM", RegexOptions.IgnoreCase)
            sql = Regex.Replace(sql, "^(\s*DELETE\s+FROM\s+\w+)\s+(?!WHERE\b)(\w+)\s+WHERE\b", "$1 AS $2 WHERE", RegexOptions.IgnoreCase)
            Return sql
        End Function
    End Class

    ''' <summary>The rows a command returned, read from memory.</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader

        Private ReadOnly _table As DataTable
        Private ReadOnly _lecteur As DataTableReader

        Friend Sub New(table As DataTable)
            _table = table
            _lecteur = table.CreateDataReader()
        End Sub

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return _lecteur(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return _lecteur(name)
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _table.Columns.Count
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _table.Rows.Count > 0
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _lecteur.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                ' This is always -1, even when an INSERT or UPDATE runs through ExecuteReader.
                ' OleDbDataReader reports the rows changed.
                Return -1
            End Get
        End Property

        Public Overrides Sub Close()
            _lecteur.Close()
        End Sub

        ''' <summary>
        ''' These getters convert the value with Convert, so GetInt32 on a stored Long 5 gives 5 and
        ''' GetBoolean on -1 gives True. OleDbDataReader throws InvalidCastException when the column
        ''' is of another type.
        ''' </summary>
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(_lecteur(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(_lecteur(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return _lecteur.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(_lecteur(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return _lecteur.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        ''' <summary>
        ''' This gives the .NET type's name, such as Int64. OleDbDataReader gives the provider's
        ''' type name, such as DBTYPE_I4.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return GetFieldType(ordinal).Name
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(_lecteur(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(_lecteur(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(_lecteur(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _lecteur.GetEnumerator()
        End Function

        ''' <summary>
        ''' The type is that of the column's first non-null value, so it follows what was read. A
        ''' column of only NULLs falls back to the SQLite type noted when the table was filled, then
        ''' to Object. OleDbDataReader reports the column's declared type.
        ''' </summary>
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            For Each r As DataRow In _table.Rows
                If Not TypeOf r(ordinal) Is DBNull Then Return r(ordinal).GetType()
            Next
            Return If(TryCast(_table.Columns(ordinal).ExtendedProperties("Type"), Type), GetType(Object))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(_lecteur(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return CType(_lecteur(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(_lecteur(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(_lecteur(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(_lecteur(ordinal))
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return _table.Columns(ordinal).ColumnName
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return _lecteur.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Convert.ToString(_lecteur(ordinal))
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return _lecteur.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Return _lecteur.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return _lecteur.IsDBNull(ordinal)
        End Function

        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides Function Read() As Boolean
            Return _lecteur.Read()
        End Function

        ''' <summary>
        ''' Only ColumnName, ColumnOrdinal and DataType are filled. OleDbDataReader's schema table
        ''' has many more columns, such as ColumnSize, IsKey and AllowDBNull.
        ''' </summary>
        Public Overrides Function GetSchemaTable() As DataTable
            Dim schema As New DataTable("SchemaTable")
            schema.Columns.Add("ColumnName", GetType(String))
            schema.Columns.Add("ColumnOrdinal", GetType(Integer))
            schema.Columns.Add("DataType", GetType(Type))
            For i As Integer = 0 To FieldCount - 1
                schema.Rows.Add(GetName(i), i, GetFieldType(i))
            Next
            Return schema
        End Function
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, connection As OleDbConnection)
            Me.SelectCommand = New OleDbCommand(selectCommandText, connection)
        End Sub

        Public Sub New(selectCommandText As String, connectionString As String)
            Me.New(selectCommandText, New OleDbConnection(connectionString))
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As OleDbCommand
            Get
                Return CType(MyBase.InsertCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return CType(MyBase.UpdateCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As OleDbCommand
            Get
                Return CType(MyBase.DeleteCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property
    End Class

End Namespace
