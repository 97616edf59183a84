''' <summary>
''' Holds application-wide shared state and the helpers that use it: the version and title strings,
''' the loaded Preferences, a most-recently-used file list and the last search word.
''' InsertRecentFiles moves a path to the front of LastFiles, relabels the first four items of a
''' menu and then asks a new wxSettings to save the list. SciEditSetFontsAndStyles reads
''' Preferences.Syntax and applies its font, size and colours to an SCI_EDIT control, so Preferences
''' has to be filled before it is called. RGBToColor and ColorToRGB convert between Drawing.Color
''' and a packed Integer with red in the low byte. The nested structures define the shape of
''' Preferences.
''' </summary>
Public Class gVar
    Public Enum mView
        FullCode = 1
        SplitHorizontal = 2
        SplitVertical = 3
        Compiler = 4
        Help = 5
    End Enum

    ''' <summary>
    ''' Built from Major.Minor.Build of the running assembly; the Revision part is left out.
    ''' </summary>
    Public Shared WINXOUND_VERSION As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build

    ''' <summary>
    ''' Shared field initialisers run in textual order, so this line must stay below
    ''' WINXOUND_VERSION or the version part would come out empty.
    ''' </summary>
    Public Shared TITLE As String = "WinXound.Net " & WINXOUND_VERSION & " - "
    ''' <summary>
    ''' This is a value-type structure, so copying it into a local and changing the copy leaves the
    ''' shared value unchanged.
    ''' </summary>
    Public Shared Preferences As mPreferences
    ''' <summary>
    ''' Declared with upper bound 4, so it has five slots, while InsertRecentFiles reads and writes
    ''' only indexes 0 to 3.
    ''' </summary>
    Public Shared LastFiles(4) As String
    Public Shared LastWordSearch As String = ""

    ''' <summary>
    ''' Each value in mList is a button index, and every listed button gets the same Enabled value;
    ''' an index outside the toolbar's buttons throws.
    ''' </summary>
    Public Shared Sub ToolbarEnable(ByVal mToolbar As ToolBar, ByVal mList() As Integer, ByVal mEnable As Boolean)
        For i As Integer = 0 To mList.Length - 1
            mToolbar.Buttons(mList(i)).Enabled = mEnable
        Next
    End Sub

    Public Shared Sub InsertRecentFiles(ByVal mMenu As System.Windows.Forms.ToolStripMenuItem, ByVal mFileName As String)
        ' A path that does not exist is ignored: the list, the menu and the saved settings all
        ' stay as they were.
        If (System.IO.File.Exists(mFileName) = True) Then
            Dim i As Byte
            Dim j As Byte
            Dim found As Boolean
            found = False
            'Check if exists
            For i = 0 To 3
                If (LastFiles(i) = mFileName) Then
                    found = True
                    j = i
                End If
            Next
            If (found = True) Then
                'Shifts elements
                For k As Integer = j To 1 Step -1
                    LastFiles(k) = LastFiles(k - 1)
                Next
                LastFiles(0) = mFileName
            Else
                'Shifts elements
                For k As Integer = 3 To 1 Step -1
                    LastFiles(k) = LastFiles(k - 1)
                Next
                LastFiles(0) = mFileName
            End If
            'shows files
            For i = 0 To 3
                ' Labels the items '&1 path' to '&4 path', where the ampersand makes the digit an
                ' access key; the menu needs at least four drop-down items.
                mMenu.DropDownItems(i).Text = "&" & i + 1 & " " & LastFiles(i)
            Next
            'Saves
            Dim p_wxSetting As New wxSettings
            p_wxSetting.SaveRecentFiles()
        End If
    End Sub

    ''' <summary>
    ''' Unpacks an Integer laid out like the RGB function's result, with red in the lowest byte:
    ''' &amp;HFF8040 gives red 64, green 128 and blue 255. A value above &amp;HFFFFFF or below zero
    ''' gives a component outside 0 to 255, which FromArgb rejects with ArgumentException.
    ''' </summary>
    Public Shared Function RGBToColor(ByVal RGBColor As Integer) As Drawing.Color
        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer
        red = RGBColor Mod &H100
        green = (RGBColor Mod &H10000) \ &H100
        blue = RGBColor \ &H10000
        Return Drawing.Color.FromArgb(red, green, blue)
    End Function

    Public Shared Function ColorToRGB(ByVal mColor As Drawing.Color) As Integer
        ' Alpha is dropped. RGB packs R + G*256 + B*65536, the same layout that RGBToColor
        ' unpacks.
        Return RGB(mColor.R, mColor.G, mColor.B)
    End Function


    Public Shared Sub SciEditSetFontsAndStyles(ByVal mSciEdit As SCI_EDIT)
        'CSOUND
        'Default
        For i As Integer = 0 To 32
            mSciEdit.StyleSetFont(i, Preferences.Syntax.DefaultFontName)
            mSciEdit.StyleSetSize(i, Preferences.Syntax.DefaultFontSize)
        Next
        ' Zoom 0 removes any magnification, so the configured size is shown as is.
        mSciEdit.SetZoom(0)
        mSciEdit.SetTabWidth(Preferences.Syntax.DefaultTabSize)

        ' Styles 0, 11, 4 and 32 all take the plain text colours, so those categories look like
        ' ordinary text.
        mSciEdit.StyleSetFore(0, Preferences.Syntax.TextForeColor)
        mSciEdit.StyleSetBack(0, Preferences.Syntax.TextBackColor)
        mSciEdit.StyleSetFore(11, Preferences.Syntax.TextForeColor)
        mSciEdit.StyleSetBack(11, Preferences.Syntax.TextBackColor)

        'Reminders( VBCS_COMMENTBLOCK )
        mSciEdit.StyleSetFore(1, Preferences.Syntax.RemindersForeColor)
        mSciEdit.StyleSetBack(1, Preferences.Syntax.RemindersBackColor)
        mSciEdit.StyleSetBold(1, Preferences.Syntax.RemindersBold)
        mSciEdit.StyleSetItalic(1, Preferences.Syntax.RemindersItalic)

        'Reminders( VBCS_COMMENT )
        mSciEdit.StyleSetFore(2, Preferences.Syntax.RemindersForeColor)
        mSciEdit.StyleSetBack(2, Preferences.Syntax.RemindersBackColor)
        mSciEdit.StyleSetBold(2, Preferences.Syntax.RemindersBold)
        mSciEdit.StyleSetItalic(2, Preferences.Syntax.RemindersItalic)

        'Operators( VBCS_OPERATOR )
        ' Operators get colours only; the bold and italic of styles 0, 4, 10, 11 and 32 are left
        ' as they were.
        mSciEdit.StyleSetFore(4, Preferences.Syntax.TextForeColor)
        mSciEdit.StyleSetBack(4, Preferences.Syntax.TextBackColor)

        'Opcodes( VBCS_OPCODE )
        mSciEdit.StyleSetFore(5, Preferences.Syntax.OpcodesForeColor)
        mSciEdit.StyleSetBack(5, Preferences.Syntax.OpcodesBackColor)
        mSciEdit.StyleSetBold(5, Preferences.Syntax.OpcodesBold)
        mSciEdit.StyleSetItalic(5, Preferences.Syntax.OpcodesItalic)

        'Strings
        mSciEdit.StyleSetFore(6, Preferences.Syntax.StringsForeColor)
        mSciEdit.StyleSetBack(6, Preferences.Syntax.StringsBackColor)
        mSciEdit.StyleSetBold(6, Preferences.Syntax.StringsBold)
        mSciEdit.StyleSetItalic(6, Preferences.Syntax.StringsItalic)

        'Macros
        mSciEdit.StyleSetFore(9, Preferences.Syntax.MacrosForeColor)
        mSciEdit.StyleSetBack(9, Preferences.Syntax.MacrosBackColor)
        mSciEdit.StyleSetBold(9, Preferences.Syntax.MacrosBold)
        mSciEdit.StyleSetItalic(9, Preferences.Syntax.MacrosItalic)

        'Constants (it is an opcode e.g.'$M_PI')
        mSciEdit.StyleSetFore(10, Preferences.Syntax.OpcodesForeColor)
        mSciEdit.StyleSetBack(10, Preferences.Syntax.OpcodesBackColor)

        'Tags
        mSciEdit.StyleSetFore(16, Preferences.Syntax.TagsForeColor)
        mSciEdit.StyleSetBack(16, Preferences.Syntax.TagsBackColor)
        mSciEdit.StyleSetBold(16, Preferences.Syntax.TagsBold)
        mSciEdit.StyleSetItalic(16, Preferences.Syntax.TagsItalic)

        'Instruments
        mSciEdit.StyleSetFore(19, Preferences.Syntax.InstrForeColor)
        mSciEdit.StyleSetBack(19, Preferences.Syntax.InstrBackColor)
        mSciEdit.StyleSetBold(19, Preferences.Syntax.InstrBold)
        mSciEdit.StyleSetItalic(19, Preferences.Syntax.InstrItalic)

        'String
        mSciEdit.StyleSetFore(32, Preferences.Syntax.TextForeColor)
        mSciEdit.StyleSetBack(32, Preferences.Syntax.TextBackColor)

        'Carret
        mSciEdit.SetCaretFore(Preferences.Syntax.TextForeColor)

        'Selection
        mSciEdit.SetSelFore(True, Preferences.Syntax.TextSelectionForeColor)
        mSciEdit.SetSelBack(True, Preferences.Syntax.TextSelectionBackColor)
    End Sub

    ''' <summary>
    ''' Shows a modal box with only an OK button and the error icon; it returns only after the user
    ''' closes it.
    ''' </summary>
    Public Shared Sub wxMessageError(ByVal mErrorMessage As String, ByVal mTitle As String)
        MessageBox.Show(mErrorMessage, mTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Enum CHECK_MODIFY
        mStop = 0
        mContinue = 1
    End Enum

    Structure mDirectory
        Dim CSoundConsole As String
        Dim Winsound As String
        Dim CSoundAV As String
        Dim CSoundAVHelp As String
        Dim CSoundHelp As String
        Dim CSoundHelpHTML As String
        Dim WaveEditor As String
        Dim WorkingDir As String
        Dim SFDIR As String
        Dim SSDIR As String
        Dim SADIR As String
        Dim MFDIR As String
        Dim INCDIR As String
    End Structure

    Structure mGeneral
        Dim CSoundDefaultFlags As String
        Dim MouseWheelScroll As Integer
        Dim ShowUtilitiesMessage As Boolean
        Dim ShowImportOrcScoMessage As Boolean
        Dim WindowState As FormWindowState
        Dim WindowSize As Point
        Dim WindowPosition As Point
        Dim FirstStart As Boolean
        Dim FindWholeWord As Boolean
        Dim FindMatchCase As Boolean
        Dim ReplaceFromCaret As Boolean
        Dim ShowTools As String
    End Structure

    ''' <summary>
    ''' Colours are plain Integers passed straight to the editor style calls in
    ''' SciEditSetFontsAndStyles.
    ''' </summary>
    Structure mSyntax
        Dim DefaultFontName As String
        Dim DefaultFontSize As Integer
        Dim DefaultTabSize As Integer
        Dim TextForeColor As Integer
        Dim TextBackColor As Integer
        Dim TextSelectionForeColor As Integer
        Dim TextSelectionBackColor As Integer

        Dim OpcodesForeColor As Integer
        Dim OpcodesBackColor As Integer
        Dim OpcodesBold As Boolean
        Dim OpcodesItalic As Boolean

        Dim TagsForeColor As Integer
        Dim TagsBackColor As Integer
        Dim TagsBold As Boolean
        Dim TagsItalic As Boolean

        Dim MacrosForeColor As Integer
        Dim MacrosBackColor As Integer
        Dim MacrosBold As Boolean
        Dim MacrosItalic As Boolean

        Dim InstrForeColor As Integer
        Dim InstrBackColor As Integer
        Dim InstrBold As Boolean
        Dim InstrItalic As Boolean

        Dim StringsForeColor As Integer
        Dim StringsBackColor As Integer
        Dim StringsBold As Boolean
        Dim StringsItalic As Boolean

        Dim RemindersForeColor As Integer
        Dim RemindersBackColor As Integer
        Dim RemindersBold As Boolean
        Dim RemindersItalic As Boolean
    End Structure

    Structure mPreferences
        Dim General As mGeneral
        Dim Syntax As mSyntax
        Dim Directory As mDirectory
    End Structure

End Class
