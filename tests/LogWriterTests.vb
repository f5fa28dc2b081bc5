Imports FenteTia

''' <summary>
''' Sharing this collection with the other test classes that call OwnAppData makes xUnit run them
''' one after another rather than in parallel.
''' </summary>
<Collection("Application data folder")>
Public Class LogWriterTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder from
    ''' OwnAppData.Use(), and Dispose deletes that folder recursively.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(AppData, True)
    End Sub

    <Fact>
    Public Sub LogLinesGoToTheRegistrationsFolderWhileEnabled()
        Dim Registration As RegPlug = NewRegistration()
        Registration.CheckLicence()
        Dim X2LogErrors As Action(Of Exception, EventLogEntryType) = AddressOf Registration.ErrorLog.WriteEx
        X2LogErrors.Invoke(New Exception("Feed lost"), EventLogEntryType.Warning)
        Registration.ErrorLog.EnableLogging(False)
        ' Logging was switched off on the line before, so this entry must not appear and the file
        ' holds exactly two lines.
        Registration.ErrorLog.WriteEx(New Exception("Not logged"))

        Dim Lines As String() = LogText(Registration).Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, Lines.Length)
        ' Each line ends with a tab-separated entry type, a number and a message. The first comes
        ' from CheckLicence; the warning written through the delegate carries 0.
        Assert.EndsWith(vbTab & "Information" & vbTab & "999" & vbTab & "No licence File Exists", Lines(0))
        Assert.EndsWith(vbTab & "Warning" & vbTab & "0" & vbTab & "Feed lost", Lines(1))
    End Sub

    <Fact>
    Public Sub IniWriteStringAddsOrReplacesTheKeyInItsSection()
        Dim IniFile As String = Path.Combine(AppData, "update.ini")
        Dim Ini As New INI(IniFile)
        Ini.WriteString("Other", "AppDir", "keep")
        Ini.WriteString("Updates", "AppDir", "old")
        Ini.WriteString("Other", "Process", "SelviBex")
        Ini.WriteString("Updates", "AppDir", "new")
        ' Writing a key that exists replaces its value in place. A new key goes to the end of its
        ' own section, so Process lands in [Other] ahead of [Updates].
        Assert.Equal({"[Other]", "AppDir=keep", "Process=SelviBex", "[Updates]", "AppDir=new"}, File.ReadAllLines(IniFile))
    End Sub
End Class
