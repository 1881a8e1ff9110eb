Imports System.Reflection
Imports EvdeFen.Toolkit

Public Class RgTabControlTests
    ''' <summary>
    ''' Three pages captioned "Вкладка 1" to "Вкладка 3".
    ''' </summary>
    Private Shared Function ShowTabs(form As Form) As RgTabControl
        Dim tabs As New RgTabControl With {.Dock = DockStyle.Fill}
        For i = 1 To 3
            tabs.TabPages.Add("Вкладка " & i)
        Next
        form.Controls.Add(tabs)
        form.Show()
        Application.DoEvents()
        Return tabs
    End Function

    Private Shared Sub Click(tabs As RgTabControl, location As Point)
        ' OnMouseClick is taken from Control but invoked on the tabs, which runs the tab control's
        ' override, as a real click would.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tabs, {New MouseEventArgs(MouseButtons.Left, 1, location.X, location.Y, 0)})
    End Sub

    <Fact>
    Public Sub CloserRemovesTabButNotListedOnes()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim tabs = ShowTabs(form)
            ' Index 0 is listed in NoClosetTabs, so a click 4 px inside its closer leaves all
            ' three tabs.
            tabs.NoClosetTabs.Add(0)
            Dim closer = tabs.GetTabCloserRect(0)
            Click(tabs, New Point(closer.X + 4, closer.Y + 4))
            Assert.Equal(3, tabs.TabCount)

            ' The page is held before its closer is clicked, so the check proves that this page,
            ' not just any page, was removed.
            Dim second = tabs.TabPages(1)
            closer = tabs.GetTabCloserRect(1)
            Click(tabs, New Point(closer.X + 4, closer.Y + 4))
            Assert.Equal(2, tabs.TabCount)
            Assert.DoesNotContain(second, tabs.TabPages.Cast(Of TabPage))

            ' A click on the tab's text selects it and closes nothing.
            Dim tabRect = tabs.GetTabRect(1)
            ' A point 4 px into the tab's rectangle, away from its closer; the count must stay at
            ' 2.
            Click(tabs, New Point(tabRect.X + 4, tabRect.Y + 4))
            Assert.Equal(2, tabs.TabCount)
        End Using
    End Sub

    <Fact>
    Public Sub SelectedTabIsDrawnInSelectedColour()
        Using form As New Form With {.Size = New Size(500, 300)}
            Dim tabs = ShowTabs(form)
            ' With ActiveStyleRG on and page 1 selected, OnPaint is called into a bitmap, so the
            ' check does not depend on the screen.
            tabs.ActiveStyleRG = True
            tabs.SelectedIndex = 1
            Using bmp As New Bitmap(tabs.Width, tabs.Height)
                Using gr = Graphics.FromImage(bmp)
                    GetType(RgTabControl).GetMethod("OnPaint", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tabs, {New PaintEventArgs(gr, tabs.ClientRectangle)})
                End Using
                Dim selectedRect = tabs.GetTabRect(1)
                Dim otherRect = tabs.GetTabRect(2)
                ' Pixels are sampled 3 px from each tab's left edge at half its height: the
                ' selected tab's must match the selected colour, the third tab's must not.
                Assert.Equal(tabs.GetSelectedTabColor().ToArgb(), bmp.GetPixel(selectedRect.X + 3, selectedRect.Y + selectedRect.Height \ 2).ToArgb())
                Assert.NotEqual(tabs.GetSelectedTabColor().ToArgb(), bmp.GetPixel(otherRect.X + 3, otherRect.Y + otherRect.Height \ 2).ToArgb())
            End Using
        End Using
    End Sub
End Class
