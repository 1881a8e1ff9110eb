' Stand-in for the outside MarkupConverter package, which needs WPF and is served by no registry
' here: it turns HTML into RTF holding the fragment's plain text, one paragraph per block.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Public Class HtmlToRtfConverter
    Public Shared Function ConvertHtmlToRtf(ByVal htmlText As String) As String
        Dim text = Regex.Replace(htmlText, "<(script|style|head)[^>]*>.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        text = Regex.Replace(text, "<(br|/p|/div|/li|/h\d)[^>]*>", vbLf, RegexOptions.IgnoreCase)
        text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""))

        Dim rtf As New StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0 Segoe UI;}}")
        For Each line In text.Split(ChrW(10))
            If line.Trim().Length = 0 Then Continue For
            For Each ch In line.Trim()
                If ch = "\"c OrElse ch = "{"c OrElse ch = "}"c Then
                    rtf.Append("\"c).Append(ch)
                ElseIf AscW(ch) < 128 Then
                    rtf.Append(ch)
                Else
                    rtf.Append("\u").Append(CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0))).Append("?")
                End If
            Next
            rtf.Append("\par ")
        Next
        Return rtf.Append("}").ToString()
    End Function
End Class
