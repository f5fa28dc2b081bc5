<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfflineActivation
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
        Me.ActivationKeyTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenKeyBTN = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CloseBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ActivationKeyTB
        '
        Me.ActivationKeyTB.Location = New System.Drawing.Point(113, 38)
        Me.ActivationKeyTB.Name = "ActivationKeyTB"
        Me.ActivationKeyTB.Size = New System.Drawing.Size(313, 20)
        Me.ActivationKeyTB.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Activation Key"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(462, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Please email support@timingvendor.example with your account details and a" & _
    "ctivation key."
        '
        'OpenKeyBTN
        '
        Me.OpenKeyBTN.Location = New System.Drawing.Point(12, 76)
        Me.OpenKeyBTN.Name = "OpenKeyBTN"
        Me.OpenKeyBTN.Size = New System.Drawing.Size(111, 28)
        Me.OpenKeyBTN.TabIndex = 3
        Me.OpenKeyBTN.Text = "Open Key"
        Me.OpenKeyBTN.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "Licence"
        Me.OpenFileDialog1.FileName = "Licence.Licence"
        Me.OpenFileDialog1.Filter = """Licence File (*.Licence)""|*.Licence"
        Me.OpenFileDialog1.InitialDirectory = "%Userprofile%/Desktop/"
        Me.OpenFileDialog1.Title = "Open Licence File"
        '
        'CloseBTN
        '
        Me.CloseBTN.Location = New System.Drawing.Point(352, 76)
        Me.CloseBTN.Margin = New System.Windows.Forms.Padding(4)
        Me.CloseBTN.Name = "CloseBTN"
        Me.CloseBTN.Size = New System.Drawing.Size(111, 28)
        Me.CloseBTN.TabIndex = 7
        Me.CloseBTN.Text = "Close"
        Me.CloseBTN.UseVisualStyleBackColor = True
        '
        'OfflineActivation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 114)
        Me.Controls.Add(Me.CloseBTN)
        Me.Controls.Add(Me.OpenKeyBTN)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ActivationKeyTB)
        Me.Name = "OfflineActivation"
        Me.Text = "OfflineActivation"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ActivationKeyTB As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenKeyBTN As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CloseBTN As System.Windows.Forms.Button
End Class
