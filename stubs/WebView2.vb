' Stand-in for Microsoft Edge WebView2 (Microsoft.Web.WebView2.WinForms.WebView2), whose runtime does not
' exist here: a plain control that loads a page over HTTP or from a file, shows its text, keeps the history
' for back and forward, raises the navigation events, and gives the page's HTML to the one script that asks
' for it (document.documentElement.outerHTML). No other script is run and nothing is rendered.
Imports System.Net
Imports System.Text.RegularExpressions

Namespace Global.Microsoft.Web.WebView2.Core

    Public Class CoreWebView2
    End Class

    Public Class CoreWebView2NavigationStartingEventArgs
        Inherits EventArgs

        Public Sub New(uri As String)
            Me.Uri = uri
        End Sub

        Public ReadOnly Property Uri As String
        Public Property Cancel As Boolean
    End Class

    Public Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs

        Public Sub New(isSuccess As Boolean, httpStatusCode As Integer)
            Me.IsSuccess = isSuccess
            Me.HttpStatusCode = httpStatusCode
        End Sub

        Public ReadOnly Property IsSuccess As Boolean
        Public ReadOnly Property HttpStatusCode As Integer
    End Class

End Namespace

Namespace Global.Microsoft.Web.WebView2.WinForms

    Public Class CoreWebView2CreationProperties
    End Class

    Public Class WebView2
        Inherits Global.System.Windows.Forms.Control
        Implements Global.System.ComponentModel.ISupportInitialize

        Private ReadOnly _texte As New Global.System.Windows.Forms.TextBox() With {
            .Multiline = True, .ReadOnly = True, .ScrollBars = Global.System.Windows.Forms.ScrollBars.Vertical,
            .Dock = Global.System.Windows.Forms.DockStyle.Fill}
        Private ReadOnly _historique As New List(Of Uri)
        Private _position As Integer = -1
        Private _source As Uri
        Private _html As String = ""

        Public Property CreationProperties As CoreWebView2CreationProperties
        Public Property DefaultBackgroundColor As Global.System.Drawing.Color
        Public Property ZoomFactor As Double = 1.0

        Public Event NavigationStarting As EventHandler(Of Global.Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs)
        Public Event NavigationCompleted As EventHandler(Of Global.Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs)

        Public Sub New()
            Controls.Add(_texte)
        End Sub

        ''' <summary>The address shown; setting it opens the page.</summary>
        Public Property Source As Uri
            Get
                Return _source
            End Get
            Set(value As Uri)
                If value Is Nothing Then Return
                ' Navigation here finishes before this setter returns, with both events raised and
                ' the history not yet updated. The real control navigates asynchronously and
                ' raises NavigationCompleted later.
                Charger(value)
                _historique.RemoveRange(_position + 1, _historique.Count - _position - 1)
                _historique.Add(value)
                _position = _historique.Count - 1
            End Set
        End Property

        Public ReadOnly Property CanGoBack As Boolean
            Get
                Return _position > 0
            End Get
        End Property

        Public ReadOnly Property CanGoForward As Boolean
            Get
                Return _position < _historique.Count - 1
            End Get
        End Property

        Public Sub GoBack()
            If Not CanGoBack Then Return
            _position -= 1
            Charger(_historique(_position))
        End Sub

        Public Sub GoForward()
            If Not CanGoForward Then Return
            _position += 1
            Charger(_historique(_position))
        End Sub

        Public Sub Reload()
            If _source IsNot Nothing Then Charger(_source)
        End Sub

        ''' <summary>
        ''' Does nothing in this stub. The real Stop halts a navigation still in progress, but here
        ''' none can be, since Charger loads the whole page before returning.
        ''' </summary>
        Public Sub [Stop]()
        End Sub

        ''' <summary>The page's HTML, as JSON, for document.documentElement.outerHTML; "null" for any other script.</summary>
        Public Function ExecuteScriptAsync(script As String) As Task(Of String)
            If script.Trim().TrimEnd(";"c) = "document.documentElement.outerHTML" Then
                Return Task.FromResult(Global.Newtonsoft.Json.JsonConvert.SerializeObject(_html))
            End If
            Return Task.FromResult("null")
        End Function

        Private Sub Charger(adresse As Uri)
            Dim debut As New Global.Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs(adresse.AbsoluteUri)
            RaiseEvent NavigationStarting(Me, debut)
            If debut.Cancel Then Return
            _source = adresse
            Dim statut As Integer = 200
            Try
                If adresse.IsFile Then
                    _html = Global.System.IO.File.ReadAllText(adresse.LocalPath)
                Else
                    Using client As New WebClient() With {.Encoding = Global.System.Text.Encoding.UTF8}
                        client.Headers.Add("User-Agent", "Mozilla/5.0")
                        _html = client.DownloadString(adresse)
                    End Using
                End If
            Catch ex As WebException
                _html = ""
                Dim reponse As HttpWebResponse = TryCast(ex.Response, HttpWebResponse)
                statut = If(reponse Is Nothing, 0, CInt(reponse.StatusCode))
            Catch ex As Global.System.IO.IOException
                _html = ""
                statut = 0
            End Try
            Dim texte As String = Regex.Replace(_html, "<(script|style)\b.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            _texte.Text = WebUtility.HtmlDecode(Regex.Replace(Regex.Replace(texte, "<[^>]*>", " "), "[ \t]+", " ")).Trim()
            RaiseEvent NavigationCompleted(Me, New Global.Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs(statut = 200, statut))
        End Sub

        Public Sub BeginInit() Implements Global.System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements Global.System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
