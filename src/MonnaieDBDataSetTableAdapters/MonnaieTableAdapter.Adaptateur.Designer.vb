Option Strict Off
Option Explicit On

Namespace MonnaieDBDataSetTableAdapters

    ''' <summary>
    ''' The rest of the generated adapter of table Monnaie: connection, data adapter and its Insert,
    ''' Update and Delete commands, and one method for each command of CommandCollection that the
    ''' program calls.
    ''' </summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),
     Global.System.ComponentModel.ToolboxItem(True)>
    Partial Public Class MonnaieTableAdapter

        Private WithEvents _adapter As Global.System.Data.OleDb.OleDbDataAdapter
        Private _connection As Global.System.Data.OleDb.OleDbConnection
        Private _commandCollection() As Global.System.Data.OleDb.OleDbCommand
        Private _clearBeforeFill As Boolean

        ''' <summary>The columns of table Monnaie, their OleDb type and size, in the order of command 0.</summary>
        Friend Shared ReadOnly Colonnes As Object(,) = {
            {"Seq", Global.System.Data.OleDb.OleDbType.[Integer], 0}, {"COL_TYPE", Global.System.Data.OleDb.OleDbType.WChar, 50},
            {"Pays", Global.System.Data.OleDb.OleDbType.WChar, 200}, {"Devises", Global.System.Data.OleDb.OleDbType.WChar, 200},
            {"Valeur estimée", Global.System.Data.OleDb.OleDbType.WChar, 50}, {"Matière", Global.System.Data.OleDb.OleDbType.WChar, 200},
            {"Epoque", Global.System.Data.OleDb.OleDbType.WChar, 50}, {"Notes", Global.System.Data.OleDb.OleDbType.LongVarWChar, 0},
            {"Avers", Global.System.Data.OleDb.OleDbType.LongVarBinary, 0}, {"NbTirage", Global.System.Data.OleDb.OleDbType.WChar, 200},
            {"Qtite", Global.System.Data.OleDb.OleDbType.[Integer], 0}, {"Diametre", Global.System.Data.OleDb.OleDbType.WChar, 50},
            {"Poid", Global.System.Data.OleDb.OleDbType.WChar, 255}, {"Page", Global.System.Data.OleDb.OleDbType.[Integer], 0},
            {"Rangee", Global.System.Data.OleDb.OleDbType.[Integer], 0}, {"Position", Global.System.Data.OleDb.OleDbType.[Integer], 0},
            {"Possession", Global.System.Data.OleDb.OleDbType.[Integer], 0}, {"Categorie", Global.System.Data.OleDb.OleDbType.WChar, 200},
            {"DateAcquisition", Global.System.Data.OleDb.OleDbType.[Date], 0}, {"Particularite", Global.System.Data.OleDb.OleDbType.WChar, 200},
            {"Etat", Global.System.Data.OleDb.OleDbType.WChar, 200}, {"Percee", Global.System.Data.OleDb.OleDbType.[Integer], 0},
            {"Graveur", Global.System.Data.OleDb.OleDbType.WChar, 50}, {"Perso", Global.System.Data.OleDb.OleDbType.WChar, 255},
            {"Classeur", Global.System.Data.OleDb.OleDbType.WChar, 50}, {"CommPerso", Global.System.Data.OleDb.OleDbType.LongVarWChar, 0},
            {"Aacheter", Global.System.Data.OleDb.OleDbType.[Integer], 0}, {"Prété", Global.System.Data.OleDb.OleDbType.[Integer], 0},
            {"PrétéLe", Global.System.Data.OleDb.OleDbType.[Date], 0}, {"Année", Global.System.Data.OleDb.OleDbType.WChar, 50},
            {"Num1", Global.System.Data.OleDb.OleDbType.[Integer], 0}}

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Sub New()
            MyBase.New()
            Me.ClearBeforeFill = True
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected Friend ReadOnly Property Adapter() As Global.System.Data.OleDb.OleDbDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me.InitAdapter()
                End If
                Return Me._adapter
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Friend Property Connection() As Global.System.Data.OleDb.OleDbConnection
            Get
                If (Me._connection Is Nothing) Then
                    Me.InitConnection()
                End If
                Return Me._connection
            End Get
            Set(value As Global.System.Data.OleDb.OleDbConnection)
                Me._connection = value
                Me.Adapter.InsertCommand.Connection = value
                Me.Adapter.DeleteCommand.Connection = value
                Me.Adapter.UpdateCommand.Connection = value
                For Each c As Global.System.Data.OleDb.OleDbCommand In Me.CommandCollection
                    If (Not (c) Is Nothing) Then
                        c.Connection = value
                    End If
                Next
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Protected ReadOnly Property CommandCollection() As Global.System.Data.OleDb.OleDbCommand()
            Get
                If (Me._commandCollection Is Nothing) Then
                    Me.InitCommandCollection()
                End If
                Return Me._commandCollection
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set(value As Boolean)
                Me._clearBeforeFill = value
            End Set
        End Property

        Private Shared Function Parametre(nom As String, colonne As Integer, version As Global.System.Data.DataRowVersion, Optional nullMapping As Boolean = False) As Global.System.Data.OleDb.OleDbParameter
            Return New Global.System.Data.OleDb.OleDbParameter(nom, If(nullMapping, Global.System.Data.OleDb.OleDbType.[Integer], CType(Colonnes(colonne, 1), Global.System.Data.OleDb.OleDbType)),
                If(nullMapping, 0, CInt(Colonnes(colonne, 2))), Global.System.Data.ParameterDirection.Input, CType(0, Byte), CType(0, Byte),
                CStr(Colonnes(colonne, 0)), version, nullMapping, Nothing)
        End Function

        ''' <summary>
        ''' Optimistic concurrency as the generator writes it: Seq is compared as it is, the other
        ''' columns but Notes, Avers and CommPerso with an IsNull flag; 55 parameters.
        ''' </summary>
        Private Shared Sub AjouterConditionOriginale(cmd As Global.System.Data.OleDb.OleDbCommand, sql As Global.System.Text.StringBuilder)
            sql.Append(" WHERE ((`Seq` = ?)")
            cmd.Parameters.Add(Parametre("Original_Seq", 0, Global.System.Data.DataRowVersion.Original))
            For i As Integer = 1 To Colonnes.GetUpperBound(0)
                Dim nom As String = CStr(Colonnes(i, 0))
                If nom = "Notes" OrElse nom = "Avers" OrElse nom = "CommPerso" Then Continue For
                sql.Append(" AND ((? = 1 AND `" & nom & "` IS NULL) OR (`" & nom & "` = ?))")
                cmd.Parameters.Add(Parametre("IsNull_" & nom.Replace(" ", "_"), i, Global.System.Data.DataRowVersion.Original, True))
                cmd.Parameters.Add(Parametre("Original_" & nom.Replace(" ", "_"), i, Global.System.Data.DataRowVersion.Original))
            Next
            sql.Append(")")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub InitAdapter()
            Me._adapter = New Global.System.Data.OleDb.OleDbDataAdapter()
            Dim tableMapping As Global.System.Data.Common.DataTableMapping = New Global.System.Data.Common.DataTableMapping()
            tableMapping.SourceTable = "Table"
            tableMapping.DataSetTable = "Monnaie"
            Dim noms As New Global.System.Text.StringBuilder()
            Dim marques As New Global.System.Text.StringBuilder()
            Dim affectations As New Global.System.Text.StringBuilder()
            Me._adapter.InsertCommand = New Global.System.Data.OleDb.OleDbCommand()
            Me._adapter.UpdateCommand = New Global.System.Data.OleDb.OleDbCommand()
            Me._adapter.DeleteCommand = New Global.System.Data.OleDb.OleDbCommand()
            For i As Integer = 0 To Colonnes.GetUpperBound(0)
                Dim nom As String = CStr(Colonnes(i, 0))
                tableMapping.ColumnMappings.Add(nom, nom)
                noms.Append(If(i = 0, "", ", ") & "`" & nom & "`")
                marques.Append(If(i = 0, "?", ", ?"))
                affectations.Append(If(i = 0, "", ", ") & "`" & nom & "` = ?")
                Me._adapter.InsertCommand.Parameters.Add(Parametre(nom.Replace(" ", "_"), i, Global.System.Data.DataRowVersion.Current))
                Me._adapter.UpdateCommand.Parameters.Add(Parametre(nom.Replace(" ", "_"), i, Global.System.Data.DataRowVersion.Current))
            Next
            Me._adapter.TableMappings.Add(tableMapping)
            Me._adapter.InsertCommand.Connection = Me.Connection
            Me._adapter.InsertCommand.CommandText = "INSERT INTO `Monnaie` (" & noms.ToString() & ") VALUES (" & marques.ToString() & ")"
            Me._adapter.InsertCommand.CommandType = Global.System.Data.CommandType.Text
            Dim suppression As New Global.System.Text.StringBuilder("DELETE FROM `Monnaie`")
            AjouterConditionOriginale(Me._adapter.DeleteCommand, suppression)
            Me._adapter.DeleteCommand.Connection = Me.Connection
            Me._adapter.DeleteCommand.CommandText = suppression.ToString()
            Me._adapter.DeleteCommand.CommandType = Global.System.Data.CommandType.Text
            Dim miseAJour As New Global.System.Text.StringBuilder("UPDATE `Monnaie` SET " & affectations.ToString())
            AjouterConditionOriginale(Me._adapter.UpdateCommand, miseAJour)
            Me._adapter.UpdateCommand.Connection = Me.Connection
            Me._adapter.UpdateCommand.CommandText = miseAJour.ToString()
            Me._adapter.UpdateCommand.CommandType = Global.System.Data.CommandType.Text
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
        Private Sub InitConnection()
            Me._connection = New Global.System.Data.OleDb.OleDbConnection()
            Me._connection.ConnectionString = ChaineConnexionParDefaut()
        End Sub

        ''' <summary>The database that the start copies into the user's data folder.</summary>
        Friend Shared Function ChaineConnexionParDefaut() As String
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Global.System.Environment.GetFolderPath(Global.System.Environment.SpecialFolder.LocalApplicationData) & "\MesLivres\Data\DataBooksDB.mdb"
        End Function

        Private Function Remplir(index As Integer, dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ParamArray valeurs() As Object) As Integer
            Me.Adapter.SelectCommand = Me.CommandCollection(index)
            For i As Integer = 0 To valeurs.Length - 1
                Me.Adapter.SelectCommand.Parameters(i).Value = If(valeurs(i), Global.System.DBNull.Value)
            Next
            If (Me.ClearBeforeFill = True) Then
                dataTable.Clear()
            End If
            Dim returnValue As Integer = Me.Adapter.Fill(dataTable)
            Return returnValue
        End Function

        ''' <summary>Runs command index with its parameter values, opening the connection for it as the generated methods do.</summary>
        Private Function Lancer(Of T)(index As Integer, valeurs() As Object, execution As Func(Of Global.System.Data.OleDb.OleDbCommand, T)) As T
            Dim command As Global.System.Data.OleDb.OleDbCommand = Me.CommandCollection(index)
            For i As Integer = 0 To valeurs.Length - 1
                command.Parameters(i).Value = If(valeurs(i), Global.System.DBNull.Value)
            Next
            Dim previousConnectionState As Global.System.Data.ConnectionState = command.Connection.State
            If ((command.Connection.State And Global.System.Data.ConnectionState.Open) <> Global.System.Data.ConnectionState.Open) Then
                command.Connection.Open()
            End If
            Try
                Return execution(command)
            Finally
                If (previousConnectionState = Global.System.Data.ConnectionState.Closed) Then
                    command.Connection.Close()
                End If
            End Try
        End Function

        Private Function Executer(index As Integer, ParamArray valeurs() As Object) As Integer
            Return Lancer(index, valeurs, Function(c) c.ExecuteNonQuery())
        End Function

        Private Function Scalaire(index As Integer, ParamArray valeurs() As Object) As Object
            Dim returnValue As Object = Lancer(index, valeurs, Function(c) c.ExecuteScalar())
            If ((returnValue Is Nothing) OrElse (returnValue.GetType Is GetType(Global.System.DBNull))) Then
                Return Nothing
            End If
            Return returnValue
        End Function

        Public Overloads Overridable Function Fill(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable) As Integer
            Return Remplir(0, dataTable)
        End Function

        Public Overloads Overridable Function FillByAll(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable) As Integer
            Return Remplir(6, dataTable)
        End Function

        Public Overloads Overridable Function FillByAnnee(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Année As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(7, dataTable, Année, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByCategorie(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Categorie As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(8, dataTable, Categorie, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByClasseur(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Classeur As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(9, dataTable, Classeur, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByCOLLECTYPE(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal COL_TYPE As String) As Integer
            Return Remplir(10, dataTable, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByDouble(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Percee As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String) As Integer
            Return Remplir(12, dataTable, Percee, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByParticularite(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Particularite As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(13, dataTable, Particularite, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByPays(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Pays As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(14, dataTable, Pays, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByPossession(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Possession As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String) As Integer
            Return Remplir(16, dataTable, Possession, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByRequeteComplexe(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Pays As String, ByVal Possession As Global.System.Nullable(Of Integer), ByVal Possession1 As Global.System.Nullable(Of Integer), ByVal Matière As String, ByVal Epoque As String, ByVal Année As String, ByVal Percee As Global.System.Nullable(Of Integer), ByVal Percee1 As Global.System.Nullable(Of Integer), ByVal NbTirage As String, ByVal Categorie As String, ByVal COL_TYPE As String, ByVal Prété As Global.System.Nullable(Of Integer), ByVal Prété1 As Global.System.Nullable(Of Integer)) As Integer
            Return Remplir(17, dataTable, Pays, Possession, Possession1, Matière, Epoque, Année, Percee, Percee1, NbTirage, Categorie, COL_TYPE, Prété, Prété1)
        End Function

        Public Overloads Overridable Function FillByTheme(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal Matière As String, ByVal COL_TYPE As String) As Integer
            Return Remplir(19, dataTable, Matière, COL_TYPE)
        End Function

        Public Overloads Overridable Function Update(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        Public Overloads Overridable Function CountDeMonnaie() As Global.System.Nullable(Of Integer)
            Dim valeur As Object = Scalaire(3)
            If valeur Is Nothing Then Return New Global.System.Nullable(Of Integer)()
            Return New Global.System.Nullable(Of Integer)(CType(valeur, Integer))
        End Function

        Public Overloads Overridable Function DeleteCollection(ByVal COL_TYPE As String) As Integer
            Return Executer(5, COL_TYPE)
        End Function

        Public Overloads Overridable Function InsertDepuisExcel_1(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String, ByVal Particularite As String, ByVal Pays As String, ByVal Categorie As String, ByVal Matière As String, ByVal Etat As String, ByVal Notes As String, ByVal NbTirage As String, ByVal Graveur As String, ByVal Epoque As String, ByVal Diametre As String, ByVal Classeur As String, ByVal Qtite As Global.System.Nullable(Of Integer), ByVal Possession As Global.System.Nullable(Of Integer), ByVal DateAcquisition As Global.System.Nullable(Of Date), ByVal Valeur_estimée As String, ByVal Année As String, ByVal Poid As String, ByVal Page As Global.System.Nullable(Of Integer), ByVal Rangee As Global.System.Nullable(Of Integer), ByVal Percee As Global.System.Nullable(Of Integer), ByVal CommPerso As String, ByVal Aacheter As Global.System.Nullable(Of Integer)) As Integer
            Return Executer(21, Seq, COL_TYPE, Particularite, Pays, Categorie, Matière, Etat, Notes, NbTirage, Graveur, Epoque, Diametre, Classeur, Qtite, Possession, DateAcquisition, Valeur_estimée, Année, Poid, Page, Rangee, Percee, CommPerso, Aacheter)
        End Function

        Public Overloads Overridable Function InsertDepuisExcel_2SansDate(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String, ByVal Particularite As String, ByVal Pays As String, ByVal Categorie As String, ByVal Matière As String, ByVal Etat As String, ByVal Notes As String, ByVal NbTirage As String, ByVal Graveur As String, ByVal Epoque As String, ByVal Diametre As String, ByVal Classeur As String, ByVal Qtite As Global.System.Nullable(Of Integer), ByVal Possession As Global.System.Nullable(Of Integer), ByVal Valeur_estimée As String, ByVal Année As String, ByVal Poid As String, ByVal Page As Global.System.Nullable(Of Integer), ByVal Rangee As Global.System.Nullable(Of Integer), ByVal Percee As Global.System.Nullable(Of Integer), ByVal CommPerso As String, ByVal Aacheter As Global.System.Nullable(Of Integer)) As Integer
            Return Executer(22, Seq, COL_TYPE, Particularite, Pays, Categorie, Matière, Etat, Notes, NbTirage, Graveur, Epoque, Diametre, Classeur, Qtite, Possession, Valeur_estimée, Année, Poid, Page, Rangee, Percee, CommPerso, Aacheter)
        End Function

        Public Overloads Overridable Function RenommerCollection(ByVal COL_TYPE As String, ByVal Original_COL_TYPE As String) As Integer
            Return Executer(28, COL_TYPE, Original_COL_TYPE)
        End Function

        Public Overloads Overridable Function ScalarQuery(ByVal COL_TYPE As String) As Object
            Return Scalaire(29, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByCOLLECTYPETriSeq(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal COL_TYPE As String) As Integer
            Return Remplir(23, dataTable, COL_TYPE)
        End Function

        Public Overloads Overridable Function FillByCOLLECTYPETriTitre(ByVal dataTable As Global.Welvivia.MonnaieDBDataSet.MonnaieDataTable, ByVal COL_TYPE As String) As Integer
            Return Remplir(24, dataTable, COL_TYPE)
        End Function

        Public Overloads Overridable Function RenumeroterFiche(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String, ByVal Original_Seq As Global.System.Nullable(Of Integer), ByVal Original_Particularite As String, ByVal Original_COL_TYPE As String) As Integer
            Return Executer(25, Seq, COL_TYPE, Original_Seq, Original_Particularite, Original_COL_TYPE)
        End Function

        Public Overloads Overridable Function RenumeroterFicheNonMarquee(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String, ByVal Original_Seq As Global.System.Nullable(Of Integer), ByVal Original_Particularite As String, ByVal Original_COL_TYPE As String) As Integer
            Return Executer(26, Seq, COL_TYPE, Original_Seq, Original_Particularite, Original_COL_TYPE)
        End Function

        Public Overloads Overridable Function EffacerMarques(ByVal Original_COL_TYPE As String) As Integer
            Return Executer(27, Original_COL_TYPE)
        End Function

        Public Overloads Overridable Function CountNumero(ByVal Seq As Global.System.Nullable(Of Integer), ByVal COL_TYPE As String) As Global.System.Nullable(Of Integer)
            Dim valeur As Object = Scalaire(30, Seq, COL_TYPE)
            If valeur Is Nothing Then Return New Global.System.Nullable(Of Integer)()
            Return New Global.System.Nullable(Of Integer)(CType(valeur, Integer))
        End Function
    End Class

End Namespace
