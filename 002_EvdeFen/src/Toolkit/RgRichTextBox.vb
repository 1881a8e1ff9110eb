' Extends RichTextBox so that Ctrl+V runs clipboard HTML or RTF through SetRTF, and
' Ctrl+B/I/U/L/E/R run SetSelection. SetRTF applies this control's font family, size and colour to
' the pasted text, as the RG_OnlyMy flags choose. SetSelection changes the style, alignment,
' indent or bullet of the selection, then raises SelectionChanged. The SelectionChanged handler
' passes the box to the attached RgRichToolStrip's TextSelectChange, so the strip's buttons show
' the state of the current selection. Setting any RG_ property calls that handler at once, so the
' toolbar refreshes without waiting for the user to move the caret.
Imports System.ComponentModel

Namespace Toolkit
    <Drawing.ToolboxBitmap(GetType(RgRichTextBox), "CData.RgRichTextBox.bmp")>
    Public Class RgRichTextBox
        Inherits RichTextBox

        ''' <summary>
        ''' Used both as BulletIndent and as the step for IndentLeft/IndentRight in SetSelection, so
        ''' bullets and manual indents line up on the same grid.
        ''' </summary>
        Const STEP_INDENT = 10

        ''' <summary>
        ''' Strip that is told about every selection change; while Nothing, no toolbar is updated.
        ''' </summary>
        Private WithEvents toolBox As RgRichToolStrip = Nothing

        Public Sub New()
            BulletIndent = STEP_INDENT
        End Sub

        <Description("Панель управления для текущего блока")>
        Public Property RG_ToolBox As RgRichToolStrip
            Get
                Return toolBox
            End Get
            Set(value As RgRichToolStrip)
                toolBox = value
                ' Calling the handler here pushes the current selection state to the new strip,
                ' and TextSelectChange also records this box as the strip's target; until then the
                ' strip ignores button clicks.
                RgRichTextBox_SelectionChanged(Me, New EventArgs())
            End Set
        End Property


        ''' <summary>
        ''' When True, SetRTF replaces every font name in pasted RTF with this control's font
        ''' family.
        ''' </summary>
        Dim _onlyMyFont As Boolean = True
        <Description("Использовать только заданный шрифт")>
        Public Property RG_OnlyMyFont As Boolean
            Get
                Return _onlyMyFont
            End Get
            Set(value As Boolean)
                _onlyMyFont = value
                RgRichTextBox_SelectionChanged(Me, New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' When True, SetRTF recolours the pasted range with ForeColor.
        ''' </summary>
        Dim _onlyMyForeColor As Boolean = True
        <Description("Использовать только заданный цвет шрифта")>
        Public Property RG_OnlyMyForeColor As Boolean
            Get
                Return _onlyMyForeColor
            End Get
            Set(value As Boolean)
                _onlyMyForeColor = value
                RgRichTextBox_SelectionChanged(Me, New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' When True, SetRTF forces every \fs size to the control's font size and removes paragraph
        ''' spacing.
        ''' </summary>
        Dim _onlyMyFontSize As Boolean = True
        <Description("Использовать только заданный размер шрифта")>
        Public Property RG_OnlyMyFontSize As Boolean
            Get
                Return _onlyMyFontSize
            End Get
            Set(value As Boolean)
                _onlyMyFontSize = value
                RgRichTextBox_SelectionChanged(Me, New EventArgs())
            End Set
        End Property

        ''' <summary>
        ''' Chooses how ProcessCmdKey converts clipboard HTML; "none" leaves the paste to the base
        ''' control.
        ''' </summary>
        Dim _convertHtml As RichBox.ClipboardHtmlType = RichBox.ClipboardHtmlType.TalleDor
        <Description("Тип парсера HTML кода")>
        Public Property ConverterHTML As RichBox.ClipboardHtmlType
            Get
                Return _convertHtml
            End Get
            Set(value As RichBox.ClipboardHtmlType)
                _convertHtml = value
            End Set
        End Property

        Private Sub RgRichTextBox_SelectionChanged(sender As Object, e As EventArgs) Handles Me.SelectionChanged
            If toolBox IsNot Nothing Then toolBox.TextSelectChange(Me)
        End Sub

        ''' <summary>
        ''' Returning True marks the key as handled, so the base RichTextBox does not also process
        ''' it. Ctrl+V tries HTML first, then RTF, then plain text, and a clipboard with none of
        ''' these is swallowed.
        ''' </summary>
        Protected Overrides Function ProcessCmdKey(ByRef m As Message, keyData As Keys) As Boolean

            ' keyData must equal the exact combination, so Ctrl+Shift+V does not match and goes to
            ' the base class.
            If keyData = (Keys.V Or Keys.Control) Then

                If My.Computer.Clipboard.ContainsData(DataFormats.Html) Then
                    Try

                        ' Any exception from a converter lands in the Catch below, including the
                        ' ArgumentException for an unknown type.
                        Select Case _convertHtml
                            Case RichBox.ClipboardHtmlType.none
                                Return MyBase.ProcessCmdKey(m, keyData)
                            Case RichBox.ClipboardHtmlType.MarkupConverter
                                ' Replaces every em size with a fixed 14pt, e.g. "1.5em" and "2em"
                                ' both become "14pt".
                                Dim clHtml As String = System.Text.RegularExpressions.Regex.Replace(My.Computer.Clipboard.GetData(DataFormats.Html), "\d+(\.\d+)*em", "14pt")
                                Dim m_StartHtml As Integer = clHtml.IndexOf("<html")
                                ' The HTML clipboard format puts a header before the markup;
                                ' IndexOf is 0-based and Mid is 1-based, so an index of 120
                                ' becomes Mid(..., 121) and starts exactly at "<html". If "<html"
                                ' is not found, the whole string is passed on.
                                If m_StartHtml > -1 Then clHtml = Mid(clHtml, m_StartHtml + 1)

                                Dim rtfHtml = MarkupConverter.HtmlToRtfConverter.ConvertHtmlToRtf(clHtml)

                                SetRTF(rtfHtml)
                            Case RichBox.ClipboardHtmlType.TalleDor
                                Dim clHtml = My.Computer.Clipboard.GetData(DataFormats.Html)
                                Dim m_StartHtml As Integer = clHtml.IndexOf("<html")
                                If m_StartHtml > -1 Then clHtml = Mid(clHtml, m_StartHtml + 1)

                                Dim rtfHtml = Parsers.Parser_HTML.HtmlToRtfConverter(clHtml)

                                SetRTF(rtfHtml)
                            Case Else
                                Throw New ArgumentException("Неизвестный тип парсера HTML")
                        End Select

                    Catch ex As Exception
                        ' Fallback: text that starts like RTF (e.g. "{\rtf1") is pasted through
                        ' SetRTF; otherwise the user may choose to paste it as plain text.
                        If My.Computer.Clipboard.ContainsText() Then
                            Dim clHtml As String = My.Computer.Clipboard.GetText()
                            If System.Text.RegularExpressions.Regex.Match(clHtml, "\{\\rtf\d+").Success Then
                                SetRTF(clHtml)
                            Else
                                Dim ok = MsgBox($"Не удалось вставить фрагмент HTML!{vbCrLf}{vbCrLf}Вставить фрагмент как обычный текст?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                                If ok = MsgBoxResult.Yes Then
                                    Paste(DataFormats.GetFormat(DataFormats.Text))
                                End If
                            End If
                        Else
                            MsgBox("Не удалось вставить фрагмент HTML", MsgBoxStyle.Critical)
                        End If
                    End Try

                    ' True even after a failed conversion, so the base paste never runs when the
                    ' clipboard held HTML.
                    Return True
                ElseIf My.Computer.Clipboard.ContainsData(DataFormats.Rtf) Then
                    Dim clRtf As String = My.Computer.Clipboard.GetData(DataFormats.Rtf)
                    SetRTF(clRtf)
                    Return True
                ElseIf My.Computer.Clipboard.ContainsData(DataFormats.Text) Then
                    ' Plain text is left to the base class, which pastes it with the current
                    ' formatting.
                    Return MyBase.ProcessCmdKey(m, keyData)
                Else
                    Return True
                End If
            ElseIf keyData = (Keys.B Or Keys.Control) Then
                ' The shortcuts share SetSelection with the toolbar buttons, so keyboard and
                ' toolbar behave the same.
                SetSelection(RichBox.ButtonType.Bold)
                Return True
            ElseIf keyData = (Keys.I Or Keys.Control) Then
                SetSelection(RichBox.ButtonType.Italic)
                Return True
            ElseIf keyData = (Keys.U Or Keys.Control) Then
                SetSelection(RichBox.ButtonType.Underline)
                Return True
            ElseIf keyData = (Keys.L Or Keys.Control) Then
                SetSelection(RichBox.ButtonType.HAlignmentLeft)
                Return True
            ElseIf keyData = (Keys.E Or Keys.Control) Then
                SetSelection(RichBox.ButtonType.HAlignmentCentr)
                Return True
            ElseIf keyData = (Keys.R Or Keys.Control) Then
                SetSelection(RichBox.ButtonType.HAlignmentRirht)
                Return True
            End If

            Return MyBase.ProcessCmdKey(m, keyData)
        End Function

        ''' <summary>
        ''' Adjusts the RTF, pastes it through the clipboard, selects the inserted range to fix the
        ''' offset and colour, then leaves the caret after the inserted text.
        ''' </summary>
        Private Sub SetRTF(data As String)

            ' Any selected text is replaced by the paste, so the selection start marks where the
            ' inserted text begins.
            Dim cursorPosition = SelectionStart

            If _onlyMyFont Then
                ' Renames font-table entries such as "\fcharset0 Arial;". The second pattern
                ' covers entries such as "{\f0 Arial;" that have no \fcharset.
                data = System.Text.RegularExpressions.Regex.Replace(data, "(\\fcharset\d+\s)([^;]+)(;)", $"$1{Font.FontFamily.Name}$3")
                data = System.Text.RegularExpressions.Regex.Replace(data, "(\{\\f\d+\s)([^;]+)(;)", $"$1{Font.FontFamily.Name}$3")
            End If

            If _onlyMyFontSize Then
                ' RTF \fs is in half-points, so an 11pt font gives \fs22. CInt rounds halves to
                ' even, so a 10.5pt font gives \fs20.
                data = System.Text.RegularExpressions.Regex.Replace(data, "\\fs\d+", "\fs" & CInt(Font.Size) * 2)
                data = System.Text.RegularExpressions.Regex.Replace(data, "\\sa\d+", "")
                data = System.Text.RegularExpressions.Regex.Replace(data, "\\sb\d+", "")
            End If

            ' The clipboard is left holding the adjusted RTF after the paste.
            My.Computer.Clipboard.SetData(DataFormats.Rtf, data)
            Paste(DataFormats.GetFormat(DataFormats.Rtf))


            ' After Paste the caret sits at the end of the inserted text: a cursor at 5 that ends
            ' at 25 selects 20 characters.
            Dim start As Integer = Me.SelectionStart
            Me.SelectionStart = cursorPosition
            Me.SelectionLength = start - cursorPosition

            If _onlyMyFont OrElse _onlyMyFontSize Then
                ' Clears any superscript or subscript offset carried in by the pasted text.
                SelectionCharOffset = 0
            End If

            If _onlyMyForeColor Then
                SelectionColor = ForeColor
            End If

            ' Collapses the selection after the pasted text so typing continues there.
            Me.SelectionLength = 0
            Me.SelectionStart = start
        End Sub

        ''' <summary>
        ''' Each style case toggles against curFont: if curFont is bold, bold is cleared for the
        ''' whole selection, otherwise it is set. The new Font also gives the whole selection
        ''' curFont's family and size.
        ''' </summary>
        Public Sub SetSelection(type As RichBox.ButtonType)
            ' A selection of several fonts has no SelectionFont; it takes the control's font.
            Dim curFont As Font = If(SelectionFont, Font)
            Dim FS As FontStyle = curFont.Style
            Select Case type
                Case RichBox.ButtonType.Bold
                    If curFont.Bold = True Then
                        ' E.g. Bold|Italic with Bold set gives Italic alone.
                        FS = FS And Not FontStyle.Bold
                    Else
                        FS = FS Or FontStyle.Bold
                    End If
                    SelectionFont = New Font(curFont, FS)
                Case RichBox.ButtonType.Italic
                    If curFont.Italic = True Then
                        FS = FS And Not FontStyle.Italic
                    Else
                        FS = FS Or FontStyle.Italic
                    End If
                    SelectionFont = New Font(curFont, FS)
                Case RichBox.ButtonType.Underline
                    If curFont.Underline = True Then
                        FS = FS And Not FontStyle.Underline
                    Else
                        FS = FS Or FontStyle.Underline
                    End If
                    SelectionFont = New Font(curFont, FS)
                Case RichBox.ButtonType.Strikeout
                    If curFont.Strikeout = True Then
                        FS = FS And Not FontStyle.Strikeout
                    Else
                        FS = FS Or FontStyle.Strikeout
                    End If
                    SelectionFont = New Font(curFont, FS)

                Case RichBox.ButtonType.HAlignmentLeft
                    SelectionAlignment = HorizontalAlignment.Left
                Case RichBox.ButtonType.HAlignmentCentr
                    SelectionAlignment = HorizontalAlignment.Center
                Case RichBox.ButtonType.HAlignmentRirht
                    SelectionAlignment = HorizontalAlignment.Right

                Case RichBox.ButtonType.IndentLeft
                    Dim indent = SelectionIndent
                    indent -= STEP_INDENT
                    ' Clamped at zero: an indent of 5 becomes -5 and then 0. IndentRight below has
                    ' no upper bound.
                    If indent < 0 Then indent = 0
                    SelectionIndent = indent
                Case RichBox.ButtonType.IndentRight
                    SelectionIndent += STEP_INDENT
                Case RichBox.ButtonType.Bullet
                    SelectionBullet = Not SelectionBullet
            End Select

            ' Raised so that the handler above refreshes the attached strip with the new
            ' formatting.
            OnSelectionChanged(New EventArgs())
        End Sub

        ''' <summary>
        ''' Lets outside code force a toolbar refresh without changing the selection.
        ''' </summary>
        Public Sub Selection_Changed()
            Me.OnSelectionChanged(New EventArgs())
        End Sub
    End Class
End Namespace
