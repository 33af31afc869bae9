' Text clean-up helpers for the browser form, each taking a string and returning a new one, with
' no shared state. TraitementCHR63 relies on Trim_complexe: it trims the edge blanks, deletes
' every character whose Asc code is 63, then trims again. DecodeString turns percent-escaped text
' back into characters through a fixed, ordered chain of Regex.Replace calls, then deletes longer
' runs of escapes that are still undecoded. CountOccurrences counts non-overlapping matches of one
' string in another.
Partial Public Class frm_Navigateur

	''' <summary>
	''' Returns the input with every character whose Asc value is 63 removed and edge blanks
	''' trimmed, or "" for Nothing; on any exception it falls back to the trimmed input.
	''' </summary>
	Private Function TraitementCHR63(ByVal str As String) As String
		If str Is Nothing Then
			Return ""
		End If

		Dim i As Integer = 1
		Dim s As String


		' The string is trimmed first; positions are then read and removed in str itself, so a
		' blank left at either end by a removal does not shift them.
		str = Trim_complexe(str)
		' s keeps the trimmed text as the fallback for the Catch, so even a failed pass still
		' returns a trimmed string.
		s = str
		Try
			Do
				' Mid is 1-based and the inner loop keeps deleting at the same position, so a run
				' of code-63 characters goes without advancing i. For "a??b", position 2 is
				' deleted twice, giving "ab", and i then moves on to 3, which is past the end.
				Do While Asc(Mid(str, i, 1)) = 63
					' String.Remove is zero-based, hence i - 1 for the 1-based position i.
					str = str.Remove(i - 1, 1)
					' When a deletion leaves i past the end, Exit Do leaves only the inner loop.
					' The outer loop then ends because i + 1 exceeds the length.
					If str.Length < i Then
						Exit Do
					End If
				Loop
				i = i + 1
			Loop Until i > str.Length

			' Deleting characters can expose blanks at an end. For "? x", removing the first
			' character leaves " x", and this second trim makes it "x".
			str = Trim_complexe(str)
		Catch ex As Exception
			str = s
		End Try
		Return str
	End Function
	'-------------------------------------------
	'-- procedure qui décode les chaines
	'-- url encodées
	'-- mais aussi html encodées
	'-------------------------------------------
	Function DecodeString(ByVal strStringToDecode As String)
		Try
			' The patterns are matched case-sensitively and use only uppercase hex, so lowercase
			' escapes such as "%c3%a9" pass through unchanged. Up to the catch-all rules further
			' down, no pattern holds a regex metacharacter, so each one acts as literal text.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%A2", "-")

			' Each of these is a base letter followed by an escaped combining-mark sequence. The
			' pair is collapsed into a single precomposed accented letter.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "e%CC%81", "é")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "e%CC%80", "è")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "e%CC%82", "ê")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "a%CC%80", "à")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "a%CC%82", "â")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "i%CC%82", "î")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "o%CC%82", "ô")

			' The single-escape rules further down would give the same "://", so this line only
			' handles that common trio in one step.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3A%2F%2F", "://")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%9C", """")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%9D", """")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%99", "'")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C5%93", "œ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%93", "–")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%A6", "…")

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%98", "‘")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%91", "‑")
			' These three sequences are deleted outright rather than mapped to a character.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%8B", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%8A", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%86", "")

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%94", "—")

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%80%9A", "‚")

			' Two-byte UTF-8 sequences are mapped to their character here, before the
			' single-escape rules run. %C2%AB and %C2%BB both become a plain double quote.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A4", "ä")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A6", "æ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A9", "é")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AB", "ë")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AE", "î")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B4", "ô")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B6", "ö")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%BB", "û")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%BC", "ü")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A8", "è")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AA", "ê")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A7", "ç")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A0", "à")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A1", "á")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A2", "â")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%A3", "ã")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B1", "ñ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AF", "ï")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%89", "É")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B9", "ù")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%87", "Ç")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%BF", "ÿ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%94", "Ô")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%85", "Å")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AC", "ì")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%AD", "í")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%BA", "ú")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%B4", "´")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B8", "ø")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B3", "ó")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%AB", """")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%BB", """")
			' These three sequences are deleted.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%AD", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%85", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%96", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%88", "È")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%80", "À")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%82", "Â")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%92", "'")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%B0", "°")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%8A", "Ê")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%B5", "õ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%B2", "²")
			' %C2%A0 becomes an ordinary space, not Chr(160), so Trim_complexe sees it as a plain
			' blank.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%A0", Space(1))

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C2%9C", "œ")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%C3%8E", "Î")

			' Single-byte ASCII escapes are decoded from here on.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%21", "!")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%20", Space(1))

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%22", """")

			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%23", "#")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%24", "$")
			' "%" is produced here, before the later single-escape rules run. So a doubly escaped
			' "%2561" becomes "%61" at this step and then "a" at the lowercase-letter rules.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%25", "%")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%26", "&")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%27", "'")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%28", "(")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%29", ")")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2A", "*")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2B", "+")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2C", ",")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2D", "-")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2E", ".")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%2F", "/")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%30", "0")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%31", "1")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%32", "2")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%33", "3")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%34", "4")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%35", "5")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%36", "6")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%37", "7")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%38", "8")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%39", "9")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3A", ":")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3B", ";")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3C", "<")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3D", "=")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3E", ">")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%3F", "?")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%40", "@")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%5B", "[")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%5C", "\")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%5D", "]")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%5E", "^")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%5F", "_")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%60", "`")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%7B", "{")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%7C", "|")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%7D", "}")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%7E", "~")
			' These four escapes above %7F are each mapped to a single character. Any other lone
			' high escape is left as it is.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%82", "‚")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%84", "„")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%89", "‰")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%88", "ˆ")
			' Only lowercase letters are mapped, so uppercase letter escapes such as %41 stay
			' encoded.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%61", "a")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%62", "b")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%63", "c")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%64", "d")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%65", "e")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%66", "f")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%67", "g")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%68", "h")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%69", "i")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6A", "j")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6B", "k")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6C", "l")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6D", "m")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6E", "n")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%6F", "o")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%70", "p")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%71", "q")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%72", "r")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%73", "s")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%74", "t")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%75", "u")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%76", "v")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%77", "w")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%78", "x")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%79", "y")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%7A", "z")
			' Both %0A and %0D become LF followed by CR. An encoded CRLF, "%0D%0A", therefore
			' turns into four characters: LF, CR, LF, CR.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%0A", vbLf & vbCr)
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%0D", vbLf & vbCr)

			' Any run of eight, then seven, then six consecutive escapes still left is deleted.
			' Taking the longest runs first removes a run of eight whole instead of leaving two
			' escapes behind. A run of fourteen loses eight here and its remaining six at the
			' third rule, while runs of five or fewer stay unless a rule below matches them.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]", "")
			' Four-escape runs beginning %F0%9F are deleted, then three-escape runs beginning
			' %E2%9C, then the fixed sequence %E2%AD%90.
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "\%F0\%9F\%[0-9A-F][0-9A-F]\%[0-9A-F][0-9A-F]", "")
			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "\%E2\%9C\%[0-9A-F][0-9A-F]", "")


			strStringToDecode = System.Text.RegularExpressions.Regex.Replace(strStringToDecode, "%E2%AD%90", "")

			Dim b As String = strStringToDecode

			Return b
		Catch ex As Exception
			Return strStringToDecode
		End Try

	End Function
	''' <summary>
	''' Each search resumes just after the end of the previous match, so matches never overlap:
	''' "aaaa" with "aa" gives 2, not 3. IndexOf(String, Int32) compares using the current culture.
	''' Expression must not be Nothing, since IndexOf is called on it directly.
	''' </summary>
	Function CountOccurrences(ByVal Expression As String, ByVal Find As String) As Integer
		Dim iCount As Integer = 0
		Dim iOffset As Integer = Expression.IndexOf(Find, 0)
		Do Until iOffset = -1
			iCount = iCount + 1
			iOffset = Expression.IndexOf(Find, iOffset + Find.Length)
		Loop
		Return iCount

	End Function
	''' <summary>
	''' Strips leading and then trailing Chr(160), space, LF, CR and tab characters, and returns ""
	''' for Nothing. st is never assigned, so the caller's ByRef variable stays unchanged.
	''' </summary>
	Private Function Trim_complexe(ByRef st As String) As String
		If st Is Nothing Then
			Return ""
		End If

		Dim stfin As String = st
		Dim s As String
		' The loop reads characters from st but cuts them from stfin. This works because it stops
		' at the first non-blank, so the i-th character of st is always the current first
		' character of stfin. An all-blank input ends with stfin as "", and the trailing loop then
		' does not run.
		For i As Integer = 1 To st.Length
			s = Mid(st, i, 1)
			If s = Chr(160) Or s = " " Or s = vbLf Or s = vbCr Or s = vbTab Then
				' Mid(stfin, 2, Length - 1) drops the first character. A one-character stfin
				' becomes "".
				stfin = Mid(stfin, 2, stfin.Length - 1)
			Else
				Exit For
			End If
		Next
		' The trailing pass walks stfin backwards, dropping its last character until a non-blank
		' appears. For vbTab & " ab " & vbCrLf, the leading pass gives "ab " & vbCrLf and this
		' pass gives "ab".
		For i As Integer = stfin.Length To 1 Step -1
			s = Mid(stfin, i, 1)
			If s = Chr(160) Or s = " " Or s = vbLf Or s = vbCr Or s = vbTab Then
				stfin = Mid(stfin, 1, stfin.Length - 1)
			Else
				Exit For
			End If
		Next
		Return stfin
	End Function
End Class
