Imports System.Drawing.Printing

''' <summary>
''' Draws a grid on the pages of a print document: the title, then the grid's visible columns in
''' their display order, widths scaled to the page, and its rows, page after page.
''' </summary>
Public Class DataGridViewPrinter

    Private ReadOnly _grille As DataGridView
    Private ReadOnly _document As PrintDocument
    Private ReadOnly _centrer As Boolean
    Private ReadOnly _titreSurChaquePage As Boolean
    Private ReadOnly _titre As String
    Private ReadOnly _policeTitre As Font
    Private ReadOnly _couleurTitre As Color
    Private ReadOnly _paginer As Boolean
    ''' <summary>
    ''' Index of the first row not yet drawn; it is kept between calls, so each page goes on where
    ''' the last one stopped.
    ''' </summary>
    Private _ligneSuivante As Integer
    ''' <summary>
    ''' Counts the pages of the current print, so that the title goes on page 1 only unless
    ''' _titreSurChaquePage is set.
    ''' </summary>
    Private _page As Integer

    ''' <summary>The rows drawn on the last page.</summary>
    Friend LignesDeLaPage As Integer

    Public Sub New(grille As DataGridView, document As PrintDocument, centrer As Boolean, titreSurChaquePage As Boolean,
                   titre As String, policeTitre As Font, couleurTitre As Color, paginer As Boolean)
        _grille = grille
        _document = document
        _centrer = centrer
        _titreSurChaquePage = titreSurChaquePage
        _titre = titre
        _policeTitre = policeTitre
        _couleurTitre = couleurTitre
        _paginer = paginer
    End Sub

    ''' <summary>Draws the next page; True while pages remain.</summary>
    Public Function DrawDataGridView(g As Graphics, taillePolice As Integer) As Boolean
        Dim zone As RectangleF = ZoneImprimable()
        ' Columns and rows are read again on each page, so hidden columns and the grid's current
        ' order are what is printed.
        Dim colonnes As List(Of DataGridViewColumn) = _grille.Columns.Cast(Of DataGridViewColumn)().
            Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
        ' The grid's empty new-row line is never printed.
        Dim lignes As List(Of DataGridViewRow) = _grille.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).ToList()
        Dim y As Single = zone.Top
        _page += 1
        ' An empty title draws nothing and takes no height.
        If _titre <> "" AndAlso (_page = 1 OrElse _titreSurChaquePage) Then
            Dim tailleTitre As SizeF = g.MeasureString(_titre, _policeTitre, CInt(zone.Width))
            Dim x As Single = If(_centrer, zone.Left + (zone.Width - tailleTitre.Width) / 2, zone.Left)
            Using pinceau As New SolidBrush(_couleurTitre)
                g.DrawString(_titre, _policeTitre, pinceau, x, y)
            End Using
            ' The title is followed by a gap of 10 before the header row.
            y += tailleTitre.Height + 10
        End If
        ' Math.Max keeps the scale finite when no column is visible or all widths are 0.
        Dim largeurGrille As Single = Math.Max(1, colonnes.Sum(Function(c) c.Width))
        ' Columns of 100 and 300 pixels on a zone 750 wide give a scale of 1.875, so the cells are
        ' 187.5 and 562.5 wide.
        Dim echelle As Single = zone.Width / largeurGrille
        ' A size of 0 or less falls back to 8 points.
        Using police As New Font("Tahoma", If(taillePolice > 0, taillePolice, 8), FontStyle.Regular, GraphicsUnit.Point),
              gras As New Font("Tahoma", If(taillePolice > 0, taillePolice, 8), FontStyle.Bold, GraphicsUnit.Point)
            ' The 6 added to the line height leaves room for the 3 of top inset that DessinerLigne
            ' gives the text.
            Dim hauteur As Single = police.GetHeight(g) + 6
            ' The bold header on a grey background is repeated at the top of every page.
            y = DessinerLigne(g, colonnes.Select(Function(c) c.HeaderText).ToList(), colonnes, echelle, zone.Left, y, hauteur, gras, Brushes.Gainsboro)
            LignesDeLaPage = 0
            ' A row is drawn when it fits, or when the page has none yet, so a row taller than the
            ' space left still prints instead of giving empty pages; without pagination, all the
            ' rows go on one page, past its bottom.
            While _ligneSuivante < lignes.Count AndAlso (y + hauteur <= zone.Bottom OrElse LignesDeLaPage = 0 OrElse Not _paginer)
                Dim ligne As DataGridViewRow = lignes(_ligneSuivante)
                y = DessinerLigne(g, colonnes.Select(Function(c) Convert.ToString(ligne.Cells(c.Index).FormattedValue)).ToList(), colonnes, echelle, zone.Left, y, hauteur, police, Nothing)
                _ligneSuivante += 1
                LignesDeLaPage += 1
            End While
        End Using
        ' True while rows remain to be drawn on a further page.
        If _ligneSuivante < lignes.Count Then Return True
        ' The next print starts again from the first row.
        _ligneSuivante = 0
        _page = 0
        Return False
    End Function

    ''' <summary>The page less its margins; an A4 page with 0.4 inch margins where no printer gives the settings.</summary>
    Private Function ZoneImprimable() As RectangleF
        ' DefaultPageSettings throws InvalidPrinterException when no printer is installed.
        Try
            Dim reglages As PageSettings = _document.DefaultPageSettings
            Return New RectangleF(reglages.Margins.Left, reglages.Margins.Top,
                                  reglages.Bounds.Width - reglages.Margins.Left - reglages.Margins.Right,
                                  reglages.Bounds.Height - reglages.Margins.Top - reglages.Margins.Bottom)
        Catch ex As InvalidPrinterException
            ' In hundredths of an inch, as PageSettings gives them: a zone of 747 by 1089 starting
            ' at 40, 40.
            Return New RectangleF(40, 40, 827 - 80, 1169 - 80)
        End Try
    End Function

    Private Shared Function DessinerLigne(g As Graphics, textes As List(Of String), colonnes As List(Of DataGridViewColumn), echelle As Single,
                                          x As Single, y As Single, hauteur As Single, police As Font, fond As Brush) As Single
        For i As Integer = 0 To colonnes.Count - 1
            ' Each cell takes its column's width times the scale, so the row fills the zone's
            ' width.
            Dim cellule As New RectangleF(x, y, colonnes(i).Width * echelle, hauteur)
            If fond IsNot Nothing Then g.FillRectangle(fond, cellule)
            g.DrawRectangle(Pens.Gray, cellule.X, cellule.Y, cellule.Width, cellule.Height)
            ' The text is inset 2 at each side and 3 at the top; drawn in a rectangle, it wraps
            ' and is clipped to the cell.
            g.DrawString(textes(i), police, Brushes.Black, New RectangleF(cellule.X + 2, cellule.Y + 3, cellule.Width - 4, cellule.Height - 3))
            x += cellule.Width
        Next
        ' Returns the top of the next row, which the caller uses as its new y.
        Return y + hauteur
    End Function
End Class
