Imports ImageData

Public Class ImageEditorTests
    <Fact>
    Public Sub RotateSwapsSidesAndUndoRestores()
        Using editor As New ImageEditor()
            editor.SetImage(New Bitmap(40, 20))
            editor.RotateImage()
            Assert.Equal(New Size(20, 40), editor.GetImage().Size)
            Assert.True(editor.Change)
            editor.Undo()
            Assert.Equal(New Size(40, 20), editor.GetImage().Size)
            Assert.False(editor.Change)
            editor.Redo()
            Assert.Equal(New Size(20, 40), editor.GetImage().Size)
        End Using
    End Sub
End Class
