''' <summary>
''' Draws a grid's title, visible columns and rows on a print document, page after page.
''' </summary>
Public Class DataGridViewPrinter

    Public Sub New(grille As DataGridView, document As Printing.PrintDocument, centrer As Boolean, avecTitre As Boolean,
                   titre As String, policeTitre As Font, couleurTitre As Color, paginer As Boolean)
    End Sub

    ''' <summary>Draws the next page; True while pages remain.</summary>
    Public Function DrawDataGridView(g As Graphics, taillePolice As Integer) As Boolean
        Return False
    End Function
End Class
