Imports System.Data.OleDb

''' <summary>
''' What the library windows share: the list of libraries (each has its Sequence row), an entry
''' box, OK and Cancel. OK runs Valider; the window closes when it returns True.
''' </summary>
Public MustInherit Class FenetreBibliotheque
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListeBibliotheques As ListBox
    Friend WithEvents LabelSaisie As Label
    Friend WithEvents TextSaisie As TextBox
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAnnuler As Button

    ''' <summary>Does what the window is for; False keeps it open.</summary>
    Protected MustOverride Function Valider() As Boolean

    Protected Sub New(titre As String, avecListe As Boolean, libelleSaisie As String)
        Text = titre
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        Dim y As Integer = 12
        ListeBibliotheques = New ListBox() With {.Bounds = New Rectangle(12, y, 316, 180), .Visible = avecListe}
        If avecListe Then y += 190
        LabelSaisie = New Label() With {.Text = libelleSaisie, .Bounds = New Rectangle(12, y + 4, 120, 20), .Visible = libelleSaisie IsNot Nothing}
        TextSaisie = New TextBox() With {.Bounds = New Rectangle(136, y, 192, 22), .Visible = libelleSaisie IsNot Nothing}
        If libelleSaisie IsNot Nothing Then y += 34
        ButtonOK = New Button() With {.Text = "OK", .Bounds = New Rectangle(168, y + 4, 75, 26)}
        ButtonAnnuler = New Button() With {.Text = "Annuler", .Bounds = New Rectangle(253, y + 4, 75, 26), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {ListeBibliotheques, LabelSaisie, TextSaisie, ButtonOK, ButtonAnnuler})
        ClientSize = New Size(340, y + 42)
        AcceptButton = ButtonOK
        CancelButton = ButtonAnnuler
    End Sub

    Protected ReadOnly Property Accueil As Accueil
        Get
            Return My.Forms.Accueil
        End Get
    End Property

    ''' <summary>The libraries of the database, sorted.</summary>
    Public Shared Function Bibliotheques() As String()
        Dim noms As New List(Of String)
        Using cnx As New OleDbConnection(My.Forms.Accueil.CNXSTRING)
            cnx.Open()
            Using cmd As New OleDbCommand("SELECT DISTINCT COL_TYPE FROM Sequence WHERE COL_TYPE IS NOT NULL ORDER BY COL_TYPE", cnx)
                Using lecteur As OleDbDataReader = cmd.ExecuteReader()
                    While lecteur.Read()
                        noms.Add(lecteur.GetString(0))
                    End While
                End Using
            End Using
        End Using
        Return noms.ToArray()
    End Function

    ''' <summary>True when a library of that name (in any case) exists.</summary>
    Protected Shared Function Existe(nom As String) As Boolean
        Return Bibliotheques().Any(Function(b) String.Equals(b, nom, StringComparison.CurrentCultureIgnoreCase))
    End Function

    ''' <summary>Opens the library: it becomes the current one, kept for the next start, and its records fill the grid.</summary>
    Public Shared Sub Ouvrir(nom As String)
        Dim accueil As Accueil = My.Forms.Accueil
        accueil.SaveEnregistrement()
        accueil.NOM_WELVIVIA_COURANTE = nom
        SaveSetting("RxField", "ListItem", "NCC", nom)
        ' The name box is bound to the current record's library: it is set once the records of the
        ' new library are there, so that no record of the old one is moved.
        accueil.MonnaieTableAdapter.FillByCOLLECTYPE(accueil.MonnaieDBDataSet.Monnaie, nom)
        accueil.MonnaieDataGridView.Sort(accueil.Num, System.ComponentModel.ListSortDirection.Ascending)
        accueil.TextBoxWelviviaCourante.Text = nom
        accueil.maj_total()
    End Sub

    ''' <summary>Fills the list with the libraries, less those given.</summary>
    Protected Sub RemplirListe(ParamArray sauf() As String)
        ListeBibliotheques.Items.Clear()
        ListeBibliotheques.Items.AddRange(Bibliotheques().Where(Function(b) Not sauf.Contains(b)).ToArray())
    End Sub

    Protected Function Choisie() As String
        Return CStr(ListeBibliotheques.SelectedItem)
    End Function

    Protected Sub Refuser(message As String)
        MsgBox(message, MsgBoxStyle.Information, Text)
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Set here, once the entry is valid: under Mono a button's DialogResult closes the window before its Click runs.
        If Valider() Then DialogResult = DialogResult.OK
    End Sub
End Class
