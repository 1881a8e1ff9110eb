Imports System.Reflection
Imports EvdeFen.Toolkit

Public Class RgRichTextBoxTests
    ''' <summary>
    ''' The strip is tied to the box through RG_ToolBox; the Bold button is handed back ByRef so
    ''' tests can click it and read its Checked state.
    ''' </summary>
    Private Shared Function ShowEditor(form As Form, ByRef bold As RgRichToolButton) As RgRichTextBox
        Dim box As New RgRichTextBox With {.Dock = DockStyle.Fill}
        Dim strip As New RgRichToolStrip()
        bold = New RgRichToolButton With {.ButtonType = RichBox.ButtonType.Bold}
        strip.Items.Add(bold)
        form.Controls.Add(box)
        form.Controls.Add(strip)
        box.RG_ToolBox = strip
        form.Show()
        Application.DoEvents()
        Return box
    End Function

    Private Shared Function PressKeys(box As RgRichTextBox, keyData As Keys) As Boolean
        Dim msg As New Message()
        ' ProcessCmdKey is protected, so it is called by reflection with an empty message, the key
        ' coming only through keyData; its Boolean result, True when the box took the key, is
        ' returned.
        Return GetType(RgRichTextBox).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(box, New Object() {msg, keyData})
    End Function

    Private Shared Function IsBoldAt(box As RgRichTextBox, text As String) As Boolean
        ' Selecting the word's second character, for example index 1 for "первое" at 0, reads that
        ' word's font rather than what lies at its boundary.
        box.Select(box.Text.IndexOf(text) + 1, 1)
        Return box.SelectionFont.Bold
    End Function

    <Fact>
    Public Sub ToolbarAndCtrlBMakeSelectionBold()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim bold As RgRichToolButton = Nothing
            Dim box = ShowEditor(form, bold)
            box.Text = "первое второе третье"

            ' Characters 0 to 5 are the six letters of "первое".
            box.Select(0, 6)
            bold.PerformClick()
            Assert.True(IsBoldAt(box, "первое"))
            Assert.False(IsBoldAt(box, "второе"))
            ' The caret moves into the bold word: the button shows it pressed.
            box.SelectionStart = box.TextLength
            ' The caret at the end sits after the unbolded "третье", so the button is unpressed;
            ' at 2 it is inside "первое".
            Assert.False(bold.Checked)
            box.SelectionStart = 2
            Assert.True(bold.Checked)

            box.Select(box.Text.IndexOf("третье"), 6)
            ' Ctrl+B on the selected "третье" must be taken by the box and make that word bold.
            Assert.True(PressKeys(box, Keys.Control Or Keys.B))
            Assert.True(IsBoldAt(box, "третье"))
        End Using
    End Sub

    <Fact>
    Public Sub HtmlPastesAsFormattedText()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim bold As RgRichToolButton = Nothing
            Dim box = ShowEditor(form, bold)
            Dim data As New DataObject()
            ' The "Version:0.9" header follows the clipboard's HTML format, which puts header
            ' lines before the markup.
            data.SetData(DataFormats.Html, "Version:0.9" & vbCrLf & "<html><body><p>Текст <b>жирный</b> и <i>наклон</i> &amp; всё</p><ul><li>один</li><li>два</li></ul></body></html>")
            Clipboard.SetDataObject(data, True)

            Assert.True(PressKeys(box, Keys.Control Or Keys.V))
            ' The paragraph and the two list items must come out as separate lines, with &amp;
            ' turned into &; empty lines are dropped and each line is trimmed before comparing.
            Assert.Equal({"Текст жирный и наклон & всё", "один", "два"}, box.Text.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray())
            Assert.True(IsBoldAt(box, "жирный"))
            Assert.False(IsBoldAt(box, "Текст"))
            box.Select(box.Text.IndexOf("наклон") + 1, 1)
            Assert.True(box.SelectionFont.Italic)
        End Using
    End Sub

    <Fact>
    Public Sub FailedConversionPastesRtfSourceText()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim bold As RgRichToolButton = Nothing
            Dim box = ShowEditor(form, bold)
            ' 99 is cast to ClipboardHtmlType so the HTML conversion fails and the paste falls
            ' back to the Text format, which here holds RTF source.
            box.ConverterHTML = CType(99, RichBox.ClipboardHtmlType)
            Dim data As New DataObject()
            data.SetData(DataFormats.Html, "<html><body><b>html</b></body></html>")
            data.SetData(DataFormats.Text, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\pard plain \b rtf\b0\par}")
            Clipboard.SetDataObject(data, True)

            Assert.True(PressKeys(box, Keys.Control Or Keys.V))
            ' The RTF is applied rather than pasted as raw text: only "plain rtf" is left, with
            ' "rtf" bold.
            Assert.Equal("plain rtf", box.Text.Trim())
            Assert.True(IsBoldAt(box, "rtf"))
        End Using
    End Sub
End Class
