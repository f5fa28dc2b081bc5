<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendSingleFlag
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SendSingleFlag))
        Me.GreenFlagBTN = New System.Windows.Forms.Button()
        Me.WhiteFlagBTN = New System.Windows.Forms.Button()
        Me.PurpleFlagBTN = New System.Windows.Forms.Button()
        Me.CheckFlagBTN = New System.Windows.Forms.Button()
        Me.YellowFlagBTN = New System.Windows.Forms.Button()
        Me.RedFlagBTN = New System.Windows.Forms.Button()
        Me.BlueFlagBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GreenFlagBTN
        '
        Me.GreenFlagBTN.BackgroundImage = My.Resources.Resources.greenflag
        Me.GreenFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.GreenFlagBTN.Location = New System.Drawing.Point(124, 12)
        Me.GreenFlagBTN.Name = "GreenFlagBTN"
        Me.GreenFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.GreenFlagBTN.TabIndex = 11
        Me.GreenFlagBTN.TabStop = False
        Me.GreenFlagBTN.UseVisualStyleBackColor = True
        '
        'WhiteFlagBTN
        '
        Me.WhiteFlagBTN.BackgroundImage = My.Resources.Resources.whiteflag
        Me.WhiteFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WhiteFlagBTN.Location = New System.Drawing.Point(292, 12)
        Me.WhiteFlagBTN.Name = "WhiteFlagBTN"
        Me.WhiteFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.WhiteFlagBTN.TabIndex = 9
        Me.WhiteFlagBTN.TabStop = False
        Me.WhiteFlagBTN.UseVisualStyleBackColor = True
        '
        'PurpleFlagBTN
        '
        Me.PurpleFlagBTN.BackgroundImage = My.Resources.Resources.purpleflag
        Me.PurpleFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.PurpleFlagBTN.Location = New System.Drawing.Point(68, 12)
        Me.PurpleFlagBTN.Name = "PurpleFlagBTN"
        Me.PurpleFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.PurpleFlagBTN.TabIndex = 10
        Me.PurpleFlagBTN.TabStop = False
        Me.PurpleFlagBTN.UseVisualStyleBackColor = True
        '
        'CheckFlagBTN
        '
        Me.CheckFlagBTN.BackgroundImage = My.Resources.Resources.checkered
        Me.CheckFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.CheckFlagBTN.Location = New System.Drawing.Point(348, 12)
        Me.CheckFlagBTN.Name = "CheckFlagBTN"
        Me.CheckFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.CheckFlagBTN.TabIndex = 7
        Me.CheckFlagBTN.TabStop = False
        Me.CheckFlagBTN.UseVisualStyleBackColor = True
        '
        'YellowFlagBTN
        '
        Me.YellowFlagBTN.BackgroundImage = My.Resources.Resources.yellowflag
        Me.YellowFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.YellowFlagBTN.Location = New System.Drawing.Point(180, 12)
        Me.YellowFlagBTN.Name = "YellowFlagBTN"
        Me.YellowFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.YellowFlagBTN.TabIndex = 8
        Me.YellowFlagBTN.TabStop = False
        Me.YellowFlagBTN.UseVisualStyleBackColor = True
        '
        'RedFlagBTN
        '
        Me.RedFlagBTN.BackgroundImage = My.Resources.Resources.redflag
        Me.RedFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RedFlagBTN.Location = New System.Drawing.Point(236, 12)
        Me.RedFlagBTN.Name = "RedFlagBTN"
        Me.RedFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.RedFlagBTN.TabIndex = 6
        Me.RedFlagBTN.TabStop = False
        Me.RedFlagBTN.UseVisualStyleBackColor = True
        '
        'BlueFlagBTN
        '
        Me.BlueFlagBTN.BackgroundImage = My.Resources.Resources.blueflag
        Me.BlueFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.BlueFlagBTN.Location = New System.Drawing.Point(12, 12)
        Me.BlueFlagBTN.Name = "BlueFlagBTN"
        Me.BlueFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.BlueFlagBTN.TabIndex = 12
        Me.BlueFlagBTN.TabStop = False
        Me.BlueFlagBTN.UseVisualStyleBackColor = True
        '
        'SendSingleFlag
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 73)
        Me.Controls.Add(Me.BlueFlagBTN)
        Me.Controls.Add(Me.WhiteFlagBTN)
        Me.Controls.Add(Me.CheckFlagBTN)
        Me.Controls.Add(Me.GreenFlagBTN)
        Me.Controls.Add(Me.PurpleFlagBTN)
        Me.Controls.Add(Me.RedFlagBTN)
        Me.Controls.Add(Me.YellowFlagBTN)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SendSingleFlag"
        Me.Text = "SendSingleFlag"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GreenFlagBTN As System.Windows.Forms.Button
    Friend WithEvents WhiteFlagBTN As System.Windows.Forms.Button
    Friend WithEvents PurpleFlagBTN As System.Windows.Forms.Button
    Friend WithEvents CheckFlagBTN As System.Windows.Forms.Button
    Friend WithEvents YellowFlagBTN As System.Windows.Forms.Button
    Friend WithEvents RedFlagBTN As System.Windows.Forms.Button
    Friend WithEvents BlueFlagBTN As System.Windows.Forms.Button
End Class
