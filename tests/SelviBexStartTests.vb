Imports FenteTia

''' <summary>
''' Shares the RegPlugTests collection, because both change XDG_CONFIG_HOME and the culture through
''' OwnAppData.Use.
''' </summary>
<Collection("Application data folder")>
Public Class SelviBexStartTests
    Implements IDisposable
    Private ReadOnly AppData As String = OwnAppData.Use()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Forms the test opened are closed before the folder is deleted.
        FormDriver.CloseAll()
        Directory.Delete(AppData, True)
    End Sub

    <Fact>
    Public Sub SplashShowsTheProgramAndLeadsToRegistrationWithoutALicence()
        ' LastBoot is cleared so the final assertion can see the splash set it to a date.
        Global.SelviBex.My.MySettings.Default.LastBoot = ""
        Dim Splash As New SplashScreen()
        Splash.Show()
        Assert.Equal("Version: 1.0.0.0", Splash.VersionLB.Text)
        Assert.Equal("SelviBex", Splash.ApplicationTitle.Text)
        Assert.Equal("Licenced To: ", Splash.LicencedLabel.Text)
        ' This registration is made only to locate the folder the splash used, which is derived
        ' from the software name.
        Dim Registration As RegPlug = OwnAppData.NewRegistration()
        Assert.Contains("Process=SelviBex", File.ReadAllText(OwnAppData.DataFile(Registration, "update.ini")))
        Assert.True(File.Exists(OwnAppData.DataFile(Registration, "AutoUpdater.exe")))

        ' With no licence, the splash is expected to open RegisterApp and dispose itself, without
        ' ever opening Form1.
        Assert.True(FormDriver.WaitFor(Function() FormDriver.OpenForm(Of RegisterApp)() IsNot Nothing))
        Assert.True(Splash.IsDisposed)
        Assert.Null(FormDriver.OpenForm(Of Form1)())
        Assert.True(IsDate(Global.SelviBex.My.MySettings.Default.LastBoot))
    End Sub

    <Fact>
    Public Sub OnlineRegistrationRefusesBlankFieldsAndReportsThatNoServerAnswers()
        Dim Registration As RegPlug = OwnAppData.NewRegistration()
        ' The form is given the registration and log directly, in place of the splash.
        Dim Register As New RegisterApp With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}
        Register.Show()
        ' Only the username is filled in, so the first click reports blank fields. Adding a
        ' password then reaches the unreachable-server message.
        Register.UsernameTB.Text = "racer"
        Register.RegisterBTN.PerformClick()
        Assert.Equal("Username and/or Password cannot be blank", Register.StatusLB.Text)

        Register.PasswordTB.Text = "pit"
        Register.RegisterBTN.PerformClick()
        Assert.Contains("error code Cobalt", Register.StatusLB.Text)
        Assert.Equal("False", Registration.CheckLicence())
    End Sub

    <Fact>
    Public Sub OfflineActivationShowsThisMachinesID()
        Dim Registration As RegPlug = OwnAppData.NewRegistration()
        Dim Register As New RegisterApp With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}
        Register.Show()
        Dim Shown As String = Nothing
        ' The handler runs when the dialog opens and captures the ID it shows. Checking Failure
        ' makes an exception in the handler fail the test.
        FormDriver.OnOpen(Of OfflineActivation)(Sub(Dialog) Shown = Dialog.ActivationKeyTB.Text)
        Register.OfflineBTN.PerformClick()
        Assert.Null(FormDriver.Failure)
        Assert.Equal(Registration.ReturnID(), Shown)
        Assert.NotEqual("", Shown)
    End Sub
End Class
