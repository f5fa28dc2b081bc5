Imports System.IO

''' <summary>
''' The program's log. While logging is enabled each entry is one line (time, type, number,
''' message) appended to name.log in the registration's folder and written to the console.
''' </summary>
Public Class LogWriter
    Private ReadOnly _LogFile As String
    ''' <summary>
    ''' False until EnableLogging(True) is called, so Write discards entries by default, while
    ''' WriteConsoleMessage prints regardless.
    ''' </summary>
    Private _Enabled As Boolean = False
    ''' <summary>
    ''' Serializes the console and file writes, so entries from several threads never interleave
    ''' within the log.
    ''' </summary>
    Private ReadOnly _Lock As New Object

    Public Sub New(Name As String, Registration As RegPlug)
        ' Without a registration the folder is under the user's application data, so Name "Main"
        ' gives FenteTia\Main\Main.log there.
        Dim Folder As String = If(Registration Is Nothing, Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\FenteTia\" & Name, Registration._FileLocation)
        _LogFile = Path.Combine(Folder, Name & ".log")
    End Sub

    Public Sub EnableLogging(Enable As Boolean)
        _Enabled = Enable
    End Sub

    Public Sub WriteConsoleMessage(Message As String)
        Console.WriteLine(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Message)
    End Sub

    ''' <summary>
    ''' Entries written through this method always carry number 0.
    ''' </summary>
    Public Sub WriteEx(Ex As Exception, Optional Type As EventLogEntryType = EventLogEntryType.Error)
        Write(Type, 0, Ex.Message)
    End Sub

    Public Sub WriteExWithLine(Ex As Exception, Type As EventLogEntryType, Number As Integer)
        Write(Type, Number, Ex.Message)
    End Sub

    Public Sub WriteInfomationOnly(Message As String, Number As Integer)
        Write(EventLogEntryType.Information, Number, Message)
    End Sub

    Private Sub Write(Type As EventLogEntryType, Number As Integer, Message As String)
        If Not _Enabled Then Return
        ' Fields are tab-separated, and the type is written by its enum name, such as Error.
        Dim Line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & Type.ToString & vbTab & Number & vbTab & Message
        SyncLock _Lock
            Console.WriteLine(Line)
            ' The folder is created on every write, so the log still works if the folder was
            ' missing or deleted.
            Directory.CreateDirectory(Path.GetDirectoryName(_LogFile))
            File.AppendAllText(_LogFile, Line & Environment.NewLine)
        End SyncLock
    End Sub
End Class
