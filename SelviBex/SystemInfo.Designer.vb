<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemInfo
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SerialLB = New System.Windows.Forms.Label()
        Me.UsernameLB = New System.Windows.Forms.Label()
        Me.ActDateLB = New System.Windows.Forms.Label()
        Me.ExpDateLB = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Serial"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Licenced to"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Activation Date"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Expiry"
        '
        'SerialLB
        '
        Me.SerialLB.AutoSize = True
        Me.SerialLB.Location = New System.Drawing.Point(98, 29)
        Me.SerialLB.Name = "SerialLB"
        Me.SerialLB.Size = New System.Drawing.Size(76, 13)
        Me.SerialLB.TabIndex = 8
        Me.SerialLB.Text = "Serial_Number"
        '
        'UsernameLB
        '
        Me.UsernameLB.AutoSize = True
        Me.UsernameLB.Location = New System.Drawing.Point(98, 9)
        Me.UsernameLB.Name = "UsernameLB"
        Me.UsernameLB.Size = New System.Drawing.Size(75, 13)
        Me.UsernameLB.TabIndex = 9
        Me.UsernameLB.Text = "Display_Name"
        '
        'ActDateLB
        '
        Me.ActDateLB.AutoSize = True
        Me.ActDateLB.Location = New System.Drawing.Point(98, 49)
        Me.ActDateLB.Name = "ActDateLB"
        Me.ActDateLB.Size = New System.Drawing.Size(83, 13)
        Me.ActDateLB.TabIndex = 10
        Me.ActDateLB.Text = "Activation_Date"
        '
        'ExpDateLB
        '
        Me.ExpDateLB.AutoSize = True
        Me.ExpDateLB.Location = New System.Drawing.Point(98, 69)
        Me.ExpDateLB.Name = "ExpDateLB"
        Me.ExpDateLB.Size = New System.Drawing.Size(64, 13)
        Me.ExpDateLB.TabIndex = 11
        Me.ExpDateLB.Text = "Expiry_Date"
        '
        'SystemInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 421)
        Me.Controls.Add(Me.SerialLB)
        Me.Controls.Add(Me.UsernameLB)
        Me.Controls.Add(Me.ActDateLB)
        Me.Controls.Add(Me.ExpDateLB)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Name = "SystemInfo"
        Me.Text = "SystemInfo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SerialLB As System.Windows.Forms.Label
    Friend WithEvents UsernameLB As System.Windows.Forms.Label
    Friend WithEvents ActDateLB As System.Windows.Forms.Label
    Friend WithEvents ExpDateLB As System.Windows.Forms.Label
End Class
