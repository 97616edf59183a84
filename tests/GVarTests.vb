''' <summary>
''' Editor styles, recent files, toolbar, colours, the error box, version and title.
''' </summary>
Public Class GVarTests

    <Fact>
    Public Sub SciEditSetFontsAndStylesStylesTheScintillaWindow()
        ' Every colour gets its own number from 1 to 16, so any value read back shows which
        ' setting reached which style.
        gVar.Preferences.Syntax = New gVar.mSyntax With {
            .DefaultFontName = "Courier New", .DefaultFontSize = 11, .DefaultTabSize = 4,
            .TextForeColor = 1, .TextBackColor = 2, .TextSelectionForeColor = 3, .TextSelectionBackColor = 4,
            .OpcodesForeColor = 5, .OpcodesBackColor = 6, .OpcodesBold = True,
            .TagsForeColor = 7, .TagsBackColor = 8, .TagsBold = True, .TagsItalic = True,
            .MacrosForeColor = 9, .MacrosBackColor = 10, .InstrForeColor = 11, .InstrBackColor = 12,
            .StringsForeColor = 13, .StringsBackColor = 14, .StringsItalic = True,
            .RemindersForeColor = 15, .RemindersBackColor = 16, .RemindersItalic = True}
        ' Reading editor.Handle on the next line creates the handle, which runs OnHandleCreated
        ' and makes the Scintilla child.
        Dim editor As New SCI_EDIT With {.Width = 300, .Height = 200}
        Dim sci As Integer = GetWindows(editor.Handle)(0)
        ' The zoom is set to 3 before styling, so the zoom of 0 read back at the end shows that
        ' SciEditSetFontsAndStyles resets it.
        SendMessage(sci, 2373, 3, 0)
        gVar.SciEditSetFontsAndStyles(editor)

        ' The same font and size are expected on every style from 0 through 32, not only on the
        ' styles that get colours.
        For style As Integer = 0 To 32
            Dim font As New System.Text.StringBuilder(64)
            ' The 64-character buffer receives the font name of the style, and the message on the
            ' next line returns its size.
            SendMessageSTR(New IntPtr(sci), 2486, style, font)
            Assert.Equal("Courier New", font.ToString())
            Assert.Equal(11, SendMessage(sci, 2485, style, 0))
        Next
        ' Style, fore, back, bold, italic, as read back with SCI_STYLEGETFORE to SCI_STYLEGETITALIC.
        For Each expected In {(0, 1, 2, 0, 0), (1, 15, 16, 0, 1), (2, 15, 16, 0, 1), (4, 1, 2, 0, 0), (5, 5, 6, 1, 0),
                              (6, 13, 14, 0, 1), (9, 9, 10, 0, 0), (10, 5, 6, 0, 0), (11, 1, 2, 0, 0), (16, 7, 8, 1, 1),
                              (19, 11, 12, 0, 0), (32, 1, 2, 0, 0)}
            ' The tuples are compared whole, so a failure shows the style together with all four
            ' values. For example, style 5 expects 5, 6 and bold from the Opcodes settings, style
            ' 10 has the same colours without bold, and style 16 gets the Tags colours with bold
            ' and italic.
            Assert.Equal(expected, (expected.Item1, SendMessage(sci, 2481, expected.Item1, 0), SendMessage(sci, 2482, expected.Item1, 0),
                                    SendMessage(sci, 2483, expected.Item1, 0), SendMessage(sci, 2484, expected.Item1, 0)))
        Next
        ' Tab width, caret colour, zoom, and the opaque selection colours of SCI_GETELEMENTCOLOUR.
        Assert.Equal({4, 1, 0, &HFF000003, &HFF000004}, {SendMessage(sci, 2121, 0, 0), SendMessage(sci, 2138, 0, 0),
                     SendMessage(sci, 2374, 0, 0), SendMessage(sci, 2753, 10, 0), SendMessage(sci, 2753, 11, 0)})
    End Sub

    <Fact>
    Public Sub InsertRecentFilesPutsThePathFirstAndSavesTheList()
        ' The four empty items stand for the four slots whose text InsertRecentFiles rewrites.
        Dim menu As New ToolStripMenuItem("Recent files")
        For i As Integer = 1 To 4
            menu.DropDownItems.Add("")
        Next
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim A As String = Path.Combine(folder, "A.csd"), B As String = Path.Combine(folder, "B.csd")
        Dim C As String = Path.Combine(folder, "C.csd"), D As String = Path.Combine(folder, "D.csd")
        Dim E As String = Path.Combine(folder, "E.csd")
        For Each name As String In {A, B, C, D, E}
            File.WriteAllText(name, "")
        Next
        ' Each insert goes to the front, so inserting D, C, B and A in turn leaves A, B, C, D.
        For Each name As String In {D, C, B, A}
            gVar.InsertRecentFiles(menu, name)
        Next
        ' C is already in the list, so it moves to the front without appearing twice: A, B, C, D
        ' becomes C, A, B, D.
        gVar.InsertRecentFiles(menu, C)
        Assert.Equal({C, A, B, D}, gVar.LastFiles.Take(4))

        ' With four entries already present, E goes first and D drops off the end, giving E, C, A,
        ' B; the missing path inserted next changes nothing.
        gVar.InsertRecentFiles(menu, E)
        gVar.InsertRecentFiles(menu, Path.Combine(folder, "missing.csd"))
        Assert.Equal({E, C, A, B}, gVar.LastFiles.Take(4))
        ' Each menu item shows an ampersand, its slot number, a space and the path.
        Assert.Equal({"&1 " & E, "&2 " & C, "&3 " & A, "&4 " & B}, menu.DropDownItems.Cast(Of ToolStripItem).Select(Function(item) item.Text))
        Assert.Equal({E, C, A, B}, File.ReadAllLines(Path.Combine(Application.UserAppDataPath, "RecentFiles.txt")))
    End Sub

    <Fact>
    Public Sub ToolbarEnableChangesOnlyTheListedButtons()
        Dim bar As New ToolBar()
        For i As Integer = 0 To 3
            bar.Buttons.Add(CStr(i))
        Next
        ' Only buttons 1 and 3 are changed; buttons 0 and 2 keep their enabled state.
        gVar.ToolbarEnable(bar, {1, 3}, False)
        Assert.Equal({True, False, True, False}, bar.Buttons.Cast(Of ToolBarButton).Select(Function(button) button.Enabled))
        ' Enabling button 3 alone leaves button 1 disabled.
        gVar.ToolbarEnable(bar, {3}, True)
        Assert.Equal({True, False, True, True}, bar.Buttons.Cast(Of ToolBarButton).Select(Function(button) button.Enabled))
    End Sub

    <Fact>
    Public Sub ColoursConvertBothWays()
        ' The lowest byte is red: &HFF8040 gives R = &H40 = 64, G = &H80 = 128 and B = &HFF = 255.
        ' ColorToRGB packs them back into the same number.
        Dim colour As Drawing.Color = gVar.RGBToColor(&HFF8040)
        Assert.Equal({64, 128, 255}, {CInt(colour.R), CInt(colour.G), CInt(colour.B)})
        Assert.Equal(&HFF8040, gVar.ColorToRGB(colour))
    End Sub

    <Fact>
    Public Sub WxMessageErrorShowsAnErrorBoxWithOk()
        Dim box As Form = Nothing
        ' wxMessageError blocks until its box is closed, so a timer on the same thread closes
        ' every open form after 100 ms and keeps the last one it saw.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each shown As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       box = shown
                                       shown.Close()
                                   Next
                               End Sub
        timer.Start()
        gVar.wxMessageError("The file could not be saved", "Save")
        timer.Stop()
        ' Mono's message box keeps its text, icon kind and buttons in these fields.
        Dim field = Function(ByVal mName As String) box.GetType().GetField(mName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
        ' The caption comes from the second argument, and the message text from the first.
        Assert.Equal("Save", box.Text)
        Assert.Equal("The file could not be saved", field("msgbox_text"))
        Assert.Equal("Error", field("alert_type").ToString())
        Assert.Equal(MessageBoxButtons.OK, field("msgbox_buttons"))
    End Sub

    <Fact>
    Public Sub TitleHoldsTheVersionWithoutRevision()
        ' My.Application.Info reads the program's assembly, or the library's where there is none.
        Dim version As Version = If([Assembly].GetEntryAssembly(), GetType(gVar).Assembly).GetName().Version
        ' Only Major.Minor.Build is expected; the revision number is dropped.
        Assert.Equal(version.Major & "." & version.Minor & "." & version.Build, gVar.WINXOUND_VERSION)
        ' TITLE ends in " - " so that a file name can be appended to it, as the example program
        ' does.
        Assert.Equal("WinXound.Net " & gVar.WINXOUND_VERSION & " - ", gVar.TITLE)
    End Sub
End Class
