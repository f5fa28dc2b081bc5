Imports FenteTia

''' <summary>
''' Edits the flag, X2 and Orbits settings. Set X2Master, OrbitsMaster and AppSettings before
''' showing it. Rows follow the order of X2Connection's tables: Purple, Green, Yellow,
''' DoubleYellow, Red, White, Finish, Blue.
''' </summary>
Public Class OtherSettings
    Public X2Master As X2Connection
    Public OrbitsMaster As OrbitsConnection
    Public AppSettings As SelviBexSettings

    ''' <summary>
    ''' Reading AutoFlag, Brightness and Timeouts at indexes 0 to 7 needs each of those arrays to
    ''' hold at least eight entries, one per name.
    ''' </summary>
    Private Sub OtherSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Names As String() = {"Purple", "Green", "Yellow", "DoubleYellow", "Red", "White", "Finish", "Blue"}
        For A As Integer = 0 To 7
            ' The cells are name, auto flag, brightness and timeout. SaveBTN_Click reads columns 1
            ' to 3 back by position, so the grid's column order must match this order.
            FlagGrid.Rows.Add(Names(A), AppSettings.AutoFlag(A), AppSettings.Brightness(A), AppSettings.Timeouts(A))
        Next
        ' A NumericUpDown throws ArgumentOutOfRangeException for a value outside its Minimum and
        ' Maximum, so the stored values must fit the control ranges.
        X2UpdateFreqNUD.Value = AppSettings.X2UpdateFreq
        WhiteLapsNUD.Value = AppSettings.WhiteLaps
        FullCourseCB.Checked = AppSettings.FullCourse
        OrbitsIPTB.Text = AppSettings.OrbitsIP
        OrbitsKeepConnectedCB.Checked = AppSettings.OrbitsKeepConnected
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        For A As Integer = 0 To 7
            ' Cell values are Objects and are converted implicitly to each array's element type,
            ' so a cell that cannot be converted throws here.
            AppSettings.AutoFlag(A) = FlagGrid.Rows(A).Cells(1).Value
            AppSettings.Brightness(A) = FlagGrid.Rows(A).Cells(2).Value
            AppSettings.Timeouts(A) = FlagGrid.Rows(A).Cells(3).Value
        Next
        AppSettings.X2UpdateFreq = X2UpdateFreqNUD.Value
        AppSettings.WhiteLaps = WhiteLapsNUD.Value
        AppSettings.FullCourse = FullCourseCB.Checked
        AppSettings.OrbitsIP = OrbitsIPTB.Text
        AppSettings.OrbitsKeepConnected = OrbitsKeepConnectedCB.Checked
        ' X2Master only receives the settings after all of them are copied into AppSettings.
        ' SetSingleCar gets the inverse of FullCourse.
        X2Master.SetBrightness(AppSettings.Brightness)
        X2Master.SetTimeouts(AppSettings.Timeouts)
        X2Master.SetEnabled(AppSettings.AutoFlag)
        X2Master.SetRefreshRate(AppSettings.X2UpdateFreq)
        X2Master.SetSingleCar(Not AppSettings.FullCourse, AppSettings.WhiteLaps)
        OrbitsMaster.KeepConnectionAlive(AppSettings.OrbitsKeepConnected)
        AppSettings.SaveMe()
        ' On a form shown with ShowDialog, this closes it and returns OK. Closing any other way
        ' leaves AppSettings as it was.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub OrbitsConnectBTN_Click(sender As Object, e As EventArgs) Handles OrbitsConnectBTN.Click
        Try
            ' Uses the text box value rather than the saved OrbitsIP, so an address can be tried
            ' before saving. A failure only shows its message.
            OrbitsMaster.Connect(OrbitsIPTB.Text)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub
End Class
