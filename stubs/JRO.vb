' Stand-in for JRO (Jet and Replication Objects), whose JetEngine compacts an Access database. The
' databases here are SQLite files: the compacted copy is written with SQLite's VACUUM INTO.
Imports System.Text.RegularExpressions

Namespace Global.JRO

    Public Class JetEngine

        ''' <summary>Writes a compacted copy of the source database to the target file, which must not exist.</summary>
        Public Sub CompactDatabase(SourceConnection As String, DestConnection As String)
            Dim cible As String = New Global.System.Data.OleDb.OleDbConnection(DestConnection).DataSource
            If Global.System.IO.File.Exists(cible) Then Throw New Global.System.IO.IOException("La base de données '" & cible & "' existe déjà.")
            Using source As New Global.System.Data.OleDb.OleDbConnection(SourceConnection)
                source.Open()
                Using c As New Global.System.Data.OleDb.OleDbCommand("VACUUM INTO '" & cible.Replace("'", "''") & "'", source)
                    c.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
