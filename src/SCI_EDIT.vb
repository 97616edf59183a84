''' <summary>
''' The editor control: hosts the Scintilla editing window of SciLexer.dll and passes each call
''' on to it as the Scintilla message of the same name.
''' </summary>
Public Class SCI_EDIT
    Inherits Control

    ''' <summary>
    ''' Each constant is a Scintilla message number, and each public method below sends exactly one
    ''' of them to SciWindow.
    ''' </summary>
    Private Const SCI_SETTABWIDTH As Integer = 2036
    Private Const SCI_STYLESETFORE As Integer = 2051
    Private Const SCI_STYLESETBACK As Integer = 2052
    Private Const SCI_STYLESETBOLD As Integer = 2053
    Private Const SCI_STYLESETITALIC As Integer = 2054
    Private Const SCI_STYLESETSIZE As Integer = 2055
    Private Const SCI_STYLESETFONT As Integer = 2056
    Private Const SCI_SETSELFORE As Integer = 2067
    Private Const SCI_SETSELBACK As Integer = 2068
    Private Const SCI_SETCARETFORE As Integer = 2069
    Private Const SCI_SETZOOM As Integer = 2373

    ''' <summary>
    ''' The Scintilla window, a child of this control.
    ''' </summary>
    Private SciWindow As Integer

    ''' <summary>
    ''' The Scintilla window is made before HandleCreated is raised, so its handlers can style it.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
        ' Loading SciLexer.dll registers the "Scintilla" window class, so this must run before
        ' CreateWindowEx, which would otherwise find no such class and return zero.
        LoadLibrary("SciLexer.dll")
        ' The child starts at the control's current size and has the control's Handle as its
        ' parent; OnResize then keeps the two sizes matched.
        SciWindow = CreateWindowEx(0, "Scintilla", "", WS_CHILD Or WS_VISIBLE Or WS_TABSTOP, 0, 0, Width, Height, Handle, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
        MyBase.OnHandleCreated(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' The Scintilla child has no docking of its own, so every resize of the control moves it
        ' to cover the whole client area; the final True asks for a repaint.
        MoveWindow(SciWindow, 0, 0, Width, Height, True)
    End Sub

    Public Sub StyleSetFont(ByVal mStyle As Integer, ByVal mFontName As String)
        ' A font name is text rather than a number, so it goes through SendMessageSTR as a
        ' StringBuilder instead of an integer lParam.
        SendMessageSTR(New IntPtr(SciWindow), SCI_STYLESETFONT, mStyle, New System.Text.StringBuilder(mFontName))
    End Sub

    Public Sub StyleSetSize(ByVal mStyle As Integer, ByVal mSize As Integer)
        SendMessage(SciWindow, SCI_STYLESETSIZE, mStyle, mSize)
    End Sub

    Public Sub StyleSetFore(ByVal mStyle As Integer, ByVal mColor As Integer)
        SendMessage(SciWindow, SCI_STYLESETFORE, mStyle, mColor)
    End Sub

    Public Sub StyleSetBack(ByVal mStyle As Integer, ByVal mColor As Integer)
        SendMessage(SciWindow, SCI_STYLESETBACK, mStyle, mColor)
    End Sub

    Public Sub StyleSetBold(ByVal mStyle As Integer, ByVal mBold As Boolean)
        ' The Boolean becomes 1 or 0 because the message takes an integer lParam; StyleSetItalic
        ' does the same.
        SendMessage(SciWindow, SCI_STYLESETBOLD, mStyle, If(mBold, 1, 0))
    End Sub

    Public Sub StyleSetItalic(ByVal mStyle As Integer, ByVal mItalic As Boolean)
        SendMessage(SciWindow, SCI_STYLESETITALIC, mStyle, If(mItalic, 1, 0))
    End Sub

    Public Sub SetZoom(ByVal mZoom As Integer)
        SendMessage(SciWindow, SCI_SETZOOM, mZoom, 0)
    End Sub

    Public Sub SetTabWidth(ByVal mWidth As Integer)
        SendMessage(SciWindow, SCI_SETTABWIDTH, mWidth, 0)
    End Sub

    Public Sub SetCaretFore(ByVal mColor As Integer)
        SendMessage(SciWindow, SCI_SETCARETFORE, mColor, 0)
    End Sub

    Public Sub SetSelFore(ByVal mUseSetting As Boolean, ByVal mColor As Integer)
        ' The on/off flag goes in wParam and the colour in lParam, whereas SetCaretFore takes its
        ' colour in wParam.
        SendMessage(SciWindow, SCI_SETSELFORE, If(mUseSetting, 1, 0), mColor)
    End Sub

    Public Sub SetSelBack(ByVal mUseSetting As Boolean, ByVal mColor As Integer)
        SendMessage(SciWindow, SCI_SETSELBACK, If(mUseSetting, 1, 0), mColor)
    End Sub
End Class
