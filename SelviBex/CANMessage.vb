' A dialog that checks each field of a CAN message and hands the parsed values to
' X2Master.InsertCANMessage. The caller must set X2Master before Send is pressed. If the caller
' sets TransponderNo before the form loads, it fills the transponder box.
Imports System.Text.RegularExpressions
Imports MelroRia.PRIRIMEXDisplay

Public Class CANMessage
    Public X2Master As FenteTia.X2Connection
    Public TransponderNo As String

    Private Sub SendBTN_Click(sender As Object, e As EventArgs) Handles SendBTN.Click
        'Validates Input and sends CAN Message
        If Not Regex.IsMatch(TransponderTB.Text, "^[0-9 ]+$") OrElse Not UInt32.TryParse(TransponderTB.Text, Nothing) Then
            MsgBox("Transponder Number contains invalid characters.")
            Exit Sub
        End If

        If Not (RTRCB.Text = "No" Or RTRCB.Text = "Yes") Then
            MsgBox("RTR contains invalid characters.")
            Exit Sub
        End If

        'Aggrigate data from Data boxs

        Dim transDataBytes() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

        ' Each box is read as base-16, so "1A" becomes 26. An empty box or a value above FF
        ' throws, and the message is not sent.
        Try
            Dim hexdata1 As Byte = Convert.ToByte(DataTB1.Text, 16)
            Dim hexdata2 As Byte = Convert.ToByte(DataTB2.Text, 16)
            Dim hexdata3 As Byte = Convert.ToByte(DataTB3.Text, 16)
            Dim hexdata4 As Byte = Convert.ToByte(DataTB4.Text, 16)
            Dim hexdata5 As Byte = Convert.ToByte(DataTB5.Text, 16)
            Dim hexdata6 As Byte = Convert.ToByte(DataTB6.Text, 16)
            Dim hexdata7 As Byte = Convert.ToByte(DataTB7.Text, 16)
            Dim hexdata8 As Byte = Convert.ToByte(DataTB8.Text, 16)

            ' The message always carries exactly eight bytes, in box order.
            transDataBytes = {hexdata1, hexdata2, hexdata3, hexdata4, hexdata5, hexdata6, hexdata7, hexdata8}
        Catch ex As Exception
            MsgBox("Hex Data is invalid!")
            Exit Sub
        End Try

        Dim TransponderRTR As Boolean = False

        If RTRCB.Text = "Yes" Then
            TransponderRTR = True
        End If

        Dim HexID As UInt16 = 0

        ' The ID is read as base-16, like the data boxes: "1F0" is 496; above FFFF is rejected.
        If Not UInt16.TryParse(HexIDTB.Text, Globalization.NumberStyles.HexNumber, Nothing, HexID) Then
            MsgBox("Hex ID is Invalid")
            Exit Sub
        End If

        ' The timeout is decimal, from 0 to 65535. The CUShort call below depends on this check
        ' having passed.
        If Not UInt16.TryParse(TimeoutCB.Text, Nothing) Then
            MsgBox("Timeout is Invalid")
            Exit Sub
        End If

        ' The conversions here reuse texts that were validated above.
        X2Master.InsertCANMessage(CUInt(TransponderTB.Text), TransponderRTR, HexID, transDataBytes, CUShort(TimeoutCB.Text))
    End Sub


    Private Sub CloseBTN_Click(sender As Object, e As EventArgs) Handles CloseBTN.Click
        Me.Close()
    End Sub


    Private Sub CANMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If TransponderNo IsNot Nothing Then
            TransponderTB.Text = TransponderNo
        End If
        RTRCB.SelectedIndex = 0
        ' The last timeout in the list is the default.
        TimeoutCB.SelectedIndex = (TimeoutCB.Items.Count - 1)

        Display_CenterForm(Me, Nothing)
    End Sub
End Class
