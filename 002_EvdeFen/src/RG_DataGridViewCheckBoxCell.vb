' Paints a DataGridView check box cell as a custom rounded box instead of the standard glyph.
' Paint lets the base class draw only the background, border and selection background. It then
' centres a 12 by 12 box in the cell, fills and outlines it, and calls DrawCheck to add a tick
' when the value reads as true.
Imports System.Drawing.Drawing2D
Public Class RG_DataGridViewCheckBoxCell
    Inherits DataGridViewCheckBoxCell
    ''' <summary>
    ''' Индекс строки
    ''' </summary>
    Public Property row_index As Integer

    Public ReadOnly Property CheckboxHeight As Integer
        Get
            Return 12
        End Get
    End Property

    Public ReadOnly Property CheckboxWidth As Integer
        Get
            Return 12
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Отрисовка чексбокса
    ''' </summary>
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        ' The paintParts argument is not passed on, and only these three parts go to the base, so
        ' the base draws neither its own check box nor a focus rectangle.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border Or DataGridViewPaintParts.SelectionBackground)
        row_index = rowIndex
        ' For a cell at X 100 with width 50, X is 100 + 25 - 6 = 119, and Offset below moves it to
        ' 118. With width 51 the 119.5 is rounded by CInt to the even 120.
        Dim r As Rectangle = New Rectangle(CInt(cellBounds.X + cellBounds.Width / 2 - Me.CheckboxWidth / 2), CInt(cellBounds.Y + cellBounds.Height / 2 - Me.CheckboxHeight / 2), Me.CheckboxWidth, Me.CheckboxHeight)
        r.Offset(-1, -1)

        ' Nothing and DBNull count as unchecked. Any other value goes through CBool.
        Dim c As Boolean = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)

        Dim sMode As SmoothingMode = graphics.SmoothingMode
        graphics.SmoothingMode = SmoothingMode.AntiAlias
        Using p As New Pen(Color.LightGray) With {.Alignment = Drawing2D.PenAlignment.Outset}
            Using gr As GraphicsPath = Functions.DrawRoundRect(r, 3)
                graphics.FillPath(Brushes.WhiteSmoke, gr)
                graphics.DrawPath(p, gr)
            End Using
        End Using
        If c Then
            ' Shrinks the 12 by 12 box to 10 by 10, and DrawCheck then takes 3 or 2 more off each
            ' side, leaving 4 by 4 or 6 by 6 for the tick.
            r.Inflate(-1, -1)
            DrawCheck(r, graphics)
        End If
        graphics.SmoothingMode = sMode

    End Sub



    Protected Sub DrawCheck(rect As Rectangle, gr As Graphics)

        Dim checkColor = Color.FromArgb(30, 173, 143)


        Using p As New Pen(checkColor) With {
                .Width = 2,
                .EndCap = LineCap.Round,
                .StartCap = LineCap.Round
                }

            If Me.State = DataGridViewElementStates.Displayed Then
                rect.Inflate(-3, -3)
            Else
                rect.Inflate(-2, -2)
            End If


            Using gp = DrawingFunction.GetCheckPath(rect)
                gr.DrawPath(p, gp)
            End Using
        End Using
    End Sub

End Class
