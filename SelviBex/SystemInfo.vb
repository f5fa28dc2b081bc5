''' <summary>
''' Shows the account details a caller assigns to its four public fields, copying them into labels
''' when the form loads.
''' </summary>
Public Class SystemInfo
    Public Username As String
    Public Key As String
    Public ActivationDate As String
    Public ExpiryDate As String

    Private Sub SystemInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UsernameLB.Text = Username
        SerialLB.Text = Key
        ActDateLB.Text = ActivationDate
        ExpDateLB.Text = ExpiryDate
    End Sub
End Class
