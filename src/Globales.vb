Imports System.Text.RegularExpressions

''' <summary>
''' What the browser window and its import routines share: the address history file and its
''' reader and writer, the user-agent rotation of the Amazon requests, and the text functions that
''' cut a value out of a page.
''' </summary>
Public Module Globales

    ''' <summary>The file of the addresses typed in the browser's address bar, one per line.</summary>
    Public ListeAdresse As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MesLivres", "ListeAdresse.txt")
    Public Ecrire As System.IO.StreamWriter
    Public Lire As System.IO.StreamReader

    Public PASSER_REQUETE_AMZ As Boolean
    Public USER_AGENT_COURANT As Integer = 1
    Public NB_USER_AGENT As Integer = 1
    Public NB_IMPORTS_AVEC_USER_AGENT_COURANT As Integer

    ''' <summary>
    ''' The text between the first Debut and the next Fin; "" when either is missing. With
    ''' SansBalises the HTML tags are taken out of it.
    ''' </summary>
    Public Function ExtractEntreBalises(Texte As String, Debut As String, Fin As String, SansBalises As Boolean) As String
        If String.IsNullOrEmpty(Texte) OrElse String.IsNullOrEmpty(Debut) OrElse String.IsNullOrEmpty(Fin) Then Return ""
        Dim i As Integer = Texte.IndexOf(Debut, StringComparison.Ordinal)
        If i < 0 Then Return ""
        i += Debut.Length
        Dim j As Integer = Texte.IndexOf(Fin, i, StringComparison.Ordinal)
        If j < 0 Then Return ""
        Dim resultat As String = Texte.Substring(i, j - i)
        If SansBalises Then resultat = Regex.Replace(resultat, "<[^>]*>", "")
        Return resultat
    End Function

    ''' <summary>How many times Motif stands in Texte (ignoring case unless SensibleCasse).</summary>
    Public Function CharCount(Texte As String, Motif As String, SensibleCasse As Boolean) As Integer
        If String.IsNullOrEmpty(Texte) OrElse String.IsNullOrEmpty(Motif) Then Return 0
        Dim comparaison As StringComparison = If(SensibleCasse, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        Dim n As Integer = 0
        Dim i As Integer = Texte.IndexOf(Motif, comparaison)
        While i >= 0
            n += 1
            i = Texte.IndexOf(Motif, i + Motif.Length, comparaison)
        End While
        Return n
    End Function

    ''' <summary>The position (from 1, as InStr) of the Occurrence-th Motif in Texte; 0 when there is none.</summary>
    Public Function PositionOccurence(Texte As String, Motif As String, Occurrence As Integer) As Integer
        If String.IsNullOrEmpty(Texte) OrElse String.IsNullOrEmpty(Motif) Then Return 0
        Dim i As Integer = -Motif.Length
        For n As Integer = 1 To Occurrence
            i = Texte.IndexOf(Motif, i + Motif.Length, StringComparison.Ordinal)
            If i < 0 Then Return 0
        Next
        Return i + 1
    End Function

    ''' <summary>The first four-digit year of a date written in any form; the text as it is when it has none.</summary>
    Public Function ConvertStringEnAnnee(Texte As String) As String
        Dim m As Match = Regex.Match(If(Texte, ""), "\b(1[0-9]{3}|20[0-9]{2})\b")
        If m.Success Then Return m.Value
        Return If(Texte, "")
    End Function

    Public Function SupprimerCaracteresNonChiffres(Texte As String) As String
        Return Regex.Replace(If(Texte, ""), "[^0-9]", "")
    End Function

    Public Function SupprimerCaracteresNonChiffresOuVirgule(Texte As String) As String
        Return Regex.Replace(If(Texte, ""), "[^0-9,]", "")
    End Function

    ''' <summary>A price as the record keeps it: digits with a decimal comma, tags, currency and spaces left out.</summary>
    Public Function formate_prix(Prix As String) As String
        Dim texte As String = Regex.Replace(If(Prix, ""), "<[^>]*>", "").Replace("&nbsp;", "").Replace(".", ",")
        Return SupprimerCaracteresNonChiffresOuVirgule(texte).Trim(","c)
    End Function

    ''' <summary>The page's HTML character references (&amp;eacute;, &amp;#233;, …) turned back into their letters.</summary>
    Public Function DecodagePersoAccent(Texte As String) As String
        Return System.Net.WebUtility.HtmlDecode(If(Texte, ""))
    End Function

    Public Function VirerCommentaire(Texte As String) As String
        Return Regex.Replace(If(Texte, ""), "<!--.*?-->", "", RegexOptions.Singleline)
    End Function

    Public Function VirerStyle(Texte As String) As String
        Return Regex.Replace(If(Texte, ""), "<style\b.*?</style>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
    End Function

    ''' <summary>The page at Url, read as text; "" when it can't be read.</summary>
    Public Function ReadHtmlFromUrl(Url As String) As String
        Try
            Using client As New WebClientTimeOut(9000)
                client.Encoding = System.Text.Encoding.UTF8
                Return client.DownloadString(Url)
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Module

''' <summary>A WebClient whose requests give up after the given number of milliseconds.</summary>
Public Class WebClientTimeOut
    Inherits System.Net.WebClient

    Private ReadOnly _delai As Integer

    Public Sub New(DelaiMs As Integer)
        _delai = DelaiMs
    End Sub

    Protected Overrides Function GetWebRequest(address As Uri) As System.Net.WebRequest
        Dim requete As System.Net.WebRequest = MyBase.GetWebRequest(address)
        requete.Timeout = _delai
        Return requete
    End Function
End Class
