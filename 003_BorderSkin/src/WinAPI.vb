Imports System.Runtime.InteropServices
Imports System.Text
''' <summary>
''' The Windows API calls, structures and constants that BorderSkin uses.
''' </summary>
Public Class WinAPI

#Region " user32 "
    ''' <summary>
    ''' Called with GWL_STYLE or GWL_EXSTYLE, it returns the 32-bit flag set that WindowStyles and
    ''' ExtendedWindowStyles describe.
    ''' </summary>
    Public Declare Auto Function GetWindowLong Lib "user32" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' Returns the previous value, or 0 on failure.
    ''' </summary>
    Public Declare Auto Function SetWindowLong Lib "user32" (ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As Integer
    Public Declare Auto Function SendMessage Lib "user32" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' uTimeout is in milliseconds, and lpdwResult points to where the reply is stored; a return of
    ''' zero means the call failed or timed out.
    ''' </summary>
    Public Declare Auto Function SendMessageTimeout Lib "user32" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr, ByVal fuFlags As SendMessageTimeOutFlags, ByVal uTimeout As Integer, ByVal lpdwResult As IntPtr) As IntPtr
    ''' <summary>
    ''' ByRef lets the API fill the Rect with the window's edges in screen coordinates.
    ''' </summary>
    Public Declare Auto Function GetWindowRect Lib "user32" (ByVal hWnd As IntPtr, ByRef lpRect As Rect) As Boolean
    Public Declare Auto Function GetWindowText Lib "user32" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' The StringBuilder needs a capacity of at least nMaxCount; the return value is the number of
    ''' characters copied, and 0 means failure.
    ''' </summary>
    Public Declare Auto Function GetClassName Lib "user32" (ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    Public Declare Auto Function GetClassLong Lib "user32" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
    Public Declare Auto Function GetForegroundWindow Lib "user32" () As IntPtr
    Public Declare Auto Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    Public Declare Auto Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean
    Public Declare Auto Function IsWindowVisible Lib "user32" (ByVal hWnd As IntPtr) As Boolean
    ''' <summary>
    ''' Returns the thread id and writes the owning process id into lpdwProcessId.
    ''' </summary>
    Public Declare Auto Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    Public Declare Auto Function GetDesktopWindow Lib "user32" () As IntPtr
    Public Declare Auto Function GetSystemMetrics Lib "user32" (ByVal nIndex As SystemMetric) As Integer
    Public Declare Auto Function ReleaseCapture Lib "user32" () As Boolean
    ''' <summary>
    ''' Once SetWindowRgn succeeds, the region handle belongs to the system and must not be deleted
    ''' or used again.
    ''' </summary>
    Public Declare Auto Function SetWindowRgn Lib "user32" (ByVal hWnd As IntPtr, ByVal hRgn As IntPtr, ByVal bRedraw As Boolean) As Integer
    ''' <summary>
    ''' dwFlags combines AW_ flags: AW_BLEND fades the window, and AW_HIDE makes the animation hide
    ''' it instead of showing it.
    ''' </summary>
    Public Declare Auto Function AnimateWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal dwTime As Integer, ByVal dwFlags As Integer) As Boolean
    ''' <summary>
    ''' This only works on a window with WS_EX_LAYERED; with ULW_ALPHA, pblend and the source
    ''' bitmap's alpha decide how the window is blended.
    ''' </summary>
    Public Declare Auto Function UpdateLayeredWindow Lib "user32" (ByVal hWnd As IntPtr, ByVal hdcDst As IntPtr, ByRef pptDst As Point, ByRef psize As Size, ByVal hdcSrc As IntPtr, ByRef pptSrc As Point, ByVal crKey As Integer, ByRef pblend As BlendFunction, ByVal dwFlags As Integer) As Boolean
    Public Declare Auto Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    Public Declare Auto Function GetDC Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' Every DC taken with GetDC has to be released with the same hWnd.
    ''' </summary>
    Public Declare Auto Function ReleaseDC Lib "user32" (ByVal hWnd As IntPtr, ByVal hDC As IntPtr) As Integer
#End Region

#Region " gdi32, msimg32, psapi, kernel32 "
    Public Declare Auto Function CreateCompatibleDC Lib "gdi32" (ByVal hDC As IntPtr) As IntPtr
    Public Declare Auto Function CreateCompatibleBitmap Lib "gdi32" (ByVal hDC As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer) As IntPtr
    ''' <summary>
    ''' Returns the object that was selected before, which has to be put back before the selected
    ''' bitmap can be freed.
    ''' </summary>
    Public Declare Auto Function SelectObject Lib "gdi32" (ByVal hDC As IntPtr, ByVal hObject As IntPtr) As IntPtr
    ''' <summary>
    ''' dwRop takes System.Drawing's CopyPixelOperation values, such as SourceCopy.
    ''' </summary>
    Public Declare Auto Function BitBlt Lib "gdi32" (ByVal hDestDC As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As IntPtr, ByVal XSrc As Integer, ByVal YSrc As Integer, ByVal dwRop As CopyPixelOperation) As Boolean
    ''' <summary>
    ''' The BlendFunction is passed by value as four packed bytes.
    ''' </summary>
    Public Declare Auto Function AlphaBlend Lib "msimg32" (ByVal hdcDest As IntPtr, ByVal nXOriginDest As Integer, ByVal nYOriginDest As Integer, ByVal nWidthDest As Integer, ByVal nHeightDest As Integer, ByVal hdcSrc As IntPtr, ByVal nXOriginSrc As Integer, ByVal nYOriginSrc As Integer, ByVal nWidthSrc As Integer, ByVal nHeightSrc As Integer, ByVal blendFunction As BlendFunction) As Boolean
    Public Declare Auto Function EmptyWorkingSet Lib "psapi" (ByVal hProcess As IntPtr) As Boolean
    ''' <summary>
    ''' Fills the buffer with section names, each ending in a null character and the list ending in
    ''' two; the return value is the number of characters written, and when the buffer is too small
    ''' it is nSize - 2.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileSectionNames Lib "kernel32.dll" (ByVal lpszReturnBuffer As IntPtr, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
#End Region

#Region " Structures "
    ''' <summary>
    ''' Sequential layout keeps the four 32-bit fields in the order of the Win32 RECT structure.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure Rect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
        Public Sub New(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
            Me.Left = Left
            Me.Top = Top
            Me.Right = Right
            Me.Bottom = Bottom
        End Sub
        ''' <summary>
        ''' Right is exclusive, so Left 10 and Right 110 give a width of 100.
        ''' </summary>
        Public ReadOnly Property Width() As Integer
            Get
                Return Right - Left
            End Get
        End Property
        Public ReadOnly Property Height() As Integer
            Get
                Return Bottom - Top
            End Get
        End Property
        Public ReadOnly Property Size() As Size
            Get
                Return New Size(Width, Height)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Pack:=1 keeps the four bytes free of padding, so the structure is exactly 4 bytes, as
    ''' BLENDFUNCTION is.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Public Structure BlendFunction
        Public BlendOp As Byte
        Public BlendFlags As Byte
        Public SourceConstantAlpha As Byte
        ''' <summary>
        ''' The Alpha flag (1) says the source carries premultiplied per-pixel alpha;
        ''' SourceConstantAlpha 255 leaves that per-pixel alpha unscaled.
        ''' </summary>
        Public AlphaFormat As Byte
        Public Sub New(ByVal BlendOp As Byte, ByVal BlendFlags As Byte, ByVal SourceConstantAlpha As Byte, ByVal AlphaFormat As Byte)
            Me.BlendOp = BlendOp
            Me.BlendFlags = BlendFlags
            Me.SourceConstantAlpha = SourceConstantAlpha
            Me.AlphaFormat = AlphaFormat
        End Sub
    End Structure
#End Region

#Region " Enums "
    ''' <summary>
    ''' Hit-test results as WM_NCHITTEST returns them: caption, left edge, right edge and bottom
    ''' edge.
    ''' </summary>
    Public Enum HitTestValues As Integer
        Caption = 2
        Left = 10
        Right = 11
        Bottom = 15
    End Enum

    Public Enum WindowStyles As Integer
        WS_MAXIMIZE = &H1000000
        ''' <summary>
        ''' The literal &amp;H80000000 is the Integer -2147483648, the sign bit, so it fits an
        ''' Integer enum.
        ''' </summary>
        WS_POPUP = &H80000000
        ''' <summary>
        ''' The same bit as WS_THICKFRAME, the resizing border.
        ''' </summary>
        WS_SIZEFRAME = &H40000
        WS_MINIMIZEBOX = &H20000
        WS_MAXIMIZEBOX = &H10000
    End Enum

    Public Enum ExtendedWindowStyles As Integer
        WS_EX_TOPMOST = &H8
        WS_EX_NOPARENTNOTIFY = &H4
        WS_EX_TOOLWINDOW = &H80
        WS_EX_CONTEXTHELP = &H400
        ''' <summary>
        ''' Needed before UpdateLayeredWindow can be used on a window.
        ''' </summary>
        WS_EX_LAYERED = &H80000
    End Enum

    Public Enum SystemMetric As Integer
        CXDLGFRAME = 7
    End Enum

    Public Enum SendMessageTimeOutFlags As Integer
        SMTO_NORMAL = &H0
    End Enum

    Public Enum AlphaFormatFlags As Byte
        Alpha = &H1
    End Enum
#End Region

#Region " Constants "
    Public Const WM_GETICON As Integer = &H7F
    Public Const WM_QUERYDRAGICON As Integer = &H37
    ''' <summary>
    ''' With SC_CLOSE or SC_MINIMIZE as wParam, the window closes or minimizes as if the command
    ''' came from its system menu.
    ''' </summary>
    Public Const WM_SYSCOMMAND As Integer = &H112
    ''' <summary>
    ''' With a HitTestValues value as wParam, the window reacts as if that part of its frame had
    ''' been pressed, for example Caption starts a move; ReleaseCapture has to come first.
    ''' </summary>
    Public Const WM_NCLBUTTONDOWN As Integer = &HA1
    Public Const WM_NCLBUTTONDBLCLK As Integer = &HA3
    Public Const SC_CLOSE As Integer = &HF060
    Public Const SC_MINIMIZE As Integer = &HF020
    ''' <summary>
    ''' The wParam of WM_GETICON that asks for the large icon.
    ''' </summary>
    Public Const ICON_BIG As Integer = 1
    Public Const GWL_STYLE As Integer = -16
    Public Const GWL_EXSTYLE As Integer = -20
    Public Const ULW_ALPHA As Integer = &H2
    Public Const AW_BLEND As Integer = &H80000
    Public Const AW_HIDE As Integer = &H10000
#End Region

    ''' <summary>
    ''' Packs two 16-bit values into one message parameter, low word first.
    ''' </summary>
    Public Shared Function MakeDWord(ByVal LoWord As Integer, ByVal HiWord As Integer) As IntPtr
        ' MakeDWord(5, 3) gives &H30005; the mask keeps a negative low word from spreading, so
        ' MakeDWord(-1, 2) gives &H2FFFF, while a high word of &H8000 or more lands in the sign
        ' bit and the result is negative.
        Return New IntPtr((HiWord << 16) Or (LoWord And &HFFFF))
    End Function

End Class
