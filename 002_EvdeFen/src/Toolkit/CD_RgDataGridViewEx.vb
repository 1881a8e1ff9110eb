' Paints themed row headers for an RgDataGridView and describes one piece of drawn text that can
' be serialized. DataGridViewRowHeaderCellEx finds its owning grid lazily through RG_Style and
' caches it. It fills the header in the grid's theme colours, draws two grid lines, then lets the
' base cell add the error icon, selection and focus. RgResultColumn holds bounds, text, colours, a
' bold flag and string layout. Every setter except indx raises its event only when the value
' actually changes. Serialization writes and reads the same named keys.
Imports System.Drawing.Drawing2D

Namespace Toolkit
''' <summary>
''' Paints a row header in theme colours when its grid is an RgDataGridView with a non-zero style
''' and the palette is not Windows; otherwise the base class paints it.
''' </summary>
Public Class DataGridViewRowHeaderCellEx
    Inherits DataGridViewRowHeaderCell

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Caches the owning grid once the cast succeeds; while the cell is not in an RgDataGridView it
    ''' stays Nothing, so the cast is retried on each read.
    ''' </summary>
    Private _dgv As RgDataGridView = Nothing
    ''' <summary>
    ''' Returns 0 when no RgDataGridView owns the cell, and Paint treats that as unthemed.
    ''' </summary>
    Public ReadOnly Property RG_Style As Enums.Style
        Get
            If _dgv Is Nothing Then
                _dgv = TryCast(Me.DataGridView, RgDataGridView)
            End If
            If _dgv Is Nothing Then
                Return 0
            End If
            Return _dgv.RG_Style
        End Get
    End Property

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        ' RG_Style must be read first because its getter sets _dgv, which the styled branch
        ' dereferences; OrElse stops at a zero style, so the palette is checked only for a themed
        ' grid.
        If RG_Style = 0 OrElse RgManager.GetPaleteType() = Enums.PaleteType.Windows Then
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Else
            ' Both gradient ends use one colour, so the fill is uniform. The current row takes the
            ' Active header colour and every other row the Pressed one.
            Dim rowColor As Color = Me._dgv.GetHeaderBackColor(Enums.State.Pressed)
            Dim rowColorTo As Color = rowColor

            If _dgv.CurrentCell IsNot Nothing AndAlso _dgv.CurrentCell.RowIndex = rowIndex Then
                rowColor = Me._dgv.GetHeaderBackColor(Enums.State.Active)
                rowColorTo = rowColor
            End If

            Using gradientBrush As New LinearGradientBrush(cellBounds, rowColor, rowColorTo, LinearGradientMode.Vertical)
                gradientBrush.Blend = Functions.GetGradientBlend()
                graphics.FillRectangle(gradientBrush, cellBounds)
            End Using

            ' The lines sit at Right - 1 and Bottom - 1 so they stay inside cellBounds. One pen is
            ' reused: the right edge takes the Normal border colour and the bottom edge the
            ' Pressed one.
            Using gridlinePen As Pen = New Pen(Me._dgv.GetBorderColor(Enums.State.Normal))
                graphics.DrawLine(gridlinePen, cellBounds.Right - 1, cellBounds.Y, cellBounds.Right - 1, cellBounds.Bottom - 1)
                gridlinePen.Color = Me._dgv.GetBorderColor(Enums.State.Pressed)
                graphics.DrawLine(gridlinePen, cellBounds.X, cellBounds.Bottom - 1, cellBounds.Right - 1, cellBounds.Bottom - 1)
            End Using

            ' Background, Border and ContentForeground are left out so the base paint does not
            ' cover the fill and lines drawn above.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, DataGridViewPaintParts.ErrorIcon Or DataGridViewPaintParts.ContentBackground Or DataGridViewPaintParts.SelectionBackground Or DataGridViewPaintParts.Focus)
        End If

    End Sub

End Class

''' <summary>
''' Serialized through ISerializable, so the keys written in GetObjectData must match the keys read
''' in the protected constructor.
''' </summary>
<Serializable()>
Public Class RgResultColumn : Implements System.Runtime.Serialization.ISerializable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the appearance values straight into the backing fields, so no change events fire;
    ''' indx and Selected keep their defaults.
    ''' </summary>
    Public Sub New(column As RgResultColumn)
        Me._bounds = column.Bounds
        Me._value = column.Value
        Me._backColor = column.BackColor
        Me._foreColor = column.ForeColor
        Me._isBold = column.IsBold
        Me._alignment = column.Alignment
        Me._lineAlignment = column.LineAlignment
        Me._trimming = column.Trimming
    End Sub

    ''' <summary>
    ''' Values go through the property setters, but a new object has no handlers attached, so no one
    ''' is notified. Selected is not stored and comes back False.
    ''' </summary>
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        Me.indx = DirectCast(info.GetValue("indx", GetType(Integer)), Integer)
        Me.Bounds = DirectCast(info.GetValue("Bounds", GetType(Rectangle)), Rectangle)
        Me.Value = DirectCast(info.GetValue("Value", GetType(String)), String)
        Me.BackColor = DirectCast(info.GetValue("BackColor", GetType(Color)), Color)
        Me.ForeColor = DirectCast(info.GetValue("ForeColor", GetType(Color)), Color)
        Me.IsBold = DirectCast(info.GetValue("IsBold", GetType(Boolean)), Boolean)
        Me.Alignment = DirectCast(info.GetValue("Alignment", GetType(StringAlignment)), StringAlignment)
        Me.LineAlignment = DirectCast(info.GetValue("LineAlignment", GetType(StringAlignment)), StringAlignment)
        Me.Trimming = DirectCast(info.GetValue("Trimming", GetType(StringTrimming)), StringTrimming)
    End Sub
    Protected Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        info.AddValue("indx", Me.indx, GetType(Integer))
        info.AddValue("Bounds", Me.Bounds, GetType(Rectangle))
        info.AddValue("Value", Me.Value, GetType(String))
        info.AddValue("BackColor", Me.BackColor, GetType(Color))
        info.AddValue("ForeColor", Me.ForeColor, GetType(Color))
        info.AddValue("IsBold", Me.IsBold, GetType(Boolean))
        info.AddValue("Alignment", Me.Alignment, GetType(StringAlignment))
        info.AddValue("LineAlignment", Me.LineAlignment, GetType(StringAlignment))
        info.AddValue("Trimming", Me.Trimming, GetType(StringTrimming))
    End Sub
    ''' <summary>
    ''' The interface member forwards to the protected GetObjectData, which writes nine keys.
    ''' </summary>
    Private Sub GetObjectData1(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Me.GetObjectData(info, context)
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public Property indx As Integer

    Private _bounds As Rectangle = New Rectangle()
    <System.ComponentModel.Category("Bounds")>
    <System.ComponentModel.Browsable(False)>
    Public Property Bounds() As Rectangle
        Get
            Return Me._bounds
        End Get
        Set(ByVal value As Rectangle)
            ' Rectangle equality compares location and size, so BoundsChange fires only when one
            ' of them differs.
            If Not Me._bounds = value Then
                Me._bounds = value
                RaiseEvent BoundsChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event BoundsChange As EventHandler

    Private _value As String = ""
    <System.ComponentModel.Category("Data")>
    Public Property Value() As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing as equal to "", so setting Nothing while the
            ' value is "" raises nothing and keeps "".
            If Not Me._value = value Then
                Me._value = value
                RaiseEvent ValueChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event ValueChange As EventHandler

    Private _backColor As Color = Color.Empty
    <System.ComponentModel.Category("Colors")>
    Public Property BackColor() As Color
        Get
            Return Me._backColor
        End Get
        Set(ByVal value As Color)
            If Not Me._backColor = value Then
                Me._backColor = value
                RaiseEvent BackColorChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event BackColorChange As EventHandler

    Private _foreColor As Color = Color.Empty
    <System.ComponentModel.Category("Colors")>
    Public Property ForeColor() As Color
        Get
            Return Me._foreColor
        End Get
        Set(ByVal value As Color)
            If Not Me._foreColor = value Then
                Me._foreColor = value
                RaiseEvent ForeColorChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event ForeColorChange As EventHandler

    Private _isBold As Boolean = False
    <System.ComponentModel.Category("Colors")>
    Public Property IsBold() As Boolean
        Get
            Return Me._isBold
        End Get
        Set(ByVal value As Boolean)
            If Not Me._isBold = value Then
                Me._isBold = value
                RaiseEvent BoldChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event BoldChange As EventHandler

    Private _alignment As StringAlignment = StringAlignment.Near
    <System.ComponentModel.Category("Alignment")>
    Public Property Alignment() As StringAlignment
        Get
            Return Me._alignment
        End Get
        Set(ByVal value As StringAlignment)
            If Not Me._alignment = value Then
                Me._alignment = value
                ' Alignment, LineAlignment and Trimming all raise SrtingFormatChange, so one
                ' handler covers any change to the layout that StrFormat returns.
                RaiseEvent SrtingFormatChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event SrtingFormatChange As EventHandler

    Private _lineAlignment As StringAlignment = StringAlignment.Center
    <System.ComponentModel.Category("Alignment")>
    Public Property LineAlignment() As StringAlignment
        Get
            Return Me._lineAlignment
        End Get
        Set(ByVal value As StringAlignment)
            If Not Me._lineAlignment = value Then
                Me._lineAlignment = value
                RaiseEvent SrtingFormatChange(Me, New System.EventArgs)
            End If
        End Set
    End Property

    Private _trimming As StringTrimming = StringTrimming.Character
    <System.ComponentModel.Category("Alignment")>
    Public Property Trimming() As StringTrimming
        Get
            Return Me._trimming
        End Get
        Set(ByVal value As StringTrimming)
            If Not Me._trimming = value Then
                Me._trimming = value
                RaiseEvent SrtingFormatChange(Me, New System.EventArgs)
            End If
        End Set
    End Property

    Private _selected As Boolean = False
    <System.ComponentModel.Browsable(False)>
    Public Property Selected() As Boolean
        Get
            Return Me._selected
        End Get
        Set(ByVal value As Boolean)
            If Not Me._selected = value Then
                Me._selected = value
                RaiseEvent SelectedChange(Me, New System.EventArgs)
            End If
        End Set
    End Property
    Public Event SelectedChange As EventHandler

    ''' <summary>
    ''' Builds a new StringFormat from the current layout on each call; StringFormat is IDisposable,
    ''' so the caller owns the result.
    ''' </summary>
    Public Function StrFormat() As StringFormat
        Return New StringFormat() With {.Alignment = Me.Alignment, .LineAlignment = Me.LineAlignment, .Trimming = Me.Trimming}
    End Function

End Class

End Namespace
