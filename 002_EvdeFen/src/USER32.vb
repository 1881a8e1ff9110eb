' Collects Win32 declarations for managed code: structures in the sequential layout of their
' user32 counterparts, groups of message, flag and hit-test constants, and P/Invoke signatures for
' user32.dll functions that read window placement, rectangles and scroll-bar state or redraw a
' window. PARAM packs two 16-bit words into an Integer or IntPtr and splits them again, as WPARAM
' and LPARAM carry them. Structures passed ByRef are filled by the called function; those with a
' size field need it set to their marshaled size first.
Imports System.Runtime.InteropServices

Public Class USER32
#Region "WINDOWPLACEMENT"
    ''' <summary>
    ''' Before GetWindowPlacement, length must hold Marshal.SizeOf of this structure.
    ''' </summary>
    Public Structure WINDOWPLACEMENT
        Public length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinPosition As POINT
        Public ptMaxPosition As POINT
        Public rcNormalPosition As RECT
    End Structure

    ''' <summary>
    ''' Bit flags for WINDOWPLACEMENT.flags.
    ''' </summary>
    Public Class WPF
        Public Const ASYNCWINDOWPLACEMENT As Integer = &H4
        Public Const RESTORETOMAXIMIZED As Integer = &H2
        Public Const SETMINPOSITION As Integer = &H1
    End Class
#End Region

#Region "RDW"
    ''' <summary>
    ''' Flags for RedrawWindow, combined with Or; INVALIDATE Or UPDATENOW Or FRAME gives &amp;H501.
    ''' </summary>
    Public Class RDW
        Public Const INVALIDATE As UInteger = &H1
        Public Const UPDATENOW As UInteger = &H100
        Public Const FRAME As UInteger = &H400
    End Class
#End Region

#Region "POINT"
    Public Structure POINT
        Public X As Integer
        Public Y As Integer
    End Structure
#End Region

#Region "PARAM"
    Public Class PARAM
        ''' <summary>
        ''' Sign-extends the packed Integer, so high = -1 gives a negative IntPtr.
        ''' </summary>
        Public Shared Function FromLowHigh(ByVal low As Integer, ByVal high As Integer) As IntPtr
            Return CType(ToInt(low, high), IntPtr)
        End Function

        Public Shared Function FromLowHighUnsigned(ByVal low As Integer, ByVal high As Integer) As IntPtr
            ' Masking to 32 bits keeps the result non-negative; in a 32-bit process a value above
            ' &H7FFFFFFF cannot fit an IntPtr and raises OverflowException.
            Return CType(CLng(ToInt(low, high)) And &HFFFFFFFFL, IntPtr)
        End Function

        Public Shared Function ToInt(ByVal low As Integer, ByVal high As Integer) As Integer
            ' Parsed as (high << 16) Or (low And &HFFFF); bits of high above 16 are shifted out,
            ' e.g. ToInt(-1, 0) = 65535 and ToInt(0, -1) = -65536.
            Return CInt(high << 16 Or low And &HFFFF)
        End Function

        Public Shared Function HIWORD(ByVal n As Integer) As Integer
            ' The mask undoes the sign extension of >>, so HIWORD(-65536) is 65535.
            Return (n >> 16) And &HFFFF
        End Function

        Public Shared Function LOWORD(ByVal n As Integer) As Integer
            Return n And &HFFFF
        End Function

        Public Shared Function LOWORD(ByVal n As IntPtr) As Integer
            ' CInt on an IntPtr raises OverflowException in a 64-bit process when the value is
            ' outside the Integer range.
            Return LOWORD(CInt(n))
        End Function

        Public Shared Function HIWORD(ByVal n As IntPtr) As Integer
            Return HIWORD(CInt(n))
        End Function

        Public Shared Function SignedHIWORD(ByVal n As IntPtr) As Integer
            Return SignedHIWORD(CInt(n))
        End Function

        Public Shared Function SignedLOWORD(ByVal n As IntPtr) As Integer
            Return SignedLOWORD(CInt(n))
        End Function

        Public Shared Function SignedHIWORD(ByVal n As Integer) As Integer
            Dim word16 As Integer = HIWORD(n)
            ' A word above &H7FFF is read as negative 16-bit, so &HFFFF gives -1 and &H8000 gives
            ' -32768.
            Return If(word16 > &H7FFF, word16 - &H10000, word16)
        End Function

        Public Shared Function SignedLOWORD(ByVal n As Integer) As Integer
            Dim word16 As Integer = LOWORD(n)
            Return If(word16 > &H7FFF, word16 - &H10000, word16)
        End Function

        Public Shared Function FromBool(ByVal value As Boolean) As IntPtr
            ' CInt(True) is -1 in VB, so True becomes an IntPtr of -1 and False becomes 0.
            Return CType(CLng(CInt(value)), IntPtr)
        End Function

        Public Shared Function ToInt(ByVal param As IntPtr) As Integer
            Return CInt(param)
        End Function

        Public Shared Function ToUInt(ByVal param As IntPtr) As UInteger
            ' The low 32 bits are taken as they are, so -1 gives &HFFFFFFFF.
            Return CUInt(param.ToInt64() And &HFFFFFFFFL)
        End Function

        Public Shared Function FromPoint(ByVal point As POINT) As IntPtr
            ' X goes in the low word and Y in the high word, each cut to 16 bits, e.g. X = -5
            ' becomes &HFFFB.
            Return FromLowHigh(point.X, point.Y)
        End Function

        Public Shared Function ToPoint(ByVal param As IntPtr) As POINT
            ' Restores the signs, so a point with coordinates in -32768..32767 survives FromPoint
            ' and ToPoint unchanged.
            Return New POINT() With {.X = SignedLOWORD(param), .Y = SignedHIWORD(param)}
        End Function
    End Class
#End Region

#Region "RECT"
    ''' <summary>
    ''' Holds edges, not a size; width is Right - Left.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure
#End Region

#Region "OBJID"
    ''' <summary>
    ''' Object ids for GetScrollBarInfo's obj argument, the unsigned forms of -6, -5 and -4.
    ''' </summary>
    Public Class OBJID
        Public Const HSCROLL As UInteger = &HFFFFFFFAUI
        Public Const VSCROLL As UInteger = &HFFFFFFFBUI
        Public Const CLIENT As UInteger = &HFFFFFFFCUI
    End Class
#End Region

#Region "RESULT"
    Public Class RESULT
        ''' <summary>
        ''' Hit-test codes for the horizontal and vertical scroll bars, as returned for
        ''' WM.NCHITTEST.
        ''' </summary>
        Public Const HTHSCROLL As Integer = 6
        Public Const HTVSCROLL As Integer = 7
    End Class

#End Region

#Region "SB"
    ''' <summary>
    ''' Selects the horizontal or vertical bar for GetScrollInfo's n argument.
    ''' </summary>
    Public Class SB
        Public Const HORZ As Integer = 0
        Public Const VERT As Integer = 1
    End Class
#End Region

#Region "SCROLLINFO"
    ''' <summary>
    ''' cbSize must hold the structure size and fMask the SIF bits for the fields to fill.
    ''' </summary>
    Public Structure SCROLLINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public nMin As Integer
        Public nMax As Integer
        Public nPage As Integer
        Public nPos As Integer
        Public nTrackPos As Integer
    End Structure

    Public Class SIF
        Public Const RANGE As Integer = &H1
        Public Const PAGE As Integer = &H2
        Public Const POS As Integer = &H4
        Public Const DISABLENOSCROLL As Integer = &H8
        Public Const TRACKPOS As Integer = &H10
        ''' <summary>
        ''' Evaluates to &amp;H17; DISABLENOSCROLL is left out.
        ''' </summary>
        Public Const SIF_ALL As Integer = (RANGE Or PAGE Or POS Or TRACKPOS)
    End Class
#End Region

#Region "WM"
    Public Class WM
        Public Const HSCROLL As Integer = &H114
        Public Const VSCROLL As Integer = &H115
        Public Const ERASEBKGND As Integer = &H14
        Public Const NCPAINT As Integer = &H85
        Public Const GETTEXT As Integer = &HD
        Public Const GETTEXTLENGTH As Integer = &HE
        Public Const NCCALCSIZE As Integer = &H83
        Public Const SIZE As Integer = &H5
        Public Const STYLECHANGED As Integer = &H7D
        Public Const STYLECHANGING As Integer = &H7C
        Public Const WINDOWPOSCHANGED As Integer = &H47
        Public Const WINDOWPOSCHANGING As Integer = &H46
        Public Const CLOSE As Integer = &H10
        Public Const NCHITTEST As Integer = &H84
        Public Const SETCURSOR As Integer = &H20
    End Class
#End Region

#Region "SCROLLBARINFO"
    Public Structure SCROLLBARINFO
        Public cbSize As Integer
        Public rcScrollBar As RECT
        Public dxyLineButton As Integer
        Public xyThumbTop As Integer
        Public xyThumbBottom As Integer
        Public reserved As Integer
        ''' <summary>
        ''' Marshaled inline as exactly 6 Integers, matching the fixed array in the native
        ''' structure.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
        Public rgstate As Integer()
    End Structure
#End Region

#Region "Functions"
    ''' <summary>
    ''' Returns a DC for the whole window including its non-client area; each one is handed back
    ''' with ReleaseDC.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowDC")>
    Public Shared Function GetWindowDC(ByVal hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseDC")>
    Public Shared Function ReleaseDC(ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Rectangle and region are IntPtr so IntPtr.Zero can stand for none.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RedrawWindow")>
    Public Shared Function RedrawWindow(ByVal hWnd As IntPtr, ByVal lprc As IntPtr, ByVal hrgn As IntPtr, ByVal flags As UInteger) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowPlacement")>
    Public Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetClientRect")>
    Public Shared Function GetClientRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Integer
    End Function

    <DllImport("user32.dll", EntryPoint:="GetScrollInfo")>
    Public Shared Function GetScrollInfo(ByVal hWnd As IntPtr, ByVal n As UInt16, ByRef lpScrollInfo As SCROLLINFO) As Integer
    End Function

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report why a False result failed.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetScrollBarInfo", SetLastError:=True)>
    Public Shared Function GetScrollBarInfo(ByVal hWnd As IntPtr, ByVal obj As UInteger, ByRef sbi As SCROLLBARINFO) As Boolean
    End Function

    ''' <summary>
    ''' Fills the window's outer bounds in screen coordinates, unlike GetClientRect, whose origin is
    ''' always 0,0.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindowRect")>
    Public Shared Function GetWindowRect(ByVal hWnd As IntPtr, ByRef lpRect As RECT) As Integer
    End Function
#End Region
End Class
