<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProxySettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProxySettings))
        Me.ProxyApply = New System.Windows.Forms.Button()
        Me.EnableProxy = New System.Windows.Forms.CheckBox()
        Me.ProxyPortNumber = New System.Windows.Forms.NumericUpDown()
        Me.ProxyServer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.ProxyPortNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProxyApply
        '
        Me.ProxyApply.Location = New System.Drawing.Point(12, 78)
        Me.ProxyApply.Name = "ProxyApply"
        Me.ProxyApply.Size = New System.Drawing.Size(211, 23)
        Me.ProxyApply.TabIndex = 61
        Me.ProxyApply.Text = "Save and Close"
        Me.ProxyApply.UseVisualStyleBackColor = True
        '
        'EnableProxy
        '
        Me.EnableProxy.AutoSize = True
        Me.EnableProxy.Location = New System.Drawing.Point(12, 12)
        Me.EnableProxy.Name = "EnableProxy"
        Me.EnableProxy.Size = New System.Drawing.Size(88, 17)
        Me.EnableProxy.TabIndex = 62
        Me.EnableProxy.Text = "Enable Proxy"
        Me.EnableProxy.UseVisualStyleBackColor = True
        '
        'ProxyPortNumber
        '
        Me.ProxyPortNumber.Enabled = False
        Me.ProxyPortNumber.Location = New System.Drawing.Point(160, 52)
        Me.ProxyPortNumber.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.ProxyPortNumber.Name = "ProxyPortNumber"
        Me.ProxyPortNumber.Size = New System.Drawing.Size(63, 20)
        Me.ProxyPortNumber.TabIndex = 60
        '
        'ProxyServer
        '
        Me.ProxyServer.Enabled = False
        Me.ProxyServer.Location = New System.Drawing.Point(12, 52)
        Me.ProxyServer.Name = "ProxyServer"
        Me.ProxyServer.Size = New System.Drawing.Size(142, 20)
        Me.ProxyServer.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 63
        Me.Label1.Text = "Server"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(157, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Port"
        '
        'ProxySettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(232, 111)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ProxyApply)
        Me.Controls.Add(Me.EnableProxy)
        Me.Controls.Add(Me.ProxyPortNumber)
        Me.Controls.Add(Me.ProxyServer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ProxySettings"
        Me.Text = "ProxySettings"
        CType(Me.ProxyPortNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProxyApply As System.Windows.Forms.Button
    Friend WithEvents EnableProxy As System.Windows.Forms.CheckBox
    Friend WithEvents ProxyPortNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents ProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
