Imports System.Globalization
Imports System.Threading
Imports FenteTia
Imports MelroRia

''' <summary>
''' Helpers shared by the test classes in the "Application data folder" collection. Those classes
''' change process-wide settings, so they must not run in parallel.
''' </summary>
Friend Module OwnAppData
    ' Points the application-data folder at a fresh temporary folder (Mono reads XDG_CONFIG_HOME),
    ' so no run touches the user's, and runs the program's en-AU culture.
    Function Use() As String
        Application.DoEvents() ' opens the display first, as X2ConnectionTests does
        ' A GUID in the folder name gives each test instance its own folder.
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "SelviBexTests-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        ' Environment variables are process-wide, which is why every class that calls Use shares
        ' one collection.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        ' With en-AU culture, day-first date strings such as "15/03/2026" parse as day, month,
        ' year.
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-AU")
        Return Folder
    End Function

    ' A registration joined to its log as SplashScreen joins them.
    Function NewRegistration() As RegPlug
        Dim Registration As New RegPlug("SelviBex")
        ' The log takes its name from the registration, and the two are joined to each other
        ' before the registration is returned.
        Dim ErrorLog As New LogWriter(Registration._SoftwareName, Registration)
        ErrorLog.EnableLogging(True)
        Registration.ErrorLog = ErrorLog
        Return Registration
    End Function

    ' A file in the registration's folder, which the program names with backslashes.
    Function DataFile(Registration As RegPlug, ParamArray Names As String()) As String
        ' Backslashes become forward slashes so Path.Combine builds a usable path on this runtime,
        ' and the given names are then appended.
        Return Path.Combine({Registration._FileLocation.Replace("\", "/")}.Concat(Names).ToArray())
    End Function

    Function LogText(Registration As RegPlug) As String
        Dim LogFile As String = Path.Combine(Registration._FileLocation, "SelviBex.log")
        ' An empty string is returned when no log exists yet, so DoesNotContain still has text to
        ' check.
        Return If(File.Exists(LogFile), File.ReadAllText(LogFile), "")
    End Function
End Module

<Collection("Application data folder")>
Public Class RegPlugTests
    Implements IDisposable
    ''' <summary>
    ''' The field initializer runs for each test instance, giving each test a fresh folder that
    ''' Dispose deletes.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(AppData, True)
    End Sub

    <Fact>
    Public Sub NewRegistrationWithoutLicenceFileChecksFalse()
        Dim Registration As RegPlug = NewRegistration()
        ' The expected location is the temp folder joined with backslashes.
        Assert.Equal(AppData & "\FenteTia\SelviBex", Registration._FileLocation)
        ' Two separate instances must return the same ID.
        Assert.Equal(New RegPlug("SelviBex").ReturnID(), Registration.ReturnID())
        ' With no licence file saved, CheckLicence returns the string "False", not a Boolean.
        Assert.Equal("False", Registration.CheckLicence())
    End Sub

    <Fact>
    Public Sub GetLicenceRefusesBlankFieldsAndReportsUnreachableServers()
        Dim Registration As RegPlug = NewRegistration()
        ' A blank password is refused before any request is made. With both fields filled and no
        ' server answering, the error-code message comes back.
        Assert.Equal("Username and/or Password cannot be blank", Registration.GetLicence("user", ""))
        Assert.Equal("Please Contact FenteTia at support@licensing.example and mention error code Cobalt", Registration.GetLicence("user", "password"))
    End Sub

    <Fact>
    Public Sub LicenceFileWithThisMachinesKeyIsRefusedByTheKeyStandIn()
        Dim Registration As RegPlug = NewRegistration()
        Dim Key As String = Registration.ReturnID()
        ' Eight fields, each encrypted with this ID as the alteration and written one per line.
        Dim Fields As String() = {"Tester", Key, "SelviBex", "ABCD-EFGH-IJKL", "01/02/2026", "0", "01/02/2026", "Test Holder"}
        Dim Offline As String = Path.Combine(AppData, "offline.PRIRIMEXLicence")
        File.WriteAllLines(Offline, Fields.Select(Function(f) Encryption.Encrypt(f, Key)))
        ' The saved-licence path is built with backslashes, the same form as _FileLocation.
        Dim Saved As String = Registration._FileLocation & "\" & Key & ".PRIRIMEXLicence"

        ' A refused load returns False and must not copy the file to the saved location.
        Assert.False(Registration.LoadOfflineLicenceFile(Offline))
        Assert.False(File.Exists(Saved))
        Assert.False(Registration.ReadOfflineLicenceFile(Offline, Key))
        ' The file is copied by hand to where a saved licence would be, so CheckLicence reads and
        ' refuses that file itself.
        Directory.CreateDirectory(Registration._FileLocation)
        File.Copy(Offline, Saved)
        Assert.Equal("False", Registration.CheckLicence())
        ' Refused by the key check, not lost to an error on the way.
        Assert.DoesNotContain(vbTab & "Error" & vbTab, LogText(Registration))
    End Sub

    <Fact>
    Public Sub LoadedKeyGivesExpiryAndLicenceDates()
        Dim Registration As RegPlug = NewRegistration()
        ' The licensed and expiry dates differ, which makes the licence temporary. Both are parsed
        ' day-first.
        Registration._LoadedRegKey = New RegPlug.RegistrationKey With {.Licenced = "01/02/2026", .Expiry = "15/03/2026", .DisplayName = "Test Holder"}
        Assert.True(Registration.IsTemporaryLicence())
        Assert.Equal("Licence will expire on: " & New Date(2026, 3, 15).ToShortDateString, Registration.GetExpiry())
        Assert.Equal(New Date(2026, 3, 15).ToShortDateString, Registration.ExpiryDate())
        Assert.Equal(New Date(2026, 2, 1).ToShortDateString, Registration.LicencedDate())
        Assert.Equal("Test Holder", Registration.DisplayName())

        ' When the expiry equals the licensed date, the licence counts as full, and DeleteIfTemp
        ' returns False.
        Registration._LoadedRegKey.Expiry = "01/02/2026"
        Assert.False(Registration.IsTemporaryLicence())
        Assert.Equal("Fully Licenced.", Registration.GetExpiry())
        Assert.Equal("Fully Licenced.", Registration.ExpiryDate())
        Assert.False(Registration.DeleteIfTemp())
    End Sub

    <Fact>
    Public Sub DeleteLicenceRemovesTheSavedFile()
        Dim Registration As RegPlug = NewRegistration()
        Dim Saved As String = Registration._FileLocation & "\" & Registration.ReturnID() & ".PRIRIMEXLicence"
        ' Before any saved file exists, DeleteLicence reports that. After any content is written
        ' to the saved path, it removes the file.
        Assert.Equal("Licence does not exist", Registration.DeleteLicence())
        Directory.CreateDirectory(Registration._FileLocation)
        File.WriteAllText(Saved, "licence")
        Assert.Equal("Licence Removed", Registration.DeleteLicence())
        Assert.False(File.Exists(Saved))
    End Sub

    <Fact>
    Public Sub SoftwareListAndCompetitorStartValues()
        Dim List As New SoftwareList
        Assert.Contains("SelviBex", List.GetSoftware())
        ' The test expects 20 display types and 14 AUX types.
        Assert.Equal(20, List.GetDisplayTypes().Length)
        Assert.Equal(14, List.GetDisplayAUXTypes().Length)
        Assert.Equal({"Mains", "Lipo", "12V", "24V"}, List.GetDisplayBatteryTypes())
        Assert.Equal("1.2.0", List.GetMinDisplayVersion())
        Dim Competitor As New PRIRIMEXCompetitor
        Assert.Null(Competitor.GUID)
        ' A new competitor starts with a GUID of Nothing and MainTransponder at UInteger.MaxValue.
        Assert.Equal(UInteger.MaxValue, Competitor.MainTransponder)
    End Sub
End Class
