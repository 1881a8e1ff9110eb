' Draws the background of context-menu items. Under the Custom and Nicky palettes, an enabled item
' that is hovered or pressed gets a fill in the palette's selected colours and a one-pixel border.
' Every other item, and every item under any other palette, falls back to the standard
' professional renderer.
Imports System.Drawing.Drawing2D

Namespace Toolkit
Public Class ContextMenuRenderer
    Inherits ToolStripProfessionalRenderer
    Public Sub New()
        MyBase.New()
    End Sub
    Protected Overrides Sub OnRenderMenuItemBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        Dim paletteType As Enums.PaleteType = RgManager.GetPaleteType()
        Select Case paletteType
            Case Enums.PaleteType.Custom, Enums.PaleteType.Nicky
                If (e.Item.Selected OrElse e.Item.Pressed) AndAlso e.Item.Enabled Then
                    Dim gradRect As Rectangle = New Rectangle(Point.Empty, e.Item.Size)
                    ' The fill is narrowed by one pixel on each side: a 120x22 item is filled from
                    ' x 1 across 118 pixels.
                    gradRect.Inflate(-1, 0)
                    If RgManager.GetGradientSelected() Then
                        ' The gradient runs top to bottom from the other selected colour to the
                        ' base selected colour, shaped by the blend from
                        ' Functions.GetGradientBlend.
                        Using grad As LinearGradientBrush = New LinearGradientBrush(gradRect, RgManager.GetOtherSelectedColor(), RgManager.GetBaseSelectedColor(), LinearGradientMode.Vertical)
                            grad.Blend = Functions.GetGradientBlend()
                            e.Graphics.FillRectangle(grad, gradRect)
                        End Using

                    Else
                        Using gradBase As SolidBrush = New SolidBrush(RgManager.GetBaseSelectedColor())
                            e.Graphics.FillRectangle(gradBase, gradRect)
                        End Using

                    End If
                    ' DrawRectangle covers Width+1 by Height+1 pixels, so the rectangle shrinks
                    ' again to stay inside the item: 118x22 at x 1 becomes 116x21 at x 2, which
                    ' ends at x 118 and y 21.
                    gradRect.X += 1
                    gradRect.Width -= 2
                    gradRect.Height -= 1
                    Using borderPen As Pen = New Pen(RgManager.GetBorderSelectedColor())

                        e.Graphics.DrawRectangle(borderPen, gradRect)
                    End Using

                Else
                    MyBase.OnRenderMenuItemBackground(e)
                    Return
                End If
            Case Else
                MyBase.OnRenderMenuItemBackground(e)
                Return
        End Select
    End Sub

End Class
End Namespace
