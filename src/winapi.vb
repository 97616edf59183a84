' Gives managed code access to Win32 through message, style and window-position constants and
' through Declare statements for user32, kernel32 and gdi32. It also adds word and byte splitting
' helpers, interop structures and routines built on them. Declare statements without a CharSet
' marshal strings as ANSI, which matches the ...A aliases used here. GetWindows walks a parent's
' children with GetWindow, GetWindowText reads a window's text with WM_GETTEXTLENGTH followed by
' WM_GETTEXT, and ClickButton fakes a mouse click with messages. VarPtr and VarPtrIntPtr pin an
' object and return its address for native calls.
Imports System.Runtime.InteropServices

Module WinApi

    'Windows Messages
    Public Const WM_GETMINMAXINFO = &H24
    ''' <summary>
    ''' Constants declared without As take their type from the literal, so these are Integer as
    ''' well.
    ''' </summary>
    Public Const WM_VSCROLL = &H115
    Public Const WM_COMMAND = &H111
    Public Const WM_NOTIFY As Integer = &H4E
    Public Const WM_KEYDOWN As Integer = &H100
    Public Const WM_MOVE = &H3
    Public Const WM_MOUSEHOVER As Integer = &H2A1
    Public Const WM_KEYUP = &H101
    Public Const WM_SYSKEYDOWN = &H104
    Public Const WM_MOUSEMOVE As Integer = &H200
    Public Const WM_CONTEXTMENU = &H7B
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const VK_TAB As Integer = &H9
    ''' <summary>
    ''' As an Integer literal, &amp;H80000000 is -2147483648.
    ''' </summary>
    Public Const CW_USEDEFAULT As Integer = &H80000000
    Public Const SW_NORMAL As Integer = 1
    Public Const SW_SHOW As Integer = 5
    Public Const WS_EX_STATICEDGE As Integer = &H20000
    Public Const WS_EX_TRANSPARENT As Integer = &H20
    Public Const WS_CHILD As Integer = &H40000000
    Public Const WS_BORDER As Integer = &H800000
    Public Const WS_VISIBLE As Integer = &H10000000
    Public Const WS_TABSTOP As Integer = &H10000
    Public Const WS_HSCROLL As Integer = &H100000
    Public Const WS_VSCROLL As Integer = &H200000
    ''' <summary>
    ''' Combines the caption, system menu, thick frame, minimize and maximize styles: &amp;HC00000
    ''' Or &amp;H80000 Or &amp;H40000 Or &amp;H20000 Or &amp;H10000 = &amp;HCF0000.
    ''' </summary>
    Public Const WS_OVERLAPPEDWINDOW As Integer = &HCF0000
    Public Const WS_OVERLAPPED As Integer = &H0
    Public Const WS_CAPTION As Integer = &HC00000
    Public Const WS_SYSMENU As Integer = &H80000
    Public Const WS_THICKFRAME As Integer = &H40000
    Public Const WS_MINIMIZEBOX As Integer = &H20000
    Public Const WS_MAXIMIZEBOX As Integer = &H10000
    Public Const WS_CLIPCHILDREN As Integer = &H2000000

    Public Declare Function MoveWindow Lib "user32" (ByVal hwnd As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Integer
    Public Declare Sub SetWindowPos Lib "User32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer)

    'Constants
    Public Const HWND_TOPMOST As Integer = -1
    Public Const HWND_NOTOPMOST As Integer = -2
    ''' <summary>
    ''' SWP_ flags are bits combined with Or; for example, SWP_NOSIZE Or SWP_NOMOVE = 3 leaves size
    ''' and position unchanged.
    ''' </summary>
    Public Const SWP_NOSIZE As Integer = &H1
    Public Const SWP_NOMOVE As Integer = &H2
    Public Const SWP_NOACTIVATE As Integer = &H10
    Public Const SWP_SHOWWINDOW As Integer = &H40
    Public Const SWP_NOREDRAW As Integer = &H8
    Public Const HWND_TOP As Integer = 0
    Public Const GW_CHILD As Integer = 5
    Public Const GW_HWNDNEXT As Integer = 2
    Public Const WM_GETTEXT As Integer = &HD
    Public Const WM_GETTEXTLENGTH As Integer = &HE
    Public Const BM_SETSTATE As Integer = &HF3
    Public Const WM_LBUTTONUP As Integer = &H202

    Public Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As Integer) As Integer
    Public Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Integer
    Public Declare Function SetFocus Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Handles and parameters are Integer here, unlike SendMessageSTR, which takes an IntPtr handle
    ''' and a StringBuilder buffer for messages that write text back.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function SendMessageSTR Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wparam As Integer, ByVal lparam As System.Text.StringBuilder) As IntPtr
    Public Declare Function CreateWindowEx Lib "user32" Alias "CreateWindowExA" (ByVal dwExStyle As Integer, ByVal lpClassName As String, ByVal lpWindowName As String, ByVal dwStyle As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hWndParent As IntPtr, ByVal hMenu As IntPtr, ByVal hInstance As IntPtr, ByVal lpParam As IntPtr) As Integer
    Public Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Public Declare Function DestroyWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetEnvironmentVariable Lib "kernel32" Alias "SetEnvironmentVariableA" (ByVal lpName As String, ByVal lpValue As String) As Integer
    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Public Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    ''' <summary>
    ''' lpClassName is a String passed ByVal, which Declare marshals as a writable ANSI buffer, so
    ''' the caller must supply a string of at least nMaxCount characters and read the name back from
    ''' it.
    ''' </summary>
    Public Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Public Declare Function SetTextColor Lib "gdi32" (ByVal HDC As IntPtr, ByVal crColor As Integer) As Integer
    Public Declare Function VarPtrAny Lib "vb40032.dll" Alias "VarPtr" (ByVal lpObject As Object) As Integer
    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As IntPtr

    Public Declare Function GetTickCount Lib "kernel32" () As Integer

    ''' <summary>
    ''' Sign-extends the low 16 bits: &amp;H1FFFF has bit 15 set, so the result is -1, while
    ''' &amp;H10005 gives 5.
    ''' </summary>
    Function LoWord(ByVal DWord As Integer) As Integer
        If (DWord And &H8000&) <> 0 Then
            Return DWord Or &HFFFF0000
        Else
            Return CInt(DWord And &HFFFF&)
        End If
    End Function

    Function HiWord(ByVal DWord As Integer) As Integer
        ' Keeps the top 16 bits and divides by 65536, so the high word comes back signed: &H50000
        ' gives 5, and -1 gives -1.
        Return (DWord And &HFFFF0000) \ &H10000
    End Function

    Function MakeDWord(ByVal LoWord As Integer, ByVal HiWord As Integer) As Long
        ' The product uses Integer arithmetic, so HiWord must lie in -32768 to 32767 to avoid an
        ' OverflowException. LoWord 5 and HiWord 2 give &H20005, which is 131077.
        Return (HiWord * &H10000) Or (LoWord And &HFFFF&)
    End Function

    Function LoByte(ByVal wParam As Integer) As Long
        Return wParam And &HFF&
    End Function

    Function HiByte(ByVal wParam As Integer) As Long
        ' Takes bits 8 to 15: &H1234 \ 256 = &H12, which is 18, while LoByte of the same value
        ' gives &H34, which is 52.
        Return (wParam \ &H100) And &HFF&
    End Function

    ''' <summary>
    ''' Two Integers in the order x, y, the same layout as the Win32 POINT.
    ''' </summary>
    Public Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    ''' <summary>
    ''' Five points in the order of the Win32 MINMAXINFO block passed with WM_GETMINMAXINFO; the
    ''' field order must stay as is for the memory layout to match.
    ''' </summary>
    Public Structure MINMAXINFO
        Dim ptReserved As POINTAPI
        Dim ptMaxSize As POINTAPI
        Dim ptMaxPosition As POINTAPI
        Dim ptMinTrackSize As POINTAPI
        Dim ptMaxTrackSize As POINTAPI
    End Structure

    ''' <summary>
    ''' The fields follow Win32 CREATESTRUCT order, in which cy comes before cx and y comes before
    ''' x.
    ''' </summary>
    Public Structure CREATESTRUCT
        Dim lpCreateParams As Integer
        Dim hInstance As Integer
        Dim hMenu As Integer
        Dim hWndParent As Integer
        Dim cy As Integer
        Dim cx As Integer
        Dim y As Integer
        Dim x As Integer
        Dim style As Integer
        Dim lpszName As String
        Dim lpszClass As String
        Dim ExStyle As Integer
    End Structure

    ''' <summary>
    ''' Pinning throws ArgumentException for objects that are not blittable; a value type is boxed
    ''' first, so the pin is on the box. The pin is never freed, so the address stays valid for
    ''' native code after the return, and the object stays alive and in place.
    ''' </summary>
    Function VarPtr(ByVal o As Object) As Integer

        Dim gch As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)

        VarPtr = gch.AddrOfPinnedObject.ToInt32()

    End Function

    ''' <summary>
    ''' Pins the object the same way as VarPtr, but returns the address at full pointer width
    ''' instead of converting it to Int32.
    ''' </summary>
    Function VarPtrIntPtr(ByVal o As Object) As IntPtr

        Dim gch As GCHandle = GCHandle.Alloc(o, GCHandleType.Pinned)

        VarPtrIntPtr = gch.AddrOfPinnedObject

    End Function

    ' Returns the child window handles of specified parent
    Function GetWindows(ByVal ParentWindowHandle As Integer) As IntPtr()

        ' Stays Nothing when the parent has no child, so callers get Nothing rather than an empty
        ' array.
        Dim WindowHandles() As IntPtr = Nothing
        Dim WindowHandleIndex As Integer
        Dim WindowHandle As IntPtr
        ' GW_CHILD gives the first child, and each step then takes the next sibling with
        ' GW_HWNDNEXT, so only direct children are returned, not their descendants.
        WindowHandle = GetWindow(ParentWindowHandle, GW_CHILD)

        Do Until WindowHandle.Equals(IntPtr.Zero)
            ' Grows the array by one slot per child, copying the existing entries each time.
            ReDim Preserve WindowHandles(WindowHandleIndex)
            WindowHandles(WindowHandleIndex) = WindowHandle
            WindowHandle = GetWindow(WindowHandle, GW_HWNDNEXT)
            WindowHandleIndex += 1
        Loop

        Return WindowHandles

    End Function


    ' Returns the text of the specified window handle
    Function GetWindowText(ByVal WindowHandle As IntPtr) As String

        ' The length excludes the terminating null, so both the buffer capacity and the wParam
        ' passed to WM_GETTEXT add one: for 'OK' both are 3.
        Dim WindowTextLength As IntPtr = SendMessage(WindowHandle, WM_GETTEXTLENGTH, IntPtr.Zero, IntPtr.Zero)
        Dim StringBuilder As New System.Text.StringBuilder(WindowTextLength.ToInt32 + 1)
        SendMessageSTR(WindowHandle, WM_GETTEXT, WindowTextLength.ToInt32 + 1, StringBuilder)
        Return StringBuilder.ToString

    End Function


    ' Clicks the specified button
    Sub ClickButton(ByVal ButtonHandle As IntPtr)
        ' A button-down message followed by a button-up message forms a click at point (0,0) of
        ' the button; BM_SETSTATE with 1 then leaves the button drawn as highlighted.
        SendMessage(ButtonHandle, WM_LBUTTONDOWN, 0, IntPtr.Zero)
        SendMessage(ButtonHandle, WM_LBUTTONUP, 0, IntPtr.Zero)
        SendMessage(ButtonHandle, BM_SETSTATE, 1, IntPtr.Zero)
    End Sub
End Module
