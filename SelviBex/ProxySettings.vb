''' <summary>
''' Edits the proxy settings stored in My.Settings and reports through DialogResult whether any of
''' them changed. Field initialisers snapshot the stored values when the form is created, and Load
''' copies the stored values into the controls. Apply validates the input, saves it and compares the
''' result against the snapshot before closing.
''' </summary>
Public Class ProxySettings

    ''' <summary>
    ''' These snapshots are read only by Apply, to detect whether anything changed.
    ''' </summary>
    Private PEnabled As Boolean = My.Settings.ProxyEnabled
    Private PServer As String = My.Settings.ProxyServer
    Private PPort As Integer = My.Settings.ProxyPort

    Private Sub EnableProxy_CheckedChanged(sender As Object, e As EventArgs) Handles EnableProxy.CheckedChanged

        ProxyServer.Enabled = EnableProxy.Checked
        ProxyPortNumber.Enabled = EnableProxy.Checked

    End Sub

    Private Sub ProxyApply_Click(sender As Object, e As EventArgs) Handles ProxyApply.Click

        If EnableProxy.Checked = False Then

            My.Settings.ProxyServer = ""
            My.Settings.ProxyPort = 0

        Else

            ' A blank server or a zero port shows a message and returns without saving or closing,
            ' so the form stays open for correction.
            If ProxyServer.Text = "" Or ProxyPortNumber.Value = 0 Then

                MsgBox("You need to enter a valid Proxy server and/or Port Number")

                Return

            Else

                My.Settings.ProxyServer = ProxyServer.Text
                My.Settings.ProxyPort = ProxyPortNumber.Value

            End If

        End If

        My.Settings.ProxyEnabled = EnableProxy.Checked
        My.Settings.Save()

        ' For example, turning on a proxy that was off gives OK, while pressing Apply with nothing
        ' changed gives No.
        If PEnabled <> My.Settings.ProxyEnabled Or PServer <> My.Settings.ProxyServer Or PPort <> My.Settings.ProxyPort Then
            DialogResult = Windows.Forms.DialogResult.OK
        Else
            DialogResult = Windows.Forms.DialogResult.No
        End If


        Me.Close()

    End Sub

    Private Sub ProxySettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        EnableProxy.Checked = My.Settings.ProxyEnabled
        ProxyServer.Text = My.Settings.ProxyServer
        ProxyPortNumber.Value = My.Settings.ProxyPort

    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
