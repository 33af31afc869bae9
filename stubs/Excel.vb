' Stand-in for Microsoft Excel's automation types (Microsoft.Office.Interop.Excel), a host program that
' can't be had here. It holds the cells that the program writes; nothing is shown.
Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Private ReadOnly _classeurs As New Workbooks()

        Public Property Visible As Boolean
        Public Property UserControl As Boolean

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _classeurs
            End Get
        End Property
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Public Function Add(Optional modele As Object = Nothing) As Workbook
            Return New Workbook()
        End Function

        Public Function Open(fichier As String) As Workbook
            Throw New Global.System.IO.FileNotFoundException("Classeur illisible", fichier)
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property ActiveSheet As Object = New Worksheet()

        Public ReadOnly Property Worksheets(index As Integer) As Object
            Get
                Return ActiveSheet
            End Get
        End Property

        Public Sub Close(Optional enregistrer As Object = Nothing, Optional fichier As Object = Nothing, Optional acheminer As Object = Nothing)
        End Sub
    End Class

    Public Class Worksheet
        Public Cells As Object
        Public Rows As Object
        Public Columns As Object
        Public Shapes As Object
    End Class

End Namespace

Namespace Global.Microsoft.Office.Interop.Office
    Public Enum MsoTriState
        msoFalse = 0
        msoCTrue = 1
        msoTrue = -1
    End Enum
End Namespace
