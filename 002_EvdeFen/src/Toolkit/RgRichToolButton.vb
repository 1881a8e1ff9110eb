' Provides one formatting button for a RgRichToolStrip. ButtonType chooses its tooltip and icon,
' Checked is exposed as ButtonEnable through IRichToolButton, and Click is raised again as
' ButtonClick for the strip to handle. The icon is cut from a shared sprite sheet and recoloured
' with the strip's palette content colour. This is redone whenever the global palette changes or
' ButtonType is set. Until the button sits on a RgRichToolStrip, a typed button keeps its previous
' image.
Namespace Toolkit
    <Drawing.ToolboxBitmap(GetType(RgRichToolButton), "CData.RgRichToolButton.bmp")>
    Public Class RgRichToolButton
        Inherits ToolStripButton
        Implements IRichToolButton

        Public Event ButtonClick As EventHandler Implements IRichToolButton.ButtonClick

        Sub New()
            ' At construction ButtonType is still None, so StyleChange sets the default image.
            AddHandler RgManager.GlobalPaleteChanged, AddressOf StyleChange
            StyleChange(Nothing, Nothing)
        End Sub

        Private _buttonType As RichBox.ButtonType = RichBox.ButtonType.None
        Public Property ButtonType As RichBox.ButtonType Implements IRichToolButton.ButtonType
            Get
                Return _buttonType
            End Get
            Set(value As RichBox.ButtonType)
                _buttonType = value
                ' The shortcuts named in the tooltips are the ones handled by
                ' RgRichTextBox.ProcessCmdKey; Strikeout, Bullet and the indent buttons have no
                ' shortcut there.
                Select Case value
                    Case RichBox.ButtonType.Bold
                        ToolTipText = "Полужирный (CTRL+B)"
                    Case RichBox.ButtonType.Bullet
                        ToolTipText = "Маркированный список"
                    Case RichBox.ButtonType.HAlignmentCentr
                        ToolTipText = "Выравнивнять по центру (CTRL+E)"
                    Case RichBox.ButtonType.HAlignmentLeft
                        ToolTipText = "Выравнивнять по левому краю (CTRL+L)"
                    Case RichBox.ButtonType.HAlignmentRirht
                        ToolTipText = "Выравнивнять по правому краю (CTRL+R)"
                    Case RichBox.ButtonType.IndentLeft
                        ToolTipText = "Уменьшить отступ"
                    Case RichBox.ButtonType.IndentRight
                        ToolTipText = "Увеличить отступ"
                    Case RichBox.ButtonType.Italic
                        ToolTipText = "Наклонный (CTRL+I)"
                    Case RichBox.ButtonType.Strikeout
                        ToolTipText = "Зачёркнутый"
                    Case RichBox.ButtonType.Underline
                        ToolTipText = "Подчёркнутый (CTRL+U)"
                End Select

                StyleChange(Nothing, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Maps to Checked, not Enabled: the strip sets it to show whether the selection already
        ''' has this formatting.
        ''' </summary>
        Public Property ButtonEnable As Boolean Implements IRichToolButton.ButtonEnable
            Get
                Return [Checked]
            End Get
            Set(value As Boolean)
                [Checked] = value
            End Set
        End Property

        Sub StyleChange(sender As Object, e As EventArgs)
            If ButtonType = RichBox.ButtonType.None Then
                [Image] = My.Resources.RG_image_16
            Else
                ' A ToolStripItem's Parent is the strip it is shown on; any other strip type gets
                ' no recolouring.
                Dim toolStrip = TryCast(Parent, RgRichToolStrip)
                If toolStrip Is Nothing Then Exit Sub

                ' Takes the strip's content colour for its RG_Style in the Normal state.
                Dim controlColor As Color = RgManager.GetBasePalette.PanelPalette.GetContentColor(toolStrip.RG_Style, Enums.State.Normal)
                SetImage(controlColor)
            End If
        End Sub


        Private Sub SetImage(mColor As Color)
            Try
                ' Stays 0 for unlisted types, and "If iconSlot" treats 0 as False, so no image is
                ' drawn for them.
                Dim iconSlot As Integer
                Select Case ButtonType
                    Case RichBox.ButtonType.Bold
                        iconSlot = 1
                    Case RichBox.ButtonType.Italic
                        iconSlot = 2
                    Case RichBox.ButtonType.Underline
                        iconSlot = 6
                    Case RichBox.ButtonType.Strikeout
                        iconSlot = 3
                    Case RichBox.ButtonType.HAlignmentLeft
                        iconSlot = 48
                    Case RichBox.ButtonType.HAlignmentCentr
                        iconSlot = 47
                    Case RichBox.ButtonType.HAlignmentRirht
                        iconSlot = 49
                    Case RichBox.ButtonType.IndentLeft
                        iconSlot = 44
                    Case RichBox.ButtonType.IndentRight
                        iconSlot = 42
                    Case RichBox.ButtonType.Bullet
                        iconSlot = 56
                End Select

                If iconSlot Then
                    ' Each sprite slot is 24 pixel rows tall, and only its top-left 16x16 block is
                    ' copied; e.g. Bold, slot 1, reads rows 24 to 39.
                    Dim slotTop = iconSlot * 24

                    Using mBmp = My.Resources.icons_rich
                        Dim newbmp = New Bitmap(16, 16)
                        For iX = 0 To 15
                            For iY = 0 To 15
                                Dim pixelColor = mBmp.GetPixel(iX, iY + slotTop)
                                ' Pixels equal to Color.Transparent stay empty. Every other pixel
                                ' keeps its alpha but takes mColor's RGB, so the icon's shape and
                                ' antialiasing survive the recolouring.
                                If pixelColor.ToArgb() <> Color.Transparent.ToArgb() Then
                                    newbmp.SetPixel(iX, iY, Color.FromArgb(pixelColor.A, mColor))
                                End If
                            Next
                        Next
                        ' The old image is disposed only after the new one is assigned, so the
                        ' button never holds a disposed image.
                        Dim oldImage = [Image]
                        [Image] = newbmp
                        If oldImage IsNot Nothing Then oldImage.Dispose()
                    End Using

                End If

            Catch ex As Exception
                ' On any error the image is left as it was, and the message is shown to the user.
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End Sub

        ''' <summary>
        ''' Raised again as the interface event, which RgRichToolStrip subscribes to in ItemAdded.
        ''' </summary>
        Private Sub RgRichToolButton_Click(sender As Object, e As EventArgs) Handles Me.Click
            RaiseEvent ButtonClick(Me, e)
        End Sub
    End Class
End Namespace
