' Stand-in for Microsoft Edge WebView2 (Microsoft.Web.WebView2.WinForms.WebView2), whose runtime does not
' exist here: a plain control that keeps the address it is given. No page is rendered and no script runs.
Namespace Global.Microsoft.Web.WebView2.WinForms

    Public Class CoreWebView2CreationProperties
    End Class

    Public Class WebView2
        Inherits Global.System.Windows.Forms.Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Public Property Source As Global.System.Uri
        Public Property CreationProperties As CoreWebView2CreationProperties
        Public Property DefaultBackgroundColor As Global.System.Drawing.Color
        Public Property ZoomFactor As Double = 1.0

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace Global.Microsoft.Web.WebView2.Core
    Public Class CoreWebView2
    End Class
End Namespace
