' Stand-in for gaps of Mono's printing (System.Drawing on CUPS). On a printer's page, text drawn
' into a rectangle as tall as its font's height draws nothing, where on a bitmap it draws; and a
' print preview leaves its own print controller on the document, so that a print after it sends
' nothing to the printer. The program's prints (the table, the record sheets) go through
' ImpressionParImage, set on the document where the program prints: each page is drawn on a bitmap,
' which is then put on the printer's page. And Mono makes each page, a preview's as a printer's, the
' paper's size upright, whatever the orientation, where the program lays a landscape page out across:
' while the table prints, its landscape page is a paper of that page's size, upright.
Imports System.Drawing.Printing

Partial Class Accueil

    Private _reglagesPaysage As PageSettings

    Private Sub ImpressionMono_Debut(sender As Object, e As PrintEventArgs) Handles MyPrintDocument.BeginPrint
        _reglagesPaysage = Nothing
        If Not MyPrintDocument.DefaultPageSettings.Landscape Then Return
        _reglagesPaysage = MyPrintDocument.DefaultPageSettings
        Dim droite As PageSettings = CType(_reglagesPaysage.Clone(), PageSettings)
        droite.PaperSize = New PaperSize(_reglagesPaysage.PaperSize.PaperName, _reglagesPaysage.PaperSize.Height, _reglagesPaysage.PaperSize.Width)
        droite.Landscape = False
        MyPrintDocument.DefaultPageSettings = droite
    End Sub

    ' The program's settings given back (the print job keeps the upright ones); and, once the print is
    ' over, a preview's controller taken off the document, which Mono's next preview would use again,
    ' its pages going to the first preview.
    Private Sub ImpressionMono_Fin(sender As Object, e As PrintEventArgs) Handles MyPrintDocument.EndPrint
        If _reglagesPaysage IsNot Nothing Then MyPrintDocument.DefaultPageSettings = _reglagesPaysage
        _reglagesPaysage = Nothing
        BeginInvoke(New MethodInvoker(Sub()
                                          If TypeOf MyPrintDocument.PrintController Is PrintControllerWithStatusDialog Then MyPrintDocument.PrintController = New ImpressionParImage()
                                      End Sub))
    End Sub
End Class

''' <summary>Prints each page drawn on a bitmap of 300 dots an inch, in the page's hundredths of an inch.</summary>
Public Class ImpressionParImage
    Inherits PrintController

    Private Const ECHELLE As Integer = 3
    Private ReadOnly _imprimante As New StandardPrintController()
    Private _page As Graphics
    Private _image As Bitmap
    Private _dessin As Graphics

    Public Overrides Sub OnStartPrint(document As PrintDocument, e As PrintEventArgs)
        _imprimante.OnStartPrint(document, e)
    End Sub

    Public Overrides Function OnStartPage(document As PrintDocument, e As PrintPageEventArgs) As Graphics
        _page = _imprimante.OnStartPage(document, e)
        _image = New Bitmap(e.PageBounds.Width * ECHELLE, e.PageBounds.Height * ECHELLE)
        _image.SetResolution(100 * ECHELLE, 100 * ECHELLE)
        _dessin = Graphics.FromImage(_image)
        _dessin.Clear(Color.White)
        _dessin.ScaleTransform(ECHELLE, ECHELLE)
        Return _dessin
    End Function

    Public Overrides Sub OnEndPage(document As PrintDocument, e As PrintPageEventArgs)
        _dessin.Dispose()
        _page.DrawImage(_image, New Rectangle(0, 0, e.PageBounds.Width, e.PageBounds.Height))
        _image.Dispose()
        _imprimante.OnEndPage(document, e)
    End Sub

    Public Overrides Sub OnEndPrint(document As PrintDocument, e As PrintEventArgs)
        _imprimante.OnEndPrint(document, e)
    End Sub
End Class
