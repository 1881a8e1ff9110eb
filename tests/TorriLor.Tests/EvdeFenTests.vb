Imports EvdeFen
Imports EvdeFen.Toolkit

''' <summary>
''' Some checks change the shared manager's palette, so each such change is undone in a Finally
''' before other tests run.
''' </summary>
Public Class EvdeFenTests
    <Fact>
    Public Sub PanelTakesPaletteColoursAndFollowsPaletteChange()
        ' Before any palette switch, the dark style gives back colour (41, 56, 70) and light grey
        ' text.
        Using panel As New RgPanel() With {.Style = EvdeFen.Enums.Style.Dark}
            Assert.Equal(Color.FromArgb(41, 56, 70), panel.BackColor)
            Assert.Equal(Color.LightGray, panel.ForeColor)
            Try
                Manager.PaleteType = EvdeFen.Enums.PaleteType.Dark
                Assert.Equal(New Palette_Dark().PanelPalette.GetBackColor(EvdeFen.Enums.Style.Dark, EvdeFen.Enums.State.Normal), panel.BackColor)
                ' The colour set through BackColorRg outlasts the switch back to TalleDor below,
                ' while the fore colour follows the palette to (162, 180, 194).
                panel.BackColorRg = Color.Green
                Assert.Equal(Color.Green, panel.BackColor)
                ' Disabling the panel switches its text to the palette's disabled content colour
                ' for the dark style.
                panel.Enabled = False
                Assert.Equal(New Palette_Dark().PanelPalette.GetContentColor(EvdeFen.Enums.Style.Dark, EvdeFen.Enums.State.Disabled), panel.ForeColor)
            Finally
                Manager.PaleteType = EvdeFen.Enums.PaleteType.TalleDor
            End Try
            Assert.Equal(Color.Green, panel.BackColor)
            Assert.Equal(Color.FromArgb(162, 180, 194), panel.ForeColor)
        End Using
    End Sub

    <Fact>
    Public Sub IconFontsLoadFromResources()
        ' The fonts are those of the manager the tests hold.
        Dim held = Manager
        ' Reading Manager first makes the shared module build its RgManager before the static
        ' GetFont is called; the names checked are those the loaded font families report.
        Using awesome = RgManager.GetFont("FontAwesome", 12), ionicons = RgManager.GetFont("ionicons", 12)
            Assert.Equal("FontAwesome", awesome.FontFamily.Name)
            Assert.Equal("Ionicons", ionicons.FontFamily.Name)
        End Using
    End Sub

    <Fact>
    Public Sub LongTextIsCutToFitTheRectangle()
        Using bmp As New Bitmap(10, 10), gr = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericSansSerif, 10)
            Dim rect As New Rectangle(0, 0, 60, 20)
            Assert.Equal("Да", Functions.GetSrtingFromRect(gr, "Да", rect, font))
            ' The 60 by 20 rectangle fits the short word untouched, while the long caption comes
            ' back shortened, ends in three dots and is no wider than 60.
            Dim cut = Functions.GetSrtingFromRect(gr, "Очень длинный заголовок кнопки", rect, font)
            Assert.EndsWith("...", cut)
            Assert.True(gr.MeasureString(cut, font).Width <= rect.Width)
        End Using
    End Sub

    <Fact>
    Public Sub DisabledImageIsGrey()
        Using source As New Bitmap(2, 2)
            source.SetPixel(0, 0, Color.Red)
            ' Only pixel (0, 0) is red; in the grey copy it must have equal R, G and B and stay
            ' visible.
            Using grey = Functions.GetDisabledImage(source)
                Dim c = grey.GetPixel(0, 0)
                Assert.Equal(c.R, c.G)
                Assert.Equal(c.G, c.B)
                Assert.True(c.A > 0)
            End Using
        End Using
    End Sub
End Class
