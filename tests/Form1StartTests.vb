Imports FenteTia

<Collection("Application data folder")>
Public Class Form1StartTests
    Implements IDisposable
    ''' <summary>
    ''' Each test opens its own Form1 against this fresh folder and registration; Dispose closes the
    ''' forms before deleting the folder.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Registration As RegPlug = OwnAppData.NewRegistration()

    Public Sub Dispose() Implements IDisposable.Dispose
        FormDriver.CloseAll()
        Directory.Delete(AppData, True)
    End Sub

    <Fact>
    Public Sub OpensOnAFreshMachineWithSettingsFileAndClassImages()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' The first start writes AppSettings.dat. NeedsUpdate is false for the version it was
        ' saved with and true for another.
        Dim Saved As SelviBexSettings = Objects.LoadObject(OwnAppData.DataFile(Registration, "AppSettings.dat"))
        Assert.Equal("1.0.0.0", Saved.Version)
        Assert.False(Saved.NeedsUpdate("1.0.0.0"))
        Assert.True(Saved.NeedsUpdate("1.1.0.0"))
        ' The class images are copied into CarIcons on that first start.
        Assert.True(File.Exists(OwnAppData.DataFile(Registration, "CarIcons", "GT.png")))
        Assert.Equal("X2 Server is Disconnected", Main.X2Status.Text)
    End Sub

    <Fact>
    Public Sub AnOutdatedSettingsFileIsRebuilt()
        ' A settings file from an older version that still holds a server IP.
        Dim Old As New SelviBexSettings With {.Version = "0.9.0.0", .ServerIP = "127.0.0.1", .TrackList = New List(Of Maps)}
        Directory.CreateDirectory(OwnAppData.DataFile(Registration))
        Objects.SaveObject(OwnAppData.DataFile(Registration, "AppSettings.dat"), Old)
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' The rebuilt file does not keep the outdated ServerIP, so the field opens empty.
        Assert.Equal("", Main.X2ServerIP.Text)
        Assert.Equal("1.0.0.0", Objects.LoadObject(OwnAppData.DataFile(Registration, "AppSettings.dat")).Version)
    End Sub

    <Fact>
    Public Sub SettingsDialogAppliesAndKeepsItsValuesAcrossARestart()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        FormDriver.OnOpen(Of OtherSettings)(Sub(Dialog)
                                                 ' Cells 1, 2 and 3 of a row hold its auto flag,
                                                 ' brightness and timeout, as the Saved.AutoFlag,
                                                 ' Brightness and Timeouts indexes show; values are
                                                 ' given as Byte to match.
                                                 Dialog.FlagGrid.Rows(1).Cells(1).Value = True
                                                 Dialog.FlagGrid.Rows(1).Cells(2).Value = CByte(5)
                                                 Dialog.FlagGrid.Rows(7).Cells(3).Value = CByte(30)
                                                 Dialog.X2UpdateFreqNUD.Value = 20
                                                 Dialog.WhiteLapsNUD.Value = 3
                                                 Dialog.OrbitsIPTB.Text = "127.0.0.1"
                                                 Dialog.OrbitsKeepConnectedCB.Checked = True
                                                 Dialog.SaveBTN.PerformClick()
                                             End Sub)
        Main.SettingsToolStripMenuItem.PerformClick()
        Assert.Null(FormDriver.Failure)
        Dim Saved As SelviBexSettings = Objects.LoadObject(OwnAppData.DataFile(Registration, "AppSettings.dat"))
        Assert.True(Saved.AutoFlag(1))
        Assert.Equal(CByte(5), Saved.Brightness(1))
        Assert.Equal(CByte(30), Saved.Timeouts(7))
        Assert.Equal(20, Saved.X2UpdateFreq)
        Assert.Equal(3, Saved.WhiteLaps)
        Assert.True(Saved.OrbitsKeepConnected)
        ' The first window is closed, so the second one can only get its values from the saved
        ' file.
        Main.Close()

        Dim Shown As Object() = Nothing
        ' Registered before the restart, so it reads the dialog as the restarted window fills it.
        FormDriver.OnOpen(Of OtherSettings)(Sub(Dialog) Shown = {Dialog.FlagGrid.Rows(1).Cells(1).Value, Dialog.FlagGrid.Rows(1).Cells(2).Value, Dialog.FlagGrid.Rows(7).Cells(3).Value, Dialog.X2UpdateFreqNUD.Value, Dialog.WhiteLapsNUD.Value, Dialog.OrbitsKeepConnectedCB.Checked})
        Dim Restarted As Form1 = X2Jobs.OpenMain(Registration)
        Restarted.SettingsToolStripMenuItem.PerformClick()
        ' Keep connected started Orbits at load; stop it so it dials no later test's feed.
        Restarted.OrbitsMaster.Connect("0.0.0.0")
        Assert.Null(FormDriver.Failure)
        ' NumericUpDown values are Decimal, hence 20D and 3D.
        Assert.Equal(New Object() {True, CByte(5), CByte(30), 20D, 3D, True}, Shown)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesRunsTheUpdaterTheSplashInstalled()
        ' Showing and closing the splash puts the updater in place for the menu item to run.
        Dim Splash As New SplashScreen()
        Splash.Show()
        Splash.Close()
        X2Jobs.OpenMain(Registration).CheckForUpdatesToolStripMenuItem.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() File.Exists(OwnAppData.DataFile(Registration, "AutoUpdater.log")), 10))
        Assert.Contains("Process=SelviBex", File.ReadAllText(OwnAppData.DataFile(Registration, "AutoUpdater.log")))
    End Sub

    <Fact>
    Public Sub OpenClassImagesFolderShowsTheCarIconsInTheShell()
        Dim Shell As String = Path.Combine(AppData, "shell")
        Directory.CreateDirectory(Shell)
        Dim Explorer As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/explorer/explorer.exe"))
        ' A shell script named explorer.exe that runs the explorer program under stubs with the
        ' same arguments and writes its output to listed.txt.
        File.WriteAllText(Path.Combine(Shell, "explorer.exe"), "#!/bin/sh" & vbLf & """" & Explorer & """ ""$@"" > """ & Shell & "/listed.txt""" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(Shell, "explorer.exe")).WaitForExit()
        Dim OldPath As String = Environment.GetEnvironmentVariable("PATH")
        ' Prepended, so a launch of explorer.exe by name finds this script first.
        Environment.SetEnvironmentVariable("PATH", Shell & ":" & OldPath)
        Try
            X2Jobs.OpenMain(Registration).OpenClassImagesFolderToolStripMenuItem.PerformClick()
            ' GT.png in the listing shows that the folder opened was the class images folder.
            Assert.True(FormDriver.WaitFor(Function() File.Exists(Path.Combine(Shell, "listed.txt")) AndAlso File.ReadAllText(Path.Combine(Shell, "listed.txt")).Contains("GT.png"), 10))
        Finally
            ' PATH is process-wide, so it is restored even when the assertion fails.
            Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Sub
    <Fact>
    Public Sub SystemInfoShowsTheLoadedLicence()
        ' Set before Form1 opens, so the dialog shows this key.
        Registration._LoadedRegKey = New RegPlug.RegistrationKey With {.Licenced = "01/02/2026", .Expiry = "15/03/2026", .DisplayName = "Test Holder"}
        Dim Shown As String() = Nothing
        FormDriver.OnOpen(Of SystemInfo)(Sub(Dialog) Shown = {Dialog.UsernameLB.Text, Dialog.SerialLB.Text, Dialog.ActDateLB.Text, Dialog.ExpDateLB.Text})
        X2Jobs.OpenMain(Registration).SystemInfoBTN.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' The labels are compared with RegPlug's own formatted values, not with the raw key
        ' strings.
        Assert.Equal({"Test Holder", Registration.ReturnID(), Registration.LicencedDate(), Registration.ExpiryDate()}, Shown)
    End Sub
End Class
