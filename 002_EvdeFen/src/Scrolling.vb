' Paints over a window's scroll bars from its message handling, with DrawScrollining fed each
' window message. Size, position and non-client messages refresh the cached bar rectangles from
' Win32 scroll bar info and repaint both bars. Scroll, hit-test and cursor messages repaint one
' bar. DrawBars draws on a DC for the whole window, so the cached rectangles are kept relative to
' the window's top-left corner, not the screen.
Imports System.Runtime.InteropServices
Public Class Scrolling
    <Flags>
    Private Enum ScrollPositon As Short
        None = 0
        Horisontal = 1
        Vertical = 2
    End Enum

    Private rectForm As Rectangle = Rectangle.Empty
    Private rectHScroll As Rectangle = Rectangle.Empty
    Private rectVScroll As Rectangle = Rectangle.Empty

    ''' <summary>
    ''' Set while the cursor is over the horizontal or vertical bar, so each bar is repainted once
    ''' on entering and once on leaving, not on every WM_SETCURSOR.
    ''' </summary>
    Private HSetCursor As Boolean
    Private VSetCursor As Boolean
    Public Sub DrawScrollining(hWnd As IntPtr, ByRef m As Message)
        ' For WM_CLOSE nothing is drawn at all.
        If m.Msg = USER32.WM.CLOSE Then Return
        Select Case m.Msg
            Case USER32.WM.SIZE, USER32.WM.WINDOWPOSCHANGED, USER32.WM.NCCALCSIZE, USER32.WM.NCPAINT
                Dim r = New USER32.RECT
                USER32.GetWindowRect(hWnd, r)
                rectForm = New Rectangle(r.Left, r.Top, r.Right - r.Left, r.Bottom - r.Top)

                Dim s = New USER32.SCROLLBARINFO
                ' GetScrollBarInfo needs cbSize set to the structure size before the call, so each
                ' request uses a fresh structure with it filled in.
                s.cbSize = Marshal.SizeOf(s)
                USER32.GetScrollBarInfo(hWnd, USER32.OBJID.VSCROLL, s)
                ' Screen coordinates become window-relative by subtracting the window's left and
                ' top. A window at 100,200 with a bar from 480,230 to 497,500 gives a rectangle at
                ' 380,30 sized 17 by 270.
                rectVScroll = New Rectangle(s.rcScrollBar.Left - r.Left, s.rcScrollBar.Top - r.Top, s.rcScrollBar.Right - s.rcScrollBar.Left, s.rcScrollBar.Bottom - s.rcScrollBar.Top)

                s = New USER32.SCROLLBARINFO
                s.cbSize = Marshal.SizeOf(s)
                USER32.GetScrollBarInfo(hWnd, USER32.OBJID.HSCROLL, s)
                rectHScroll = New Rectangle(s.rcScrollBar.Left - r.Left, s.rcScrollBar.Top - r.Top, s.rcScrollBar.Right - s.rcScrollBar.Left, s.rcScrollBar.Bottom - s.rcScrollBar.Top)

                DrawBars(hWnd, ScrollPositon.Vertical Or ScrollPositon.Horisontal)
            Case USER32.WM.VSCROLL
                DrawBars(hWnd, ScrollPositon.Vertical)

            Case USER32.WM.HSCROLL
                DrawBars(hWnd, ScrollPositon.Horisontal)

            Case USER32.WM.NCHITTEST
                ' Reads m.Result, so it relies on the hit-test code already being set by the
                ' default handling before this call.
                If m.Result = CType(USER32.RESULT.HTVSCROLL, IntPtr) Then
                    DrawBars(hWnd, ScrollPositon.Vertical)
                ElseIf m.Result = CType(USER32.RESULT.HTHSCROLL, IntPtr) Then
                    DrawBars(hWnd, ScrollPositon.Horisontal)

                End If
            Case USER32.WM.SETCURSOR
                ' The low word of LParam holds the hit-test code for the cursor's position.
                Select Case USER32.PARAM.SignedLOWORD(m.LParam)
                    Case USER32.RESULT.HTVSCROLL
                        If VSetCursor = False Then
                            VSetCursor = True
                            DrawBars(hWnd, ScrollPositon.Vertical)
                        End If
                    Case USER32.RESULT.HTHSCROLL
                        If HSetCursor = False Then
                            HSetCursor = True
                            DrawBars(hWnd, ScrollPositon.Horisontal)
                        End If
                    Case Else
                        If HSetCursor Then
                            HSetCursor = False
                            DrawBars(hWnd, ScrollPositon.Horisontal)
                        End If
                        If VSetCursor Then
                            VSetCursor = False
                            DrawBars(hWnd, ScrollPositon.Vertical)
                        End If
                End Select
            Case Else
                Console.WriteLine(m.ToString)
        End Select
    End Sub

    Private Sub DrawBars(hWnd As IntPtr, position As ScrollPositon)
        Dim hdc As IntPtr = USER32.GetWindowDC(hWnd)
        Using g = Graphics.FromHdc(hdc)
            If (position And ScrollPositon.Vertical) = ScrollPositon.Vertical Then DrawVerticalBar(hWnd, g)
            If (position And ScrollPositon.Horisontal) = ScrollPositon.Horisontal Then DrawHorisontalBar(hWnd, g)
        End Using
        ' The Using block has already disposed the Graphics, so GDI+ is finished with the DC
        ' before it is released.
        USER32.ReleaseDC(hWnd, hdc)
    End Sub

    Private Sub DrawHorisontalBar(hWnd As IntPtr, g As Graphics)
        Using b As New SolidBrush(Color.Blue)
            g.FillRectangle(b, rectHScroll)
        End Using
    End Sub

    Private Sub DrawVerticalBar(hWnd As IntPtr, g As Graphics)
        Using b As New SolidBrush(Color.Red)
            g.FillRectangle(b, rectVScroll)
        End Using
    End Sub

End Class
