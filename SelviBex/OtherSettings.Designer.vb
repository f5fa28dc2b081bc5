<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OtherSettings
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
        Me.FlagGrid = New System.Windows.Forms.DataGridView()
        Me.FlagColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EnabledColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BrightnessColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimeoutColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.X2UpdateFreqNUD = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WhiteLapsNUD = New System.Windows.Forms.NumericUpDown()
        Me.FullCourseCB = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OrbitsIPTB = New System.Windows.Forms.TextBox()
        Me.OrbitsKeepConnectedCB = New System.Windows.Forms.CheckBox()
        Me.OrbitsConnectBTN = New System.Windows.Forms.Button()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        CType(Me.FlagGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X2UpdateFreqNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WhiteLapsNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlagGrid
        '
        Me.FlagGrid.AllowUserToAddRows = False
        Me.FlagGrid.AllowUserToDeleteRows = False
        Me.FlagGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FlagColumn, Me.EnabledColumn, Me.BrightnessColumn, Me.TimeoutColumn})
        Me.FlagGrid.Location = New System.Drawing.Point(12, 12)
        Me.FlagGrid.Name = "FlagGrid"
        Me.FlagGrid.RowHeadersVisible = False
        Me.FlagGrid.Size = New System.Drawing.Size(360, 220)
        Me.FlagGrid.TabIndex = 0
        '
        'FlagColumn
        '
        Me.FlagColumn.HeaderText = "Flag"
        Me.FlagColumn.Name = "FlagColumn"
        Me.FlagColumn.ReadOnly = True
        '
        'EnabledColumn
        '
        Me.EnabledColumn.HeaderText = "Enabled"
        Me.EnabledColumn.Name = "EnabledColumn"
        Me.EnabledColumn.Width = 60
        '
        'BrightnessColumn
        '
        Me.BrightnessColumn.HeaderText = "Brightness (0-7, 8 default)"
        Me.BrightnessColumn.Name = "BrightnessColumn"
        Me.BrightnessColumn.ValueType = GetType(Byte)
        '
        'TimeoutColumn
        '
        Me.TimeoutColumn.HeaderText = "Timeout"
        Me.TimeoutColumn.Name = "TimeoutColumn"
        Me.TimeoutColumn.ValueType = GetType(Byte)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 244)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X2 updates per second"
        '
        'X2UpdateFreqNUD
        '
        Me.X2UpdateFreqNUD.Location = New System.Drawing.Point(190, 242)
        Me.X2UpdateFreqNUD.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.X2UpdateFreqNUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.X2UpdateFreqNUD.Name = "X2UpdateFreqNUD"
        Me.X2UpdateFreqNUD.Size = New System.Drawing.Size(120, 20)
        Me.X2UpdateFreqNUD.TabIndex = 2
        Me.X2UpdateFreqNUD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 270)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "White flag laps"
        '
        'WhiteLapsNUD
        '
        Me.WhiteLapsNUD.Location = New System.Drawing.Point(190, 268)
        Me.WhiteLapsNUD.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.WhiteLapsNUD.Name = "WhiteLapsNUD"
        Me.WhiteLapsNUD.Size = New System.Drawing.Size(120, 20)
        Me.WhiteLapsNUD.TabIndex = 4
        '
        'FullCourseCB
        '
        Me.FullCourseCB.AutoSize = True
        Me.FullCourseCB.Location = New System.Drawing.Point(15, 296)
        Me.FullCourseCB.Name = "FullCourseCB"
        Me.FullCourseCB.Size = New System.Drawing.Size(276, 17)
        Me.FullCourseCB.TabIndex = 5
        Me.FullCourseCB.Text = "Full course flags only (no single-car white and finish)"
        Me.FullCourseCB.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 324)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Orbits IP"
        '
        'OrbitsIPTB
        '
        Me.OrbitsIPTB.Location = New System.Drawing.Point(190, 321)
        Me.OrbitsIPTB.Name = "OrbitsIPTB"
        Me.OrbitsIPTB.Size = New System.Drawing.Size(100, 20)
        Me.OrbitsIPTB.TabIndex = 7
        '
        'OrbitsKeepConnectedCB
        '
        Me.OrbitsKeepConnectedCB.AutoSize = True
        Me.OrbitsKeepConnectedCB.Location = New System.Drawing.Point(15, 350)
        Me.OrbitsKeepConnectedCB.Name = "OrbitsKeepConnectedCB"
        Me.OrbitsKeepConnectedCB.Size = New System.Drawing.Size(134, 17)
        Me.OrbitsKeepConnectedCB.TabIndex = 9
        Me.OrbitsKeepConnectedCB.Text = "Keep Orbits connected"
        Me.OrbitsKeepConnectedCB.UseVisualStyleBackColor = True
        '
        'OrbitsConnectBTN
        '
        Me.OrbitsConnectBTN.Location = New System.Drawing.Point(296, 319)
        Me.OrbitsConnectBTN.Name = "OrbitsConnectBTN"
        Me.OrbitsConnectBTN.Size = New System.Drawing.Size(76, 23)
        Me.OrbitsConnectBTN.TabIndex = 8
        Me.OrbitsConnectBTN.Text = "Connect"
        Me.OrbitsConnectBTN.UseVisualStyleBackColor = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(216, 380)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 10
        Me.SaveBTN.Text = "Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBTN.Location = New System.Drawing.Point(297, 380)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 11
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'OtherSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(384, 415)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.OrbitsConnectBTN)
        Me.Controls.Add(Me.OrbitsKeepConnectedCB)
        Me.Controls.Add(Me.OrbitsIPTB)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.FullCourseCB)
        Me.Controls.Add(Me.WhiteLapsNUD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.X2UpdateFreqNUD)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FlagGrid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OtherSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.FlagGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X2UpdateFreqNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WhiteLapsNUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents FlagGrid As System.Windows.Forms.DataGridView
    Friend WithEvents FlagColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EnabledColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BrightnessColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimeoutColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents X2UpdateFreqNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WhiteLapsNUD As System.Windows.Forms.NumericUpDown
    Friend WithEvents FullCourseCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OrbitsIPTB As System.Windows.Forms.TextBox
    Friend WithEvents OrbitsKeepConnectedCB As System.Windows.Forms.CheckBox
    Friend WithEvents OrbitsConnectBTN As System.Windows.Forms.Button
    Friend WithEvents SaveBTN As System.Windows.Forms.Button
    Friend WithEvents CancelBTN As System.Windows.Forms.Button
End Class
