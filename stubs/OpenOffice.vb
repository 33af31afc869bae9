' Stand-in for OpenOffice Calc's automation (com.sun.star.ServiceManager), a host program that can't be
' had here: a class with that ProgId, so the program's CreateObject makes it, and the members the program
' calls late bound. A document holds its cells in memory; a file is read through the Excel stand-in's reader
' (.xls, .xlsx) or from its content.xml (.ods); a new document is shown as a CSV file in the temp folder, written when its window is made
' visible and when its columns are laid out, and the path is said on the console.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Xml.Linq

Namespace OpenOffice

    <ProgId("com.sun.star.ServiceManager"), ComVisible(True)>
    Public Class ServiceManager
        Public Function createInstance(nom As String) As Object
            ' Only the desktop is made here and any other name throws, where the real service
            ' manager creates any registered service.
            If nom = "com.sun.star.frame.Desktop" Then Return New Desktop()
            Throw New COMException("Service inconnu : " & nom)
        End Function

        Public Function Bridge_GetStruct(nom As String) As Object
            If nom = "com.sun.star.table.BorderLine" Then Return New BorderLine()
            If nom = "com.sun.star.table.TableBorder" Then Return New TableBorder()
            Throw New COMException("Structure inconnue : " & nom)
        End Function
    End Class

    Public Class Desktop
        Private Shared _numero As Integer

        ''' <summary>The CSV file of the last sheet shown.</summary>
        Public Shared Property DernierFichier As String

        ''' <summary>A new sheet ("private:factory/scalc") or the first sheet of a file (file:///…).</summary>
        Public Function loadComponentFromURL(adresse As String, cadre As String, options As Integer, arguments As Object) As Object
            ' The frame name, search flags and load arguments, Hidden among them, are ignored
            ' here, while Calc honours them; a new sheet is written out at once instead of opening
            ' a window.
            _numero += 1
            Dim document As New Document(Path.Combine(Path.GetTempPath(), "Welvivia-Calc-" & _numero & ".csv"))
            If adresse.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then
                Dim fichier As String = New Uri(adresse.Replace("\", "/")).LocalPath
                If Not File.Exists(fichier) Then fichier = adresse.Substring("file:///".Length)
                If fichier.EndsWith(".ods", StringComparison.OrdinalIgnoreCase) Then
                    LireOds(fichier, document.Feuille)
                    Return document
                End If
                Dim ligne As Integer = 0
                For Each valeurs As Object() In Global.Microsoft.Office.Interop.Excel.Workbooks.LireLignes(fichier)
                    For colonne As Integer = 0 To valeurs.Length - 1
                        ' Every value becomes text through SetString, while Calc keeps a file's
                        ' numbers as numbers.
                        If valeurs(colonne) IsNot Nothing Then document.Feuille.getCellByPosition(colonne, ligne).SetString(Convert.ToString(valeurs(colonne)))
                    Next
                    ligne += 1
                Next
            Else
                document.Montrer()
            End If
            Return document
        End Function

        ''' <summary>The first table of an OpenDocument spreadsheet (content.xml), text cells, repeats spread out.</summary>
        Private Shared Sub LireOds(fichier As String, feuille As Sheet)
            Dim table As XNamespace = "urn:oasis:names:tc:opendocument:xmlns:table:1.0"
            Dim texte As XNamespace = "urn:oasis:names:tc:opendocument:xmlns:text:1.0"
            Dim contenu As XDocument
            Using archive As New ZipArchive(File.OpenRead(fichier), ZipArchiveMode.Read)
                Using flux As Stream = archive.GetEntry("content.xml").Open()
                    contenu = XDocument.Load(flux)
                End Using
            End Using
            Dim ligne As Integer = 0
            For Each rangee As XElement In contenu.Descendants(table + "table").First().Descendants(table + "table-row")
                Dim colonne As Integer = 0
                For Each cellule As XElement In rangee.Elements().Where(Function(e) e.Name.LocalName.EndsWith("table-cell"))
                    Dim valeur As String = String.Join(vbLf, cellule.Elements(texte + "p").Select(Function(p) p.Value))
                    Dim fois As Integer = CInt(If(CStr(cellule.Attribute(table + "number-columns-repeated")), "1"))
                    For i As Integer = 1 To fois
                        If valeur <> "" Then feuille.getCellByPosition(colonne, ligne).SetString(valeur)
                        colonne += 1
                    Next
                Next
                ligne += CInt(If(CStr(rangee.Attribute(table + "number-rows-repeated")), "1"))
            Next
        End Sub
    End Class

    Public Class Document
        Friend ReadOnly Feuille As Sheet
        Friend ReadOnly Fichier As String

        Friend Sub New(fichier As String)
            Me.Fichier = fichier
            Feuille = New Sheet(Me)
        End Sub

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Feuille)
            End Get
        End Property

        Public Function getSheets() As Sheets
            Return Sheets
        End Function

        Public ReadOnly Property CurrentController As Object
            Get
                Return New With {.Frame = New With {.ContainerWindow = New Fenetre(Me)}}
            End Get
        End Property

        ''' <summary>The sheet as CSV (; separated) in the document's file.</summary>
        Friend Sub Montrer()
            Dim texte As New StringBuilder()
            If Feuille.Cellules.Count > 0 Then
                Dim lignes As Integer = Feuille.Cellules.Keys.Max(Function(k) k.Item2)
                Dim colonnes As Integer = Feuille.Cellules.Keys.Max(Function(k) k.Item1)
                For l As Integer = 0 To lignes
                    Dim champs As New List(Of String)
                    For c As Integer = 0 To colonnes
                        Dim cellule As Cell = Nothing
                        Feuille.Cellules.TryGetValue(Tuple.Create(c, l), cellule)
                        champs.Add("""" & If(cellule Is Nothing, "", cellule.String).Replace("""", """""") & """")
                    Next
                    texte.AppendLine(String.Join(";", champs))
                Next
            End If
            File.WriteAllText(Fichier, texte.ToString(), Encoding.UTF8)
            If Desktop.DernierFichier = Fichier Then Return
            Desktop.DernierFichier = Fichier
            Console.WriteLine("OpenOffice Calc (stand-in): sheet written to " & Fichier)
        End Sub
    End Class

    Public Class Fenetre
        Private ReadOnly _document As Document

        Friend Sub New(document As Document)
            _document = document
        End Sub

        Public Sub setVisible(visible As Boolean)
            ' Hiding does nothing here, unlike Calc's window, and showing writes the CSV file
            ' instead of opening a window.
            If visible Then _document.Montrer()
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly _feuille As Sheet

        Friend Sub New(feuille As Sheet)
            _feuille = feuille
        End Sub

        Public Function getByIndex(index As Integer) As Sheet
            ' The index is ignored and the single sheet is returned, where Calc gives the sheet at
            ' that index and throws for one out of range.
            Return _feuille
        End Function
    End Class

    Public Class Sheet
        Friend ReadOnly Cellules As New Dictionary(Of Tuple(Of Integer, Integer), Cell)
        Private ReadOnly _document As Document

        Friend Sub New(document As Document)
            _document = document
        End Sub

        Public Function getCellByPosition(colonne As Integer, ligne As Integer) As Cell
            Dim cle = Tuple.Create(colonne, ligne)
            Dim cellule As Cell = Nothing
            If Not Cellules.TryGetValue(cle, cellule) Then
                cellule = New Cell()
                Cellules(cle) = cellule
            End If
            Return cellule
        End Function

        Public ReadOnly Property Columns(index As Integer) As Column
            Get
                Return New Column(_document)
            End Get
        End Property
    End Class

    Public Class Column
        Private ReadOnly _document As Document

        Friend Sub New(document As Document)
            _document = document
        End Sub

        ''' <summary>Laying the column out is the last thing an export does: the sheet is shown again.</summary>
        Public WriteOnly Property OptimalWidth As Boolean
            Set(value As Boolean)
                ' Calc sizes the column to its content; here the CSV file is written again
                ' instead.
                _document.Montrer()
            End Set
        End Property
    End Class

    Public Class Cell
        Public Property [String] As String = ""
        Public Property CharWeight As Single
        Public Property TableBorder As Object
        Private ReadOnly _proprietes As New Dictionary(Of String, Object)

        Public Sub SetString(texte As String)
            [String] = If(texte, "")
        End Sub

        Public Sub SetPropertyValue(nom As String, valeur As Object)
            ' Values are kept but never applied, whereas Calc changes the cell's formatting.
            _proprietes(nom) = valeur
        End Sub
    End Class

    Public Class BorderLine
        Public Property Color As Integer
        Public Property InnerLineWidth As Integer
        Public Property OuterLineWidth As Integer
        Public Property LineDistance As Integer
    End Class

    Public Class TableBorder
        Public IsTopLineValid, IsBottomLineValid, IsLeftLineValid, IsRightLineValid, IsHorizontalLineValid, IsVerticalLineValid As Integer
        Public TopLine, BottomLine, LeftLine, RightLine, HorizontalLine, VerticalLine As Object
    End Class

End Namespace
