Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json

Partial Public Class frm_Navigateur



#Region "DECODE"
    ''' <summary>
    ''' CONVERTIS les expressions commencant par &# en caractères
    ''' </summary>
    Private Function decode(e_txt As String)
        ' Two-digit hex codes: "&#xE9;" gives Mid(..., 4, 2) = "E9", read as &hE9 = 233, "é".
        Dim reg As New Regex("&#x([0-9a-fA-F]{2});", RegexOptions.IgnoreCase)

        ' e_txt must not be Nothing, since IsMatch throws on it.
        If reg.IsMatch(e_txt) Then
            For Each mat As Match In reg.Matches(e_txt)
                Try
                    ' Replace swaps every occurrence, so a repeated entity is handled once and its
                    ' later matches change nothing.
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt("&h" & Mid(mat.Value, 4, mat.Value.Length - 4))))
                Catch ex As Exception
                End Try
            Next
        End If

        ' Only codes of two to four digits are converted; "&#9;" or "&#128512;" stay unchanged.
        Dim regH As New Regex("&#([0-9]{3});", RegexOptions.IgnoreCase)
        If regH.IsMatch(e_txt) Then
            For Each mat As Match In regH.Matches(e_txt)
                Try
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt(Mid(mat.Value, 3, mat.Value.Length - 3))))
                Catch ex As Exception
                End Try
            Next
        End If

        Dim regD As New Regex("&#([0-9]{2});", RegexOptions.IgnoreCase)
        If regD.IsMatch(e_txt) Then
            For Each mat As Match In regD.Matches(e_txt)
                Try
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt(Mid(mat.Value, 3, mat.Value.Length - 3))))
                Catch ex As Exception
                End Try
            Next
        End If

        Dim regHH As New Regex("&#x([0-9a-fA-F]{4});", RegexOptions.IgnoreCase)

        If regHH.IsMatch(e_txt) Then
            For Each mat As Match In regHH.Matches(e_txt)
                Try
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt("&h" & Mid(mat.Value, 4, mat.Value.Length - 4))))
                Catch ex As Exception
                End Try
            Next
        End If

        ' Three digits after "&#x" are read as hexadecimal.
        Dim regHHH As New Regex("&#x([0-9a-fA-F]{3});", RegexOptions.IgnoreCase)
        If regHHH.IsMatch(e_txt) Then
            For Each mat As Match In regHHH.Matches(e_txt)
                Try
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt("&h" & Mid(mat.Value, 4, mat.Value.Length - 4))))
                Catch ex As Exception
                End Try
            Next
        End If

        ' Read as decimal: "&#8217;" gives U+2019. A match with hex letters fails CInt, and the
        ' empty Catch leaves it in the text.
        Dim regDH As New Regex("&#([0-9a-fA-F]{4});", RegexOptions.IgnoreCase)
        If regDH.IsMatch(e_txt) Then
            For Each mat As Match In regDH.Matches(e_txt)
                Try
                    e_txt = Replace(e_txt, mat.Value, ChrW(CInt(Mid(mat.Value, 3, mat.Value.Length - 3))))
                Catch ex As Exception

                End Try
            Next
        End If
        Return e_txt
    End Function

    ''' <summary>
    ''' ENLEVE LES TABULATIONS, REMPLACE LES ESPACES INSECABLES ET ENLEVE LES ESPACES EN DEBUT ET EN FIN DE CHAINE
    ''' </summary>
    Public Function Trim2(st As String) As String
        If st IsNot Nothing Then
            ' Tabs are removed everywhere, not only at the ends.
            Trim2 = st.Replace(vbTab, "")
            ' Done before Trim so non-breaking spaces at the ends are trimmed too.
            Trim2 = Trim2.Replace(Chr(160), " ")
            Trim2 = Trim(Trim2)
        Else
            Trim2 = ""
        End If

    End Function

#End Region


End Class
