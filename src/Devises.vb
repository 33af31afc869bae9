''' <summary>
''' The list of borrowers. A borrower has no delete function of its own: one is deleted only when no record names it.
''' </summary>
Public Class Devises
    Inherits FenetreListe

    Public Sub New()
        MyBase.New("Emprunteurs")
    End Sub

    Protected Overrides ReadOnly Property Table As String
        Get
            Return "Devises"
        End Get
    End Property

    Protected Overrides Function Ajouter(accueil As Accueil, valeur As String) As Boolean
        Return accueil.MettreAjourTableDevise(valeur)
    End Function

    Protected Overrides Function Supprimer(accueil As Accueil, valeur As String) As Boolean
        ' The count and the delete run on the same connection, one after the other.
        Using cnx As New System.Data.OleDb.OleDbConnection(accueil.CNXSTRING)
            cnx.Open()
            ' OleDb binds the ? parameters by position; the name @Devises is only a label.
            Using compte As New System.Data.OleDb.OleDbCommand("SELECT COUNT(*) FROM Monnaie WHERE Devises = ?", cnx)
                compte.Parameters.AddWithValue("@Devises", valeur)
                ' A borrower named by any record is kept, and FenetreListe then reports it as
                ' still in use.
                If CInt(compte.ExecuteScalar()) > 0 Then Return False
            End Using
            Using suppression As New System.Data.OleDb.OleDbCommand("DELETE FROM Devises WHERE Devises = ?", cnx)
                suppression.Parameters.AddWithValue("@Devises", valeur)
                ' True only when a row was deleted; a value already gone gives False, which
                ' FenetreListe reports the same way.
                Return suppression.ExecuteNonQuery() > 0
            End Using
        End Using
    End Function

    Protected Overrides Sub DemanderRechargement(accueil As Accueil)
        ' The flag only asks for a reload, done when the main window next activates.
        accueil.RECHARGER_DEVISE = True
    End Sub
End Class
