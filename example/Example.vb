''' <summary>
''' The library's caller in short, as the editor's window uses it: styles the editor, puts the
''' files named on the command line in the recent-files menu and reports those that are missing.
''' </summary>
Module Example

    Sub Main(ByVal mArgs() As String)
        gVar.Preferences.Syntax = New gVar.mSyntax With {
            .DefaultFontName = "Courier New", .DefaultFontSize = 10, .DefaultTabSize = 4,
            .TextForeColor = &H0, .TextBackColor = &HFFFFFF,
            .TextSelectionForeColor = &HFFFFFF, .TextSelectionBackColor = &H800000,
            .OpcodesForeColor = &HFF0000, .OpcodesBackColor = &HFFFFFF, .OpcodesBold = True,
            .StringsForeColor = &H8000, .StringsBackColor = &HFFFFFF,
            .RemindersForeColor = &H808080, .RemindersBackColor = &HFFFFFF, .RemindersItalic = True}

        Dim recentFiles As New ToolStripMenuItem("Recent files")
        For i As Integer = 1 To 4
            recentFiles.DropDownItems.Add("&" & i)
        Next
        Dim fileMenu As New ToolStripMenuItem("&File")
        fileMenu.DropDownItems.Add(recentFiles)
        Dim menu As New MenuStrip()
        menu.Items.Add(fileMenu)

        Dim toolBar As New ToolBar()
        For Each name As String In {"New", "Open", "Save", "Compile"}
            toolBar.Buttons.Add(name)
        Next

        Dim editor As New SCI_EDIT With {.Dock = DockStyle.Fill}
        AddHandler editor.HandleCreated, Sub() gVar.SciEditSetFontsAndStyles(editor)

        ' The editor is added first, so it fills what the toolbar and menu leave.
        Dim window As New Form With {.Width = 640, .Height = 480, .MainMenuStrip = menu}
        window.Controls.Add(editor)
        window.Controls.Add(toolBar)
        window.Controls.Add(menu)

        Dim shownFile As String = ""
        For Each fileName As String In mArgs
            If System.IO.File.Exists(fileName) Then
                gVar.InsertRecentFiles(recentFiles, fileName)
                shownFile = fileName
            Else
                gVar.wxMessageError("File not found: " & fileName, "Open")
            End If
        Next
        window.Text = gVar.TITLE & shownFile
        If mArgs.Length = 0 Then gVar.ToolbarEnable(toolBar, {2}, False)

        Application.Run(window)
    End Sub
End Module
