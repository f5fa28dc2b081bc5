Imports FenteTia

''' <summary>
''' Shown by SplashScreen when the licence check fails. Set Registration and ErrorLog before
''' showing it.
''' </summary>
Public Class RegisterApp
    Public Registration As RegPlug
    Public ErrorLog As LogWriter

    Private Sub RegisterBTN_Click(sender As Object, e As EventArgs) Handles RegisterBTN.Click
        Dim Result As String = Registration.GetLicence(UsernameTB.Text, PasswordTB.Text)
        If Result = "True" Then
            My.Settings.LastBoot = DateTime.UtcNow.AddHours(-1)
            My.Settings.Save()
            Application.Restart()
        Else
            StatusLB.Text = Result
        End If
    End Sub

    Private Sub OfflineBTN_Click(sender As Object, e As EventArgs) Handles OfflineBTN.Click
        Dim f As New OfflineActivation With {.Registration = Registration}
        f.ShowDialog(Me)
    End Sub
End Class
