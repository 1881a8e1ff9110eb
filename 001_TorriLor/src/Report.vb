' Report holds one report's brand, model, year, comment and picture fields plus change flags, and
' paints itself as an owner-drawn list item. DrawReportItem builds a rounded card from the
' DrawItemEventArgs bounds: an outer fill, an inner fill that marks selection, a small status box,
' an optional thumbnail, then model and year with the comment below. Each block moves the working
' rectangle right or down for the next one. A stored error message is handed out only while
' StateRun is the error state.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports System.Windows.Forms
Imports TorriLor.DrawFunctions
Imports EvdeFen.Toolkit

Public Class Report
    Public Property Id As Integer
    Public Property BrandId As Integer
    Public Property BrandCaption As String
    Public Property ModelCaption As String
    Public Property Year As Integer
    Public Property Comment As String
    Public Property PictureId As Integer
    Public Property PicturePath As String
    Public Property Images As List(Of PictureData)
    Public Property IsChange As Boolean
    Public Property PhotoChange As Boolean
    Public Property ImagesChange As Boolean
    ''' <summary>
    ''' Starts as none, so GetErrorMessage returns an empty string until the state is set to error.
    ''' </summary>
    Public Property StateRun As Enums.RunState = Enums.RunState.none
    Public Sub New()

    End Sub

    Public Sub New(brandId As Integer, brandCaption As String)
        Me.BrandId = brandId
        Me.BrandCaption = brandCaption
    End Sub

    Friend Sub DrawReportItem(ByVal e As DrawItemEventArgs, ByVal width As Integer, Optional ByVal isUpdate As Boolean = False)
        ' The card keeps the item's location but is 22 pixels narrower than the given width and 4
        ' pixels shorter than the bounds, e.g. width 300 gives a 278-wide card.
        Dim rect As Rectangle = New Rectangle(e.Bounds.Location, New Size(width - 22, e.Bounds.Height - 4))
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit

        Using brush = New SolidBrush(Color.DarkGray)
            Using path As GraphicsPath = RoundedRectangleHelper.CreateRoundedRectanglePath(rect, 6)
                e.Graphics.FillPath(brush, path)
            End Using

            ' The inner shape keeps the same origin, so the gray fill shows only along the right
            ' and bottom edges as a 2-pixel border.
            rect.Width -= 2
            rect.Height -= 2

            Using path As GraphicsPath = RoundedRectangleHelper.CreateRoundedRectanglePath(rect, 6)
                brush.Color = If((e.State And DrawItemState.Selected) = DrawItemState.Selected, RgManager.GetBaseSelectedColor(), Color.WhiteSmoke)
                e.Graphics.FillPath(brush, path)
            End Using

            Using borderPen = New Pen(Color.LightGray)
                Dim iconSize As Integer = 16
                ' The box sits one icon width in from the left edge and is centred vertically,
                ' e.g. Y 0 and height 52 give a top of 18.
                Dim iconRect As Rectangle = New Rectangle(rect.X + iconSize, rect.Y + rect.Height / 2 - iconSize / 2, iconSize, iconSize)
                Dim locationText As Point
                Dim sizeTextModel As SizeF
                Dim fontName As String
                Using path As GraphicsPath = RoundedRectangleHelper.CreateRoundedRectanglePath(iconRect, 2)
                    brush.Color = Color.FromArgb(100, Color.LightGray)
                    e.Graphics.FillPath(brush, path)
                    e.Graphics.DrawPath(borderPen, path)

                    ' The green check appears only when the item is not being drawn as an update
                    ' and IsChange is false.
                    If Not isUpdate AndAlso Not IsChange Then
                        ' The check is drawn 20x20 and raised 2 pixels so it overflows the small
                        ' box.
                        iconRect.Inflate(2, 2)
                        iconRect.Offset(0, -2)
                        e.Graphics.DrawImage(My.Resources.check_green_32, iconRect)
                    End If
                End Using

                ' Text starts 48 pixels right of the card edge while the width drops by only 42,
                ' with 3 pixels trimmed top and bottom.
                rect.X += iconSize * 3
                rect.Width -= iconSize * 3 - 6
                rect.Y += 3
                rect.Height -= 6

                If PicturePath IsNot Nothing AndAlso File.Exists(PicturePath) Then
                    ' The thumbnail is a square as tall as the text area, and the text then moves
                    ' past it plus a 16-pixel gap.
                    Dim rectImg = New Rectangle(rect.Location, New Size(rect.Height, rect.Height))
                    rect.X += rectImg.Width + iconSize
                    rect.Width -= rectImg.Width + iconSize

                    Using path As GraphicsPath = RoundedRectangleHelper.CreateRoundedRectanglePath(rectImg, 4)
                        ' The current clip is kept so it can be restored once the image has been
                        ' clipped to the rounded square.
                        Using clipRegion As Region = e.Graphics.Clip
                            e.Graphics.SetClip(path, CombineMode.Replace)
                            brush.Color = Color.FromArgb(150, Color.Gray)
                            e.Graphics.FillPath(brush, path)
                            Dim imgTmp As Image = GetImageFromFile(PicturePath)
                            ' When the file yields no image, the built-in icon's size and picture
                            ' are used instead.
                            Dim sizeTmp = If(imgTmp, My.Resources.Image_Icon).Size

                            ' Width is fitted first, then height, keeping the aspect ratio, e.g.
                            ' 200x100 into a 48 square becomes 48x24 and the height check is
                            ' skipped.
                            If sizeTmp.Width > rectImg.Width Then
                                Dim k As Double = rectImg.Width / sizeTmp.Width
                                sizeTmp.Width *= k
                                sizeTmp.Height *= k
                            End If

                            If sizeTmp.Height > rectImg.Height Then
                                Dim k As Double = rectImg.Height / sizeTmp.Height
                                sizeTmp.Width *= k
                                sizeTmp.Height *= k
                            End If

                            ' rect.Height still equals the square's side here, so the image is
                            ' centred both ways inside the thumbnail.
                            Dim rectImgDraw = New Rectangle(New Point(rectImg.X + rectImg.Width / 2 - sizeTmp.Width / 2, rectImg.Y + rect.Height / 2 - sizeTmp.Height / 2), sizeTmp)
                            e.Graphics.DrawImage(If(imgTmp, My.Resources.Image_Icon), rectImgDraw)
                            e.Graphics.SetClip(clipRegion, CombineMode.Replace)
                            e.Graphics.DrawPath(borderPen, path)
                        End Using
                    End Using
                End If

                locationText = rect.Location
                fontName = "Segoe UI"
                Using font = New Font(fontName, 11)
                    brush.Color = Color.Black
                    Dim textM = ModelCaption
                    sizeTextModel = e.Graphics.MeasureString(textM, font)
                    e.Graphics.DrawString(textM, font, brush, locationText)
                    ' The year in parentheses follows the measured model text with a 4-pixel gap.
                    locationText.X = locationText.X + sizeTextModel.Width + 4
                    e.Graphics.DrawString($"({Year})", font, brush, locationText)
                End Using

                ' The comment area begins just below the first text line, overlapping it by one
                ' pixel.
                rect.Y += sizeTextModel.Height - 1
                rect.Height = rect.Height - sizeTextModel.Height

                brush.Color = Color.Gray

                Using font = New Font(fontName, 9, FontStyle.Italic)
                    Using format As New StringFormat()
                        format.Alignment = StringAlignment.Near
                        format.LineAlignment = StringAlignment.Near
                        ' A comment too long for the remaining area is cut off with an ellipsis.
                        format.Trimming = StringTrimming.EllipsisCharacter
                        e.Graphics.DrawString(Comment, font, brush, rect, format)
                    End Using
                End Using
            End Using
        End Using
    End Sub

    Private errorMessage As String
    Public Sub SetErrorMessage(msg As String)
        errorMessage = msg
    End Sub

    ''' <summary>
    ''' An unset message still comes back as an empty string when in the error state.
    ''' </summary>
    Public Function GetErrorMessage() As String
        If StateRun = Enums.RunState.error Then
            Return If(errorMessage, "")
        Else
            Return ""
        End If
    End Function
End Class
