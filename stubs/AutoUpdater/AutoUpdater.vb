' Stand-in for AutoUpdater.exe, the separate updater program that SplashScreen copies into the
' program's data folder and that Check for Updates starts. It fetches no update: it reads the
' update.ini that SplashScreen writes beside it and reports what it read, on the console and in
' AutoUpdater.log beside it.
Module AutoUpdater
    Function Main() As Integer
        ' Started by a path with backslashes under Mono, its folder is read from its own location.
        Dim Folder As String = Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\", Path.DirectorySeparatorChar))
        Dim IniFile As String = Path.Combine(Folder, "update.ini")
        Dim Report As New List(Of String)
        If File.Exists(IniFile) Then
            Report.AddRange(File.ReadAllLines(IniFile).Where(Function(Line) Line.Contains("=")))
            Report.Add("no update server here; nothing to update")
        Else
            Report.Add("no update.ini at " & IniFile)
        End If
        For Each Line As String In Report
            Console.WriteLine("AutoUpdater: " & Line)
        Next
        File.WriteAllLines(Path.Combine(Folder, "AutoUpdater.log"), Report)
        Return If(File.Exists(IniFile), 0, 1)
    End Function
End Module
