Imports System.Data.OleDb

''' <summary>
''' A reference list of the main window (authors, borrowers, genres, ratings, publishers,
''' collections): its values, sorted; a value added once, as MettreAjourTable* does; a value
''' deleted only when no record uses it. On close the main window is told to reload the list.
''' </summary>
Public MustInherit Class FenetreListe
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListeValeurs As ListBox
    Friend WithEvents TextNouvelle As TextBox
    Friend WithEvents ButtonAjouter As Button
    Friend WithEvents ButtonSupprimer As Button
    Friend WithEvents ButtonFermer As Button

    ''' <summary>The table, which has one column of the same name.</summary>
    Protected MustOverride ReadOnly Property Table As String
    ''' <summary>Adds the value unless it is there; True when it was added.</summary>
    Protected MustOverride Function Ajouter(accueil As Accueil, valeur As String) As Boolean
    ''' <summary>Deletes the value unless a record uses it; True when it was deleted.</summary>
    Protected MustOverride Function Supprimer(accueil As Accueil, valeur As String) As Boolean
    ''' <summary>Asks the main window to reload the list at its next activation.</summary>
    Protected MustOverride Sub DemanderRechargement(accueil As Accueil)

    Protected Sub New(titre As String)
        Text = titre
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(340, 330)
        ListeValeurs = New ListBox() With {.Bounds = New Rectangle(12, 12, 316, 220), .Sorted = True}
        TextNouvelle = New TextBox() With {.Bounds = New Rectangle(12, 244, 230, 22)}
        ButtonAjouter = New Button() With {.Text = "Ajouter", .Bounds = New Rectangle(248, 242, 80, 26)}
        ButtonSupprimer = New Button() With {.Text = "Supprimer", .Bounds = New Rectangle(12, 290, 100, 26)}
        ButtonFermer = New Button() With {.Text = "Fermer", .Bounds = New Rectangle(248, 290, 80, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ListeValeurs, TextNouvelle, ButtonAjouter, ButtonSupprimer, ButtonFermer})
        AcceptButton = ButtonAjouter
        CancelButton = ButtonFermer
    End Sub

    Private Sub FenetreListe_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Remplir()
    End Sub

    ''' <summary>The values of the table, read from the database.</summary>
    Protected Sub Remplir()
        ListeValeurs.Items.Clear()
        Using cnx As New OleDbConnection(My.Forms.Accueil.CNXSTRING)
            cnx.Open()
            Using cmd As New OleDbCommand("SELECT [" & Table & "] FROM [" & Table & "] ORDER BY [" & Table & "]", cnx)
                Using lecteur As OleDbDataReader = cmd.ExecuteReader()
                    While lecteur.Read()
                        If Not lecteur.IsDBNull(0) Then ListeValeurs.Items.Add(lecteur.GetString(0))
                    End While
                End Using
            End Using
        End Using
    End Sub

    Private Sub ButtonAjouter_Click(sender As Object, e As EventArgs) Handles ButtonAjouter.Click
        Dim valeur As String = Trim(TextNouvelle.Text)
        If valeur = "" Then Exit Sub
        Dim textes As Dictionary(Of ComboBox, String) = TextesDesBoites()
        Dim ajoutee As Boolean = Ajouter(My.Forms.Accueil, valeur)
        RemettreTextes(textes)
        If ajoutee Then
            TextNouvelle.Text = ""
            Remplir()
        Else
            MsgBox("""" & valeur & """ est déjà dans la liste.", MsgBoxStyle.Information, Text)
        End If
    End Sub

    Private Sub ButtonSupprimer_Click(sender As Object, e As EventArgs) Handles ButtonSupprimer.Click
        If ListeValeurs.SelectedItem Is Nothing Then Exit Sub
        Dim valeur As String = CStr(ListeValeurs.SelectedItem)
        Dim textes As Dictionary(Of ComboBox, String) = TextesDesBoites()
        Dim supprimee As Boolean = Supprimer(My.Forms.Accueil, valeur)
        RemettreTextes(textes)
        If supprimee Then
            Remplir()
        Else
            MsgBox("""" & valeur & """ ne peut pas être supprimé : une fiche l'utilise encore.", MsgBoxStyle.Information, Text)
        End If
    End Sub

    ''' <summary>
    ''' What the main window's record boxes show: filling a box's table again changes its text, and
    ''' the record on screen, as Accueil_Activated knows; a change of the list leaves them as they were.
    ''' </summary>
    Private Function TextesDesBoites() As Dictionary(Of ComboBox, String)
        Return Controles(My.Forms.Accueil).OfType(Of ComboBox)().Where(Function(b) b.DataBindings.Count > 0).ToDictionary(Function(b) b, Function(b) b.Text)
    End Function

    Private Shared Sub RemettreTextes(textes As Dictionary(Of ComboBox, String))
        For Each boite In textes
            If boite.Key.Text <> boite.Value Then boite.Key.Text = boite.Value
        Next
    End Sub

    Private Shared Function Controles(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controles(c)))
    End Function

    Private Sub FenetreListe_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        DemanderRechargement(My.Forms.Accueil)
    End Sub
End Class
