Imports EvdeFen.Toolkit

''' <summary>
''' The checks read real screen pixels, so each form is placed at the screen's corner and must be
''' painted before any pixel is sampled.
''' </summary>
Public Class BorderTests
    ''' <summary>
    ''' The colours of the control's outline as they are on the screen: top, left, right and bottom.
    ''' </summary>
    Private Shared Function OutlineColours(control As Control) As Integer()
        ' Location is in the parent's client coordinates, so the parent converts it; the copy then
        ' holds whatever the screen shows over the control's bounds.
        Dim origin = control.Parent.PointToScreen(control.Location)
        Using shot As New Bitmap(control.Width, control.Height)
            Using gr = Graphics.FromImage(shot)
                gr.CopyFromScreen(origin, Point.Empty, control.Size)
            End Using
            Dim w = control.Width, h = control.Height
            ' One pixel is taken from the middle of each outermost row and column: for the
            ' 170-wide text box the top sample is (85, 0) and the right one has x = 169.
            Return {shot.GetPixel(w \ 2, 0).ToArgb(), shot.GetPixel(0, h \ 2).ToArgb(), shot.GetPixel(w - 1, h \ 2).ToArgb(), shot.GetPixel(w \ 2, h - 1).ToArgb()}
        End Using
    End Function

    <Fact>
    Public Sub BordersAreDrawnInBorderColour()
        Using form As New Form With {.Size = New Size(500, 320), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
            ' The button at (300, 10) takes focus, so the text box first paints its unfocused
            ' border in the colour set.
            Dim focus As New Button With {.Location = New Point(300, 10)}
            Dim textBox As New RgTextBox With {.Location = New Point(10, 10), .Width = 150, .BorderStyle = BorderStyle.FixedSingle}
            Dim label As New RgLabel With {.Location = New Point(10, 50), .Size = New Size(150, 30), .Text = "Метка", .BorderStyle = BorderStyle.FixedSingle}
            Dim grid As New RgDataGridView With {.Location = New Point(10, 100), .Size = New Size(250, 120), .BorderStyle = BorderStyle.FixedSingle}
            form.Controls.AddRange({focus, textBox, label, grid})
            form.Show()
            focus.Focus()
            textBox.BorderColor = Color.Red
            label.BorderColor = Color.Lime
            grid.BorderColor = Color.Blue
            Pump()
            ' Each control is resized after the first paint, so the outline checked below is the
            ' one drawn at the new bounds.
            textBox.Width = 170
            label.Height = 40
            grid.Width = 270
            Pump()

            Assert.All(OutlineColours(textBox), Sub(c) Assert.Equal(Color.Red.ToArgb(), c))
            Assert.All(OutlineColours(label), Sub(c) Assert.Equal(Color.Lime.ToArgb(), c))
            Assert.All(OutlineColours(grid), Sub(c) Assert.Equal(Color.Blue.ToArgb(), c))

            ' Typing repaints the box; the border stays, in the focused colour.
            textBox.Focus()
            Pump()
            For Each ch In "abc"
                ' Each character is sent as a window message straight into the protected WndProc,
                ' with the character code in WParam, as a key press would reach it.
                Dim keyMessage = Message.Create(textBox.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)
                GetType(RgTextBox).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(textBox, {keyMessage})
            Next
            Pump()
            Assert.Equal("abc", textBox.Text)
            ' Once the box is focused, its outline is expected in the manager's selected border
            ' colour rather than the red set before.
            Assert.All(OutlineColours(textBox), Sub(c) Assert.Equal(RgManager.GetBorderSelectedColor().ToArgb(), c))
        End Using
    End Sub
End Class
