<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CANMessage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CANMessage))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TransponderTB = New System.Windows.Forms.TextBox()
        Me.HexIDTB = New System.Windows.Forms.TextBox()
        Me.RTRCB = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.DataTB1 = New System.Windows.Forms.TextBox()
        Me.DataTB2 = New System.Windows.Forms.TextBox()
        Me.DataTB4 = New System.Windows.Forms.TextBox()
        Me.DataTB3 = New System.Windows.Forms.TextBox()
        Me.DataTB8 = New System.Windows.Forms.TextBox()
        Me.DataTB7 = New System.Windows.Forms.TextBox()
        Me.DataTB6 = New System.Windows.Forms.TextBox()
        Me.DataTB5 = New System.Windows.Forms.TextBox()
        Me.TimeoutCB = New System.Windows.Forms.ComboBox()
        Me.SendBTN = New System.Windows.Forms.Button()
        Me.CloseBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Transponder:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "RTR:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 125)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Timeout:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Data:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "ID:"
        '
        'TransponderTB
        '
        Me.TransponderTB.Location = New System.Drawing.Point(88, 15)
        Me.TransponderTB.MaxLength = 10
        Me.TransponderTB.Name = "TransponderTB"
        Me.TransponderTB.Size = New System.Drawing.Size(100, 20)
        Me.TransponderTB.TabIndex = 5
        '
        'HexIDTB
        '
        Me.HexIDTB.Location = New System.Drawing.Point(88, 68)
        Me.HexIDTB.Name = "HexIDTB"
        Me.HexIDTB.Size = New System.Drawing.Size(100, 20)
        Me.HexIDTB.TabIndex = 6
        '
        'RTRCB
        '
        Me.RTRCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RTRCB.FormattingEnabled = True
        Me.RTRCB.Items.AddRange(New Object() {"No", "Yes"})
        Me.RTRCB.Location = New System.Drawing.Point(88, 41)
        Me.RTRCB.Name = "RTRCB"
        Me.RTRCB.Size = New System.Drawing.Size(100, 21)
        Me.RTRCB.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(194, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Hex"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(344, 102)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Hex"
        '
        'DataTB1
        '
        Me.DataTB1.Location = New System.Drawing.Point(88, 99)
        Me.DataTB1.Name = "DataTB1"
        Me.DataTB1.Size = New System.Drawing.Size(26, 20)
        Me.DataTB1.TabIndex = 10
        Me.DataTB1.Text = "00"
        '
        'DataTB2
        '
        Me.DataTB2.Location = New System.Drawing.Point(120, 99)
        Me.DataTB2.Name = "DataTB2"
        Me.DataTB2.Size = New System.Drawing.Size(26, 20)
        Me.DataTB2.TabIndex = 11
        Me.DataTB2.Text = "00"
        '
        'DataTB4
        '
        Me.DataTB4.Location = New System.Drawing.Point(184, 99)
        Me.DataTB4.Name = "DataTB4"
        Me.DataTB4.Size = New System.Drawing.Size(26, 20)
        Me.DataTB4.TabIndex = 13
        Me.DataTB4.Text = "00"
        '
        'DataTB3
        '
        Me.DataTB3.Location = New System.Drawing.Point(152, 99)
        Me.DataTB3.Name = "DataTB3"
        Me.DataTB3.Size = New System.Drawing.Size(26, 20)
        Me.DataTB3.TabIndex = 12
        Me.DataTB3.Text = "00"
        '
        'DataTB8
        '
        Me.DataTB8.Location = New System.Drawing.Point(312, 99)
        Me.DataTB8.Name = "DataTB8"
        Me.DataTB8.Size = New System.Drawing.Size(26, 20)
        Me.DataTB8.TabIndex = 17
        Me.DataTB8.Text = "00"
        '
        'DataTB7
        '
        Me.DataTB7.Location = New System.Drawing.Point(280, 99)
        Me.DataTB7.Name = "DataTB7"
        Me.DataTB7.Size = New System.Drawing.Size(26, 20)
        Me.DataTB7.TabIndex = 16
        Me.DataTB7.Text = "00"
        '
        'DataTB6
        '
        Me.DataTB6.Location = New System.Drawing.Point(248, 99)
        Me.DataTB6.Name = "DataTB6"
        Me.DataTB6.Size = New System.Drawing.Size(26, 20)
        Me.DataTB6.TabIndex = 15
        Me.DataTB6.Text = "00"
        '
        'DataTB5
        '
        Me.DataTB5.Location = New System.Drawing.Point(216, 99)
        Me.DataTB5.Name = "DataTB5"
        Me.DataTB5.Size = New System.Drawing.Size(26, 20)
        Me.DataTB5.TabIndex = 14
        Me.DataTB5.Text = "00"
        '
        'TimeoutCB
        '
        Me.TimeoutCB.FormattingEnabled = True
        Me.TimeoutCB.Items.AddRange(New Object() {"1", "2", "5", "10", "20", "30", "40", "50", "60", "120"})
        Me.TimeoutCB.Location = New System.Drawing.Point(88, 125)
        Me.TimeoutCB.Name = "TimeoutCB"
        Me.TimeoutCB.Size = New System.Drawing.Size(100, 21)
        Me.TimeoutCB.TabIndex = 18
        '
        'SendBTN
        '
        Me.SendBTN.Location = New System.Drawing.Point(197, 125)
        Me.SendBTN.Name = "SendBTN"
        Me.SendBTN.Size = New System.Drawing.Size(75, 23)
        Me.SendBTN.TabIndex = 19
        Me.SendBTN.Text = "Send"
        Me.SendBTN.UseVisualStyleBackColor = True
        '
        'CloseBTN
        '
        Me.CloseBTN.Location = New System.Drawing.Point(278, 125)
        Me.CloseBTN.Name = "CloseBTN"
        Me.CloseBTN.Size = New System.Drawing.Size(75, 23)
        Me.CloseBTN.TabIndex = 20
        Me.CloseBTN.Text = "Close"
        Me.CloseBTN.UseVisualStyleBackColor = True
        '
        'CANMessage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 158)
        Me.Controls.Add(Me.CloseBTN)
        Me.Controls.Add(Me.SendBTN)
        Me.Controls.Add(Me.TimeoutCB)
        Me.Controls.Add(Me.DataTB8)
        Me.Controls.Add(Me.DataTB7)
        Me.Controls.Add(Me.DataTB6)
        Me.Controls.Add(Me.DataTB5)
        Me.Controls.Add(Me.DataTB4)
        Me.Controls.Add(Me.DataTB3)
        Me.Controls.Add(Me.DataTB2)
        Me.Controls.Add(Me.DataTB1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.RTRCB)
        Me.Controls.Add(Me.HexIDTB)
        Me.Controls.Add(Me.TransponderTB)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CANMessage"
        Me.Text = "CANMessage"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents TransponderTB As TextBox
    Friend WithEvents HexIDTB As TextBox
    Friend WithEvents RTRCB As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents DataTB1 As TextBox
    Friend WithEvents DataTB2 As TextBox
    Friend WithEvents DataTB4 As TextBox
    Friend WithEvents DataTB3 As TextBox
    Friend WithEvents DataTB8 As TextBox
    Friend WithEvents DataTB7 As TextBox
    Friend WithEvents DataTB6 As TextBox
    Friend WithEvents DataTB5 As TextBox
    Friend WithEvents TimeoutCB As ComboBox
    Friend WithEvents SendBTN As Button
    Friend WithEvents CloseBTN As Button
End Class
