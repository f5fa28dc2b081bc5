' Startup splash form that sets the culture, shows version and licence details, and prepares the
' update folder, then hands off to the next form. Load builds the log writer, runs the licence
' check through RegPlug and stores the result in RegCheck. Load also writes update.ini and
' refreshes the auto-updater copy, then starts Timer1. The tick reads RegCheck to open either the
' registration form or the main form, then closes the splash.
Imports System.IO
Imports System.Globalization
Imports FenteTia

Public Class SplashScreen
    Dim SoftwareName As String = "SelviBex"
    Dim RegCheck As String = ""
    Dim Registration As RegPlug = New RegPlug(SoftwareName)
    Public ErrorLog As LogWriter

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Setting the default thread cultures makes threads created after this point use en-AU
        ' date and number formatting.
        Dim culture As CultureInfo = CultureInfo.GetCultureInfo("en-AU")
        CultureInfo.DefaultThreadCurrentCulture = culture
        CultureInfo.DefaultThreadCurrentUICulture = culture
        Dim StartPath As String = Application.StartupPath
        ' The executable must exist in the startup folder under SoftwareName with a parseable file
        ' version, because this read sits outside any Try.
        Dim FileVersion As Version = Version.Parse(FileVersionInfo.GetVersionInfo(StartPath & "\" & SoftwareName & ".exe").FileVersion)
        VersionLB.Text = "Version: " & FileVersion.ToString

        'Form Licence and Version Info
        If Registration Is Nothing Then
            If ErrorLog Is Nothing Then
                ErrorLog = New LogWriter("PRIRIMEX Race Tracker", Nothing)
            End If
        Else
            ' A log writer assigned to the public ErrorLog before Load is kept; only when none was
            ' given is one built around Registration.
            If ErrorLog Is Nothing Then
                ErrorLog = New LogWriter(Registration._SoftwareName, Registration)
            End If
        End If
        ' Logging is enabled and handed to Registration before CheckLicence runs, so messages from
        ' the check can be logged.
        ErrorLog.EnableLogging(True)

        Registration.ErrorLog = ErrorLog
        ErrorLog.WriteConsoleMessage("Start")

        ' An unusable LastBoot is seeded with one hour before the current UTC time, the same
        ' offset that is saved after a licensed start.
        If Not IsDate(My.Settings.LastBoot) Then
            My.Settings.LastBoot = DateTime.UtcNow.AddHours(-1)
        End If
        Registration.LastStart = My.Settings.LastBoot

        RegCheck = Registration.CheckLicence
        ' "False", "Revoked" or a blank display name each leave the label without a holder name.
        If RegCheck = "False" Or RegCheck = "Revoked" Or Registration._LoadedRegKey.DisplayName = "" Then
            LicencedLabel.Text = "Licenced To: "
        Else
            LicencedLabel.Text = "Licenced To: " & Registration._LoadedRegKey.DisplayName
        End If
        Dim ApplicationTitleS As String
        ' A blank title falls back to the assembly name without its extension.
        If My.Application.Info.Title <> "" Then
            ApplicationTitleS = My.Application.Info.Title
        Else
            ApplicationTitleS = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        ApplicationTitle.Text = ApplicationTitleS
        Copyright.Text = My.Application.Info.Copyright
        CenterForm(Me)
        Dim LocationFolder As String = Registration._FileLocation
        If Not Directory.Exists(LocationFolder) Then
            Directory.CreateDirectory(LocationFolder)
        End If
        If My.Computer.FileSystem.DirectoryExists(LocationFolder) Then
            ' update.ini records the install folder and process name under the Updates section in
            ' the licence file location.
            Dim UpdateIni As INI = New INI(LocationFolder & "\update.ini")
            UpdateIni.WriteString("Updates", "AppDir", StartPath)
            UpdateIni.WriteString("Updates", "Process", Registration._SoftwareName)
        End If

        Try
            If My.Computer.FileSystem.FileExists(StartPath & "\" & "AutoUpdater.exe") Then
                Dim UpdateAutoUpdater As Boolean = False
                If My.Computer.FileSystem.FileExists(LocationFolder & "\AutoUpdater.exe") Then
                    If Version.Parse(FileVersionInfo.GetVersionInfo(StartPath & "\" & "AutoUpdater.exe").FileVersion).ToString <> Version.Parse(FileVersionInfo.GetVersionInfo(LocationFolder & "\" & "AutoUpdater.exe").FileVersion).ToString Then
                        UpdateAutoUpdater = True
                    End If
                Else
                    UpdateAutoUpdater = True
                End If
                If UpdateAutoUpdater Then
                    CommonUses.KillProcess("AutoUpdater")
                    If My.Computer.FileSystem.FileExists(LocationFolder & "\AutoUpdater.exe") Then
                        My.Computer.FileSystem.DeleteFile(LocationFolder & "\AutoUpdater.exe")
                    End If
                    My.Computer.FileSystem.CopyFile(StartPath & "\" & "AutoUpdater.exe", LocationFolder & "\AutoUpdater.exe")
                    If My.Computer.FileSystem.FileExists(LocationFolder & "\Ionic.Utils.Zip.dll") Then
                        My.Computer.FileSystem.DeleteFile(LocationFolder & "\Ionic.Utils.Zip.dll")
                    End If
                    My.Computer.FileSystem.CopyFile(StartPath & "\" & "Ionic.Utils.Zip.dll", LocationFolder & "\Ionic.Utils.Zip.dll")
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try

        ' The splash stays visible 2.5 seconds before the handoff.
        Timer1.Interval = 2500
        Timer1.Start()
    End Sub

    Shared Sub CenterForm(ByVal frm As Form, Optional ByVal parent As Form = Nothing)
        Dim r As Rectangle ' Form Boundry
        If parent IsNot Nothing Then
            r = parent.RectangleToScreen(parent.ClientRectangle) ' Big form
        Else
            ' Integer centring example: a working area at Left 0 and 1920 wide with a 400-wide
            ' form gives x = 760.
            r = System.Windows.Forms.Screen.FromPoint(frm.Location).WorkingArea
        End If
        Dim x As Integer = r.Left + (r.Width - frm.Width) \ 2 ' Center X
        Dim y As Integer = r.Top + (r.Height - frm.Height) \ 2 ' Center Y
        frm.Location = New Point(x, y)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is disabled first so the handoff runs once.
        Timer1.Enabled = False
        Dim f As Form
        Console.WriteLine(RegCheck)
        ' A revoked licence is reported once, then treated as "False" so it routes to RegisterApp.
        If RegCheck = "Revoked" Then
            MsgBox("Your Licence has been revoked. Please contact Lorvono Timing Services for more information.", MsgBoxStyle.Critical, "Licence Revoked")
            RegCheck = "False"
        End If
        If RegCheck = "False" Then
            f = New RegisterApp With {.Registration = Registration, .ErrorLog = ErrorLog}
        Else
            f = New Form1 With {.Registration = Registration, .ErrorLog = ErrorLog}
            ' LastBoot is updated and saved only on a licensed start.
            My.Settings.LastBoot = DateTime.UtcNow.AddHours(-1)
            My.Settings.Save()
        End If
        f.Show()
        Me.Close()
    End Sub

End Class
