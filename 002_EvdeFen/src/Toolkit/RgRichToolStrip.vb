' Connects IRichToolButton items to a RgRichTextBox. Each added item's ButtonClick is routed to
' SetSelection on the target box, and the handler is removed when the item leaves the strip. The
' target box is set only when the box calls TextSelectChange, which happens when the strip is
' assigned to RG_ToolBox or the selection changes; until then clicks do nothing. TextSelectChange
' also sets each button's checked state from the box's current selection.
Namespace Toolkit
    <Drawing.ToolboxBitmap(GetType(RgRichToolStrip), "CData.RgRichToolStrip.bmp")>
    Public Class RgRichToolStrip
        Inherits RgToolStrip

        Private rBox As RgRichTextBox = Nothing

        Public Sub New()
        End Sub

        Friend Sub TextSelectChange(rgRichTextBox As RgRichTextBox)

            rBox = rgRichTextBox
            ' Passing Nothing clears the target, so later clicks are ignored.
            If rBox Is Nothing Then Exit Sub

            For Each ctrl In Me.Items
                Dim obj = TryCast(ctrl, IRichToolButton)
                If obj IsNot Nothing Then
                    Select Case obj.ButtonType
                        Case RichBox.ButtonType.Bold
                            ' A selection with mixed fonts has no SelectionFont, so all four style
                            ' buttons show unchecked.
                            If rBox.SelectionFont Is Nothing Then
                                obj.ButtonEnable = False
                            Else
                                obj.ButtonEnable = rBox.SelectionFont.Bold
                            End If
                        Case RichBox.ButtonType.Italic
                            If rBox.SelectionFont Is Nothing Then
                                obj.ButtonEnable = False
                            Else
                                obj.ButtonEnable = rBox.SelectionFont.Italic
                            End If
                        Case RichBox.ButtonType.Underline
                            If rBox.SelectionFont Is Nothing Then
                                obj.ButtonEnable = False
                            Else
                                obj.ButtonEnable = rBox.SelectionFont.Underline
                            End If
                        Case RichBox.ButtonType.Strikeout
                            If rBox.SelectionFont Is Nothing Then
                                obj.ButtonEnable = False
                            Else
                                obj.ButtonEnable = rBox.SelectionFont.Strikeout
                            End If

                        Case RichBox.ButtonType.HAlignmentLeft
                            obj.ButtonEnable = rBox.SelectionAlignment = HorizontalAlignment.Left
                        Case RichBox.ButtonType.HAlignmentCentr
                            obj.ButtonEnable = rBox.SelectionAlignment = HorizontalAlignment.Center
                        Case RichBox.ButtonType.HAlignmentRirht
                            obj.ButtonEnable = rBox.SelectionAlignment = HorizontalAlignment.Right

                        ' The indent buttons are one-shot actions and never show as pressed.
                        Case RichBox.ButtonType.IndentLeft, RichBox.ButtonType.IndentRight
                            obj.ButtonEnable = False
                        Case RichBox.ButtonType.Bullet
                            obj.ButtonEnable = rBox.SelectionBullet
                    End Select
                End If
            Next

        End Sub

        Private Sub RgRichToolStrip_ItemAdded(sender As Object, e As ToolStripItemEventArgs) Handles Me.ItemAdded
            Dim button = TryCast(e.Item, IRichToolButton)
            If button IsNot Nothing Then
                ' Items already on the strip before this handler is attached are not subscribed
                ' here.
                AddHandler button.ButtonClick, AddressOf ButtonClick
            End If
        End Sub
        Private Sub RgRichToolStrip_ItemRemoved(sender As Object, e As ToolStripItemEventArgs) Handles Me.ItemRemoved
            Dim button = TryCast(e.Item, IRichToolButton)
            If button IsNot Nothing Then
                RemoveHandler button.ButtonClick, AddressOf ButtonClick
            End If
        End Sub

        Private Sub ButtonClick(sender As Object, e As EventArgs)
            If rBox Is Nothing Then Exit Sub

            Dim button = TryCast(sender, IRichToolButton)
            If button IsNot Nothing Then
                ' SetSelection raises SelectionChanged, which calls TextSelectChange again, so the
                ' button states refresh after every click.
                rBox.SetSelection(button.ButtonType)
            End If

        End Sub
    End Class
End Namespace
