''' <summary>
''' The editor's settings files; here only the recent-files list.
''' </summary>
Public Class wxSettings

    ''' <summary>
    ''' Writes gVar.LastFiles 0 to 3, one a line and an empty slot as an empty line, to
    ''' RecentFiles.txt in Application.UserAppDataPath.
    ''' </summary>
    Public Sub SaveRecentFiles()
        System.IO.File.WriteAllLines(System.IO.Path.Combine(Application.UserAppDataPath, "RecentFiles.txt"), gVar.LastFiles.Take(4))
    End Sub
End Class
