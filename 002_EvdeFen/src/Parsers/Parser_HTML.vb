Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Parsers
    ''' <summary>
    ''' Преобразование фрагмента HTML из буфера обмена в RTF для RgRichTextBox
    ''' </summary>
    Public Class Parser_HTML

        ''' <summary>
        ''' The regex has three alternatives. Comments match with no groups. Tags give group 1 "/"
        ''' for a closing tag, group 2 the tag name and group 3 a self-closing slash. Group 4 is
        ''' each run of text between tags.
        ''' </summary>
        Private Shared ReadOnly tagRegex As New Regex("<!--.*?-->|<(/?)([a-zA-Z][a-zA-Z0-9]*)[^>]*?(/?)>|([^<]+)", RegexOptions.Singleline)

        ''' <summary>
        ''' Текст с абзацами и переносами строк, полужирный, наклонный, подчёркнутый и зачёркнутый,
        ''' списки как маркированные абзацы; остальные теги дают свой текст, сущности раскрываются
        ''' </summary>
        Public Shared Function HtmlToRtfConverter(ByVal html As String) As String
            ' Codepage 1251 with font 0 as Segoe UI in charset 204 (Cyrillic) lets AppendText
            ' write Cyrillic as single bytes. Font 1 is Symbol and supplies the list bullet.
            Dim rtf As New StringBuilder("{\rtf1\ansi\ansicpg1251\deff0{\fonttbl{\f0\fnil\fcharset204 Segoe UI;}{\f1\fnil\fcharset2 Symbol;}}\pard ")
            ' True at the start of a paragraph or line: leading spaces of the next text are
            ' trimmed, and block tags add no empty paragraph.
            Dim startParagraph = True
            ' Counts open script, style, head and title tags; text is dropped while it is above 0.
            Dim skipDepth = 0
            Dim bodyStart = Regex.Match(html, "<body[^>]*>", RegexOptions.IgnoreCase)
            ' Clipboard HTML carries a header before the body, so everything up to and including
            ' the body tag is cut. Without a body tag the whole string is parsed.
            If bodyStart.Success Then html = html.Substring(bodyStart.Index + bodyStart.Length)

            For Each m As Match In tagRegex.Matches(html)
                If m.Groups(4).Success Then
                    If skipDepth > 0 Then Continue For
                    ' Entities are decoded first, then whitespace runs collapse, so "a\r\n   b"
                    ' becomes "a b".
                    Dim text = Regex.Replace(WebUtility.HtmlDecode(m.Groups(4).Value), "\s+", " ")
                    ' Trimmed only at a paragraph start, so a single space between two inline tags
                    ' mid-paragraph is kept.
                    If startParagraph Then text = text.TrimStart()
                    If text.Length = 0 Then Continue For
                    AppendText(rtf, text)
                    startParagraph = False
                    Continue For
                End If
                ' Comments have no group 2 and are skipped here.
                If Not m.Groups(2).Success Then Continue For

                Dim closing = m.Groups(1).Value = "/"
                Select Case m.Groups(2).Value.ToLowerInvariant()
                    Case "script", "style", "head", "title"
                        skipDepth += If(closing, -1, 1)
                        ' Clamping keeps a stray closing tag from making the count negative.
                        ' Otherwise "</style><style>x" would bring it back to 0 and show x.
                        If skipDepth < 0 Then skipDepth = 0
                    Case "b", "strong"
                        ' The trailing space ends the RTF control word and is not printed. Group 3
                        ' is never read, so a self-closing form acts like an opening tag.
                        rtf.Append(If(closing, "\b0 ", "\b "))
                    Case "i", "em"
                        rtf.Append(If(closing, "\i0 ", "\i "))
                    Case "u", "ins"
                        rtf.Append(If(closing, "\ulnone ", "\ul "))
                    Case "s", "strike", "del"
                        rtf.Append(If(closing, "\strike0 ", "\strike "))
                    Case "br"
                        ' \line breaks the line inside the same paragraph, and startParagraph
                        ' trims the next text's leading spaces.
                        rtf.Append("\line ")
                        startParagraph = True
                    Case "li"
                        If Not closing Then
                            ' Each opening li closes the previous paragraph unless already at its
                            ' start. \pard then resets formatting and adds a Symbol bullet (\'B7)
                            ' with a tab and a 200 twip hanging indent.
                            If Not startParagraph Then rtf.Append("\par ")
                            rtf.Append("\pard{\pntext\f1\'B7\tab}{\*\pn\pnlvlblt\pnf1\pnindent0{\pntxtb\'B7}}\fi-200\li200 ")
                            startParagraph = True
                        End If
                    Case "p", "div", "ul", "ol", "h1", "h2", "h3", "h4", "h5", "h6", "tr", "table", "blockquote"
                        ' Opening and closing block tags both end the paragraph once, so nested or
                        ' adjacent blocks give no empty paragraphs. \pard also drops a list
                        ' indent.
                        If Not startParagraph Then
                            rtf.Append("\par\pard ")
                            startParagraph = True
                        End If
                End Select
            Next
            ' Closes the group opened by "{\rtf1" in the header.
            rtf.Append("}")
            Return rtf.ToString()
        End Function

        Private Shared ReadOnly codePage As Encoding = Encoding.GetEncoding(1251, EncoderFallback.ExceptionFallback, DecoderFallback.ExceptionFallback)

        ''' <summary>
        ''' Текст в RTF: служебные символы экранируются, кириллица пишется байтами кодовой страницы
        ''' 1251 (\'hh), прочие символы вне ASCII как \uN?
        ''' </summary>
        Private Shared Sub AppendText(ByVal rtf As StringBuilder, ByVal text As String)
            For Each ch In text
                Select Case ch
                    Case "\"c, "{"c, "}"c
                        ' Backslash and braces are RTF syntax, so each is escaped with a
                        ' backslash.
                        rtf.Append("\"c).Append(ch)
                    Case ChrW(160)
                        rtf.Append("\~")
                    Case Else
                        If AscW(ch) < 128 Then
                            rtf.Append(ch)
                        Else
                            Try
                                ' Example: Cyrillic Ж (U+0416) maps to byte 0xC6 and is written as
                                ' \'c6.
                                Dim code = codePage.GetBytes({ch})(0)
                                rtf.Append("\'").Append(code.ToString("x2"))
                            Catch ex As EncoderFallbackException
                                rtf.Append("\u").Append(CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0))).Append("?")
                            End Try
                        End If
                End Select
            Next
        End Sub
    End Class
End Namespace
