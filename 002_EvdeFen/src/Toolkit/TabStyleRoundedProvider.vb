Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Toolkit
    ''' <summary>
    ''' Вкладки со скруглёнными углами радиуса _Radius со стороны, обращённой от страницы
    ''' </summary>
    <ToolboxItem(False)>
    Public Class TabStyleRoundedProvider
        Inherits TabStyleProvider

        Public Sub New(ByVal tabControl As RgTabControl)
            MyBase.New(tabControl)
            ' A radius of 10 means an arc diameter of 20 before GetTabPath clamps it.
            Me._Radius = 10
        End Sub

        Protected Overrides Function GetTabPath(ByVal index As Integer) As GraphicsPath
            Dim r = GetTabRect(index)
            ' The arc diameter is twice the radius, clamped to the tab's shorter side and at least
            ' 1, so AddArc never gets a zero size. Example: radius 10 on a 60×18 tab gives
            ' min(20,18)=18.
            Dim d = Math.Max(1, Math.Min(_Radius * 2, Math.Min(r.Width, r.Height)))
            Dim tabPath As New GraphicsPath()
            ' Only the two corners away from the page are rounded. Case Else covers Top alignment.
            Select Case _TabControl.Alignment
                Case TabAlignment.Bottom
                    tabPath.AddLine(r.Right, r.Y, r.Right, r.Bottom - d \ 2)
                    tabPath.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                    tabPath.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                    tabPath.AddLine(r.X, r.Bottom - d \ 2, r.X, r.Y)
                Case TabAlignment.Left
                    tabPath.AddLine(r.Right, r.Bottom, r.X + d \ 2, r.Bottom)
                    tabPath.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                    tabPath.AddArc(r.X, r.Y, d, d, 180, 90)
                    tabPath.AddLine(r.X + d \ 2, r.Y, r.Right, r.Y)
                Case TabAlignment.Right
                    tabPath.AddLine(r.X, r.Y, r.Right - d \ 2, r.Y)
                    tabPath.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                    tabPath.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                    tabPath.AddLine(r.Right - d \ 2, r.Bottom, r.X, r.Bottom)
                Case Else
                    tabPath.AddLine(r.X, r.Bottom, r.X, r.Y + d \ 2)
                    tabPath.AddArc(r.X, r.Y, d, d, 180, 90)
                    tabPath.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                    tabPath.AddLine(r.Right, r.Y + d \ 2, r.Right, r.Bottom)
            End Select
            ' Closing the figure adds the straight edge along the side facing the page.
            tabPath.CloseFigure()
            Return tabPath
        End Function
    End Class
End Namespace
