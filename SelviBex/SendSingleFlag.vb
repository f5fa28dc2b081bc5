' Lets the user send one flag to a single transponder through an X2Connection. The caller sets
' X2Master and TransponderNo before showing the form; every button passes its own Flag value and
' the stored number to SendAFlag, then closes the form.
Imports FenteTia
Imports MylapsSDK.OnboardFeed
Public Class SendSingleFlag
    ''' <summary>
    ''' Set by the caller before the form loads; all the buttons send through it.
    ''' </summary>
    Public X2Master As X2Connection
    Public TransponderNo As String

    Private Sub SendSingleFlag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If either field was not set, the form closes instead of allowing a send.
        If X2Master Is Nothing Or TransponderNo Is Nothing Then
            Me.Close()
        End If
        PRIRIMEXDisplay.Display_CenterForm(Me, Nothing)
    End Sub

    Private Sub BlueFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlueFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.BlueFlag)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The purple button maps to EndOfSession rather than to a colour-named flag.
    ''' </summary>
    Private Sub PurpleFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurpleFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.EndOfSession)
        Me.Close()
    End Sub

    Private Sub GreenFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GreenFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.GreenFlag)
        Me.Close()
    End Sub

    Private Sub YellowFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YellowFlagBTN.Click
        ' Yellow maps only to the sector 1 value.
        X2Master.SendAFlag(TransponderNo, Flag.YellowSector1)
        Me.Close()
    End Sub

    Private Sub RedFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.RedFlag)
        Me.Close()
    End Sub

    Private Sub WhiteFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WhiteFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.WhiteSlower)
        Me.Close()
    End Sub

    Private Sub CheckFlagBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckFlagBTN.Click
        X2Master.SendAFlag(TransponderNo, Flag.Checkered)
        Me.Close()
    End Sub
End Class
