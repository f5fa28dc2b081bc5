' Displays an identifier taken from the registration object so the user can request an offline
' licence, then validates a licence file chosen by the user. An accepted file sets LastBoot one
' hour in the past, saves settings and restarts the application. Registration must be assigned
' before the form loads, because Load reads from it.
Imports System.Runtime.InteropServices
Imports System.IO
Imports FenteTia
Imports FenteTia.RegPlug

Public Class OfflineActivation

    Public Registration As FenteTia.RegPlug

    Private Sub OfflineActivation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ActivationKeyTB.Text = Registration.ReturnID()

    End Sub

    Private Sub ActivationKeyTB_TextChanged(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ActivationKeyTB.KeyPress

        ' Marking every keypress as handled stops typed characters from changing the displayed
        ' identifier.
        e.Handled = True

    End Sub

    Private Sub OpenKeyBTN_Click(sender As Object, e As EventArgs) Handles OpenKeyBTN.Click


        OpenFileDialog1.ShowDialog()

        If OpenFileDialog1.FileName <> "Licence.Licence" Then
            Try

                If Registration.LoadOfflineLicenceFile(OpenFileDialog1.FileName) = True Then

                    MsgBox("Licence File Accepted.", , "Activation Successful")

                    My.Settings.LastBoot = DateTime.UtcNow.AddHours(-1)
                    ' Saving must happen before Application.Restart, or the new LastBoot value is
                    ' lost with the process.
                    My.Settings.Save()

                    Application.Restart()

                Else
                    MsgBox("Licence File is Invalid, Please request a new one.", MsgBoxStyle.Critical, "Activation Failed")
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "File could not be read")

            End Try

        End If
    End Sub

    Private Sub CloseBTN_Click(sender As Object, e As EventArgs) Handles CloseBTN.Click
        Me.Close()
    End Sub

End Class
