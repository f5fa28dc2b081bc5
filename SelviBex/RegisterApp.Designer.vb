<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegisterApp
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
        Me.UsernameTB = New System.Windows.Forms.TextBox()
        Me.PasswordTB = New System.Windows.Forms.TextBox()
        Me.RegisterBTN = New System.Windows.Forms.Button()
        Me.OfflineBTN = New System.Windows.Forms.Button()
        Me.StatusLB = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Username"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Password"
        '
        'UsernameTB
        '
        Me.UsernameTB.Location = New System.Drawing.Point(90, 12)
        Me.UsernameTB.Name = "UsernameTB"
        Me.UsernameTB.Size = New System.Drawing.Size(250, 20)
        Me.UsernameTB.TabIndex = 1
        '
        'PasswordTB
        '
        Me.PasswordTB.Location = New System.Drawing.Point(90, 38)
        Me.PasswordTB.Name = "PasswordTB"
        Me.PasswordTB.Size = New System.Drawing.Size(250, 20)
        Me.PasswordTB.TabIndex = 3
        Me.PasswordTB.UseSystemPasswordChar = True
        '
        'RegisterBTN
        '
        Me.RegisterBTN.Location = New System.Drawing.Point(90, 66)
        Me.RegisterBTN.Name = "RegisterBTN"
        Me.RegisterBTN.Size = New System.Drawing.Size(120, 23)
        Me.RegisterBTN.TabIndex = 4
        Me.RegisterBTN.Text = "Register"
        Me.RegisterBTN.UseVisualStyleBackColor = True
        '
        'OfflineBTN
        '
        Me.OfflineBTN.Location = New System.Drawing.Point(220, 66)
        Me.OfflineBTN.Name = "OfflineBTN"
        Me.OfflineBTN.Size = New System.Drawing.Size(120, 23)
        Me.OfflineBTN.TabIndex = 5
        Me.OfflineBTN.Text = "Offline Activation"
        Me.OfflineBTN.UseVisualStyleBackColor = True
        '
        'StatusLB
        '
        Me.StatusLB.Location = New System.Drawing.Point(12, 98)
        Me.StatusLB.Name = "StatusLB"
        Me.StatusLB.Size = New System.Drawing.Size(330, 40)
        Me.StatusLB.TabIndex = 6
        '
        'RegisterApp
        '
        Me.AcceptButton = Me.RegisterBTN
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(354, 146)
        Me.Controls.Add(Me.StatusLB)
        Me.Controls.Add(Me.OfflineBTN)
        Me.Controls.Add(Me.RegisterBTN)
        Me.Controls.Add(Me.PasswordTB)
        Me.Controls.Add(Me.UsernameTB)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "RegisterApp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Register SelviBex"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents UsernameTB As System.Windows.Forms.TextBox
    Friend WithEvents PasswordTB As System.Windows.Forms.TextBox
    Friend WithEvents RegisterBTN As System.Windows.Forms.Button
    Friend WithEvents OfflineBTN As System.Windows.Forms.Button
    Friend WithEvents StatusLB As System.Windows.Forms.Label
End Class
