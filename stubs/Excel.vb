' Stand-in for Microsoft Excel's automation types (Microsoft.Office.Interop.Excel), a host program that
' can't be had here: only the members the program calls. A workbook holds its cells in memory;
' Workbooks.Open reads a real .xls or .xlsx file through ExcelDataReader; making the application visible
' (or handing it to the user) writes the active sheet to a CSV file in the temp folder, numbered, and
' says where; a picture stands in its cell as its file's path; Quit closes the workbooks.
Imports System.IO
Imports System.Text

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Private Shared _numero As Integer
        Private ReadOnly _classeurs As New Workbooks()
        Private _visible As Boolean

        ''' <summary>The CSV file the last sheet shown was written to.</summary>
        Public Shared Property DernierFichier As String

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value Then Montrer()
            End Set
        End Property

        Public Property UserControl As Boolean

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _classeurs
            End Get
        End Property

        Public Sub Quit()
            _classeurs.Liste.Clear()
        End Sub

        ''' <summary>What showing a sheet means here: the sheet written as CSV in the temp folder.</summary>
        Private Sub Montrer()
            If _classeurs.Liste.Count = 0 Then Return
            Dim classeur As Workbook = _classeurs.Liste.Last()
            _numero += 1
            DernierFichier = Path.Combine(Path.GetTempPath(), "Welvivia-Excel-" & _numero & ".csv")
            File.WriteAllText(DernierFichier, CType(classeur.ActiveSheet, Worksheet).EnCsv(), Encoding.UTF8)
            Console.WriteLine("Excel (stand-in): sheet written to " & DernierFichier)
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Friend ReadOnly Liste As New List(Of Workbook)

        Public Function Add(Optional modele As Object = Nothing) As Workbook
            Dim classeur As New Workbook()
            Liste.Add(classeur)
            Return classeur
        End Function

        ''' <summary>The first sheet of a .xls or .xlsx file, read.</summary>
        Public Function Open(fichier As String) As Workbook
            Dim classeur As Workbook = Add()
            Dim feuille As Worksheet = CType(classeur.ActiveSheet, Worksheet)
            Dim ligne As Integer = 0
            For Each valeurs As Object() In LireLignes(fichier)
                ligne += 1
                For colonne As Integer = 0 To valeurs.Length - 1
                    feuille.Cells(ligne, colonne + 1).Value = valeurs(colonne)
                Next
            Next
            Return classeur
        End Function

        ''' <summary>The rows of the first sheet of a .xls or .xlsx file (ExcelDataReader), a value or Nothing a cell.</summary>
        Friend Shared Iterator Function LireLignes(fichier As String) As IEnumerable(Of Object())
            Using flux As FileStream = File.Open(fichier, FileMode.Open, FileAccess.Read)
                Using lecteur As Global.ExcelDataReader.IExcelDataReader = Global.ExcelDataReader.ExcelReaderFactory.CreateReader(flux)
                    While lecteur.Read()
                        Dim valeurs(lecteur.FieldCount - 1) As Object
                        For colonne As Integer = 0 To valeurs.Length - 1
                            valeurs(colonne) = lecteur.GetValue(colonne)
                        Next
                        Yield valeurs
                    End While
                End Using
            End Using
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _feuille As New Worksheet()

        Friend Sub New()
        End Sub

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return _feuille
            End Get
        End Property

        Public ReadOnly Property Worksheets(index As Integer) As Object
            Get
                Return _feuille
            End Get
        End Property

        Public Sub Close(Optional enregistrer As Object = Nothing, Optional fichier As Object = Nothing, Optional acheminer As Object = Nothing)
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly Valeurs As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        ''' <summary>The pictures, by the cell they stand in.</summary>
        Friend ReadOnly Images As New Dictionary(Of Tuple(Of Integer, Integer), String)

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        ''' <summary>The sheet's values as CSV (; separated), row 1 to the last row used.</summary>
        Friend Function EnCsv() As String
            Dim cases As List(Of Tuple(Of Integer, Integer)) = Valeurs.Keys.Concat(Images.Keys).ToList()
            If cases.Count = 0 Then Return ""
            Dim lignes As Integer = cases.Max(Function(k) k.Item1)
            Dim colonnes As Integer = cases.Max(Function(k) k.Item2)
            Dim texte As New StringBuilder()
            For l As Integer = 1 To lignes
                Dim champs As New List(Of String)
                For c As Integer = 1 To colonnes
                    Dim v As Object = Nothing
                    If Not Valeurs.TryGetValue(Tuple.Create(l, c), v) OrElse v Is Nothing Then v = If(Images.ContainsKey(Tuple.Create(l, c)), Images(Tuple.Create(l, c)), Nothing)
                    champs.Add("""" & Convert.ToString(v).Replace("""", """""") & """")
                Next
                texte.AppendLine(String.Join(";", champs))
            Next
            Return texte.ToString()
        End Function
    End Class

    ''' <summary>A cell, a row or the columns of a sheet, as the program uses them.</summary>
    Public Class Range
        Private ReadOnly _feuille As Worksheet
        Private ReadOnly _ligne, _colonne As Integer

        Friend Sub New(feuille As Worksheet, Optional ligne As Integer = 0, Optional colonne As Integer = 0)
            _feuille = feuille
            _ligne = ligne
            _colonne = colonne
        End Sub

        Default Public ReadOnly Property Item(ligne As Integer, Optional colonne As Integer = 1) As Range
            Get
                Return New Range(_feuille, ligne, colonne)
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                _feuille.Valeurs.TryGetValue(Tuple.Create(_ligne, _colonne), v)
                Return v
            End Get
            Set(v As Object)
                ' A leading apostrophe makes Excel keep the value as text; it isn't shown.
                If TypeOf v Is String AndAlso CStr(v).StartsWith("'") Then v = CStr(v).Substring(1)
                _feuille.Valeurs(Tuple.Create(_ligne, _colonne)) = v
            End Set
        End Property

        Public ReadOnly Property Font As New Mise()
        Public ReadOnly Property Interior As New Mise()
        Public Property RowHeight As Double
        Public Property ColumnWidth As Double

        ''' <summary>Where the cell stands on the sheet, in points, from the standard cell size.</summary>
        Public ReadOnly Property Left As Double
            Get
                Return (_colonne - 1) * 48
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return (_ligne - 1) * 15
            End Get
        End Property

        Public ReadOnly Property Borders(index As Integer) As Mise
            Get
                Return New Mise()
            End Get
        End Property

        Public Sub [Select]()
        End Sub

        Public Sub AutoFit()
        End Sub
    End Class

    ''' <summary>A cell's presentation (bold, colour, border): kept, not drawn.</summary>
    Public Class Mise
        Public Property Bold As Boolean
        Public Property Color As Integer
        Public Property LineStyle As Integer
    End Class

    Public Class Shapes
        Private ReadOnly _feuille As Worksheet

        Friend Sub New(feuille As Worksheet)
            _feuille = feuille
        End Sub

        Public Function AddPicture(fichier As String, lien As Global.Microsoft.Office.Interop.Office.MsoTriState, avecDocument As Global.Microsoft.Office.Interop.Office.MsoTriState,
                                   gauche As Single, haut As Single, largeur As Single, hauteur As Single) As Object
            ' The cell under the picture's top left corner, from the standard cell size of Range.Left and Top.
            _feuille.Images(Tuple.Create(CInt(Math.Floor(haut / 15)) + 1, CInt(Math.Floor(gauche / 48)) + 1)) = fichier
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Global.Microsoft.Office.Interop.Office
    Public Enum MsoTriState
        msoFalse = 0
        msoCTrue = 1
        msoTrue = -1
    End Enum
End Namespace
