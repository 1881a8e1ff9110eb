' Fakes transparency for a panel by painting a snapshot of the parent's pixels that lie under it.
' CreateBackgroundImage renders the parent into a bitmap and copies out the panel's rectangle. The
' size, location and parent overrides rebuild that snapshot before their base handlers run, so
' subscribers already see the new image. OnPaint draws the snapshot, building it first if it is
' missing. The background properties keep their base behaviour but are not shown in the designer's
' property grid.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

<ToolboxBitmap(GetType(RgPanelTransporent), "EvdeFen.RgPanelTransporent.bmp")>
Public Class RgPanelTransporent
    Inherits Panel
    ''' <summary>
    ''' Snapshot drawn by OnPaint. Each rebuild disposes the old one and replaces it, and it is
    ''' Nothing while the panel has no area.
    ''' </summary>
    Dim bImg As Image = Nothing

    Public Sub New()
        DoubleBuffered = True
    End Sub

    '#########################
    '####Transparent Stuff####
    '#########################
#Region "Transparent Stuff"
    <BrowsableAttribute(False)>
    Public Overrides Property BackColor() As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal value As Color)
            MyBase.BackColor = value
        End Set
    End Property
    <BrowsableAttribute(False)>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return MyBase.BackgroundImage
        End Get
        Set(ByVal value As Image)
            MyBase.BackgroundImage = value
        End Set
    End Property
    <BrowsableAttribute(False)>
    Public Overrides Property BackgroundImageLayout() As ImageLayout
        Get
            Return MyBase.BackgroundImageLayout
        End Get
        Set(ByVal value As ImageLayout)
            MyBase.BackgroundImageLayout = value
        End Set
    End Property
    Private Sub CreateBackgroundImage()
        ' A zero width or height makes the Bitmap constructor throw, so an empty panel keeps no
        ' snapshot and paints its background.
        If bImg IsNot Nothing Then bImg.Dispose()
        If Width <= 0 OrElse Height <= 0 Then bImg = Nothing : Return
        bImg = New Bitmap(Width, Height)
        ' Without a parent that has area, the snapshot stays a blank bitmap of the panel's size.
        If Parent IsNot Nothing AndAlso Parent.Width > 0 AndAlso Parent.Height > 0 Then
            Using bgImg As New Bitmap(Parent.Width, Parent.Height)
                Parent.DrawToBitmap(bgImg, New Rectangle(New Point(), New Size(Parent.Width, Parent.Height)))
                ' The panel's top-left corner goes to screen coordinates and back into parent
                ' client coordinates. A panel at 30,40 in its parent copies the parent bitmap's
                ' region at 30,40, with the panel's size, to 0,0 of the snapshot.
                Dim Offset As Point = PointToScreen(New Point())
                Offset = Parent.PointToClient(Offset)

                Using gImg As Graphics = Graphics.FromImage(bImg)
                    gImg.DrawImage(bgImg, 0, 0, New Rectangle(Offset, Size), GraphicsUnit.Pixel)
                End Using
            End Using
        End If
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        CreateBackgroundImage()
        MyBase.OnResize(eventargs)
    End Sub

    Protected Overrides Sub OnLocationChanged(ByVal e As EventArgs)
        CreateBackgroundImage()
        MyBase.OnLocationChanged(e)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        CreateBackgroundImage()
        MyBase.OnSizeChanged(e)
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        CreateBackgroundImage()
        MyBase.OnParentChanged(e)
    End Sub

    Protected Overrides Sub OnParentBindingContextChanged(ByVal e As EventArgs)
        CreateBackgroundImage()
        MyBase.OnParentBindingContextChanged(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If bImg Is Nothing Then
            CreateBackgroundImage()
        End If

        ' Still Nothing only when the panel has zero width or height, and then the ordinary
        ' background is painted instead.
        If bImg Is Nothing Then

            MyBase.OnPaintBackground(e)
        Else

            e.Graphics.DrawImage(bImg, New PointF())
        End If
    End Sub
#End Region
End Class
