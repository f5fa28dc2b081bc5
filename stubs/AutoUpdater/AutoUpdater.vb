' Stand-in for AutoUpdater.exe, the separate updater program that SplashScreen copies into the
' program's data folder and that Check for Updates starts. It fetches no update: it reads the
' update.ini that SplashScreen writes beside it and reports what it read.
Module AutoUpdater
    Function Main() As Integer
        Dim IniFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "update.ini")
        If Not File.Exists(IniFile) Then
            Console.WriteLine("AutoUpdater: no update.ini at " & IniFile)
            Return 1
        End If
        For Each Line As String In File.ReadAllLines(IniFile)
            If Line.Contains("=") Then Console.WriteLine("AutoUpdater: " & Line)
        Next
        Console.WriteLine("AutoUpdater: no update server here; nothing to update")
        Return 0
    End Function
End Module
