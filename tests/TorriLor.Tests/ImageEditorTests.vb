Imports ImageData

''' <summary>
''' Each test drives the editor through its public calls and reaches private handlers by name where
''' no public call exists.
''' </summary>
Public Class ImageEditorTests
    <Fact>
    Public Sub RotateSwapsSidesAndUndoRestores()
        Using editor As New ImageEditor()
            editor.SetImage(New Bitmap(40, 20))
            ' Rotating a 40 by 20 picture gives 20 by 40 and marks it changed; undo restores both,
            ' and redo rotates it again.
            editor.RotateImage()
            Assert.Equal(New Size(20, 40), editor.GetImage().Size)
            Assert.True(editor.Change)
            editor.Undo()
            Assert.Equal(New Size(40, 20), editor.GetImage().Size)
            Assert.False(editor.Change)
            editor.Redo()
            Assert.Equal(New Size(20, 40), editor.GetImage().Size)

            ' A new rotation after an undo replaces the undone one: one undo then leaves the picture unchanged.
            editor.Undo()
            editor.RotateImage()
            editor.Undo()
            Assert.False(editor.Change)

            ' A new picture starts with no history of the last one.
            editor.RotateImage()
            editor.SetImage(New Bitmap(30, 10))
            editor.Undo()
            Assert.Equal(New Size(30, 10), editor.GetImage().Size)
        End Using
    End Sub

    <Fact>
    Public Sub CropFrameFollowsTheCursorWhileScrolledAndClears()
        Using form As New Form With {.ClientSize = New Size(200, 200), .StartPosition = FormStartPosition.Manual, .Location = Point.Empty},
              editor As New ImageEditor With {.Dock = DockStyle.Fill, .ShowPropertyGrid = False}
            form.Controls.Add(editor)
            form.Show()
            Using picture As New Bitmap(400, 400)
                Using gr = Graphics.FromImage(picture)
                    gr.Clear(Color.Black)
                End Using
                editor.SetImage(picture)
            End Using
            Dim scroller = Find(Of ScrollableControl)(editor, "pn_base"), image = Find(Of Control)(editor, "pn_image")
            ' Scrolling to (100, 100) puts the image panel at (-100, -100) inside the scroller, as
            ' WinForms reports scrolled children.
            scroller.AutoScrollPosition = New Point(100, 100)
            Pump()
            Assert.Equal(New Point(-100, -100), image.Location)

            editor.SetTool(ImageData.Enums.ToolsCaption.crop)
            ' The press is in the image panel's own coordinates, so (150, 150) is a point of the
            ' picture however far the scroller has moved.
            CallHidden(editor, "pn_image_MouseDown", image, New MouseEventArgs(MouseButtons.Left, 1, 150, 150, 0))
            ' The cursor goes to picture point (250, 250); the frame from (150, 150) to there has
            ' its right side at x = 250 for y from 150 to 250, which includes (250, 200).
            Cursor.Position = image.PointToScreen(New Point(250, 250))
            ' The frame runs from the pressed point to the cursor: its right side passes (250, 200).
            Using shot As New Bitmap(400, 400), gr = Graphics.FromImage(shot)
                ' The paint handler draws into a fresh 400 by 400 bitmap the size of the picture,
                ' so the frame's pixel is read without the screen.
                CallHidden(editor, "pn_image_Paint", image, New PaintEventArgs(gr, New Rectangle(0, 0, 400, 400)))
                Assert.NotEqual(Color.Black.ToArgb(), shot.GetPixel(250, 200).ToArgb())
            End Using

            editor.ClearCurrentTool()
            ' After ClearCurrentTool, the private active tool field must hold nothing.
            Assert.Null(editor.GetType().GetField("_mActiveTool", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(editor))
        End Using
    End Sub
End Class
