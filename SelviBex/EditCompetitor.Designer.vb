<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCompetitor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditCompetitor))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GUIDTB = New System.Windows.Forms.TextBox()
        Me.LastNameTB = New System.Windows.Forms.TextBox()
        Me.FirstNameTB = New System.Windows.Forms.TextBox()
        Me.NumberTB = New System.Windows.Forms.TextBox()
        Me.ClassCB = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RacelinkOwnerCH = New System.Windows.Forms.CheckBox()
        Me.BackupOwnerCH = New System.Windows.Forms.CheckBox()
        Me.MainOwnerCH = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RacelinkTB = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BackupTranTB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MainTranTB = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NextBTN = New System.Windows.Forms.Button()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GUIDTB)
        Me.GroupBox1.Controls.Add(Me.LastNameTB)
        Me.GroupBox1.Controls.Add(Me.FirstNameTB)
        Me.GroupBox1.Controls.Add(Me.NumberTB)
        Me.GroupBox1.Controls.Add(Me.ClassCB)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(237, 174)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General"
        '
        'GUIDTB
        '
        Me.GUIDTB.Location = New System.Drawing.Point(82, 124)
        Me.GUIDTB.Name = "GUIDTB"
        Me.GUIDTB.Size = New System.Drawing.Size(121, 20)
        Me.GUIDTB.TabIndex = 9
        '
        'LastNameTB
        '
        Me.LastNameTB.Location = New System.Drawing.Point(82, 98)
        Me.LastNameTB.Name = "LastNameTB"
        Me.LastNameTB.Size = New System.Drawing.Size(121, 20)
        Me.LastNameTB.TabIndex = 8
        '
        'FirstNameTB
        '
        Me.FirstNameTB.Location = New System.Drawing.Point(82, 72)
        Me.FirstNameTB.Name = "FirstNameTB"
        Me.FirstNameTB.Size = New System.Drawing.Size(121, 20)
        Me.FirstNameTB.TabIndex = 7
        '
        'NumberTB
        '
        Me.NumberTB.Location = New System.Drawing.Point(82, 19)
        Me.NumberTB.Name = "NumberTB"
        Me.NumberTB.Size = New System.Drawing.Size(121, 20)
        Me.NumberTB.TabIndex = 6
        '
        'ClassCB
        '
        Me.ClassCB.FormattingEnabled = True
        Me.ClassCB.Location = New System.Drawing.Point(82, 45)
        Me.ClassCB.Name = "ClassCB"
        Me.ClassCB.Size = New System.Drawing.Size(121, 21)
        Me.ClassCB.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 127)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "GUID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Last Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "First Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Class"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Number"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RacelinkOwnerCH)
        Me.GroupBox2.Controls.Add(Me.BackupOwnerCH)
        Me.GroupBox2.Controls.Add(Me.MainOwnerCH)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.RacelinkTB)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.BackupTranTB)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.MainTranTB)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 192)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(237, 119)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tranponder"
        '
        'RacelinkOwnerCH
        '
        Me.RacelinkOwnerCH.AutoSize = True
        Me.RacelinkOwnerCH.Location = New System.Drawing.Point(65, 74)
        Me.RacelinkOwnerCH.Name = "RacelinkOwnerCH"
        Me.RacelinkOwnerCH.Size = New System.Drawing.Size(15, 14)
        Me.RacelinkOwnerCH.TabIndex = 19
        Me.RacelinkOwnerCH.UseVisualStyleBackColor = True
        '
        'BackupOwnerCH
        '
        Me.BackupOwnerCH.AutoSize = True
        Me.BackupOwnerCH.Location = New System.Drawing.Point(65, 48)
        Me.BackupOwnerCH.Name = "BackupOwnerCH"
        Me.BackupOwnerCH.Size = New System.Drawing.Size(15, 14)
        Me.BackupOwnerCH.TabIndex = 18
        Me.BackupOwnerCH.UseVisualStyleBackColor = True
        '
        'MainOwnerCH
        '
        Me.MainOwnerCH.AutoSize = True
        Me.MainOwnerCH.Location = New System.Drawing.Point(65, 22)
        Me.MainOwnerCH.Name = "MainOwnerCH"
        Me.MainOwnerCH.Size = New System.Drawing.Size(15, 14)
        Me.MainOwnerCH.TabIndex = 17
        Me.MainOwnerCH.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(79, 94)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Check if Owner"
        '
        'RacelinkTB
        '
        Me.RacelinkTB.Location = New System.Drawing.Point(82, 71)
        Me.RacelinkTB.Name = "RacelinkTB"
        Me.RacelinkTB.Size = New System.Drawing.Size(121, 20)
        Me.RacelinkTB.TabIndex = 15
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 74)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Racelink"
        '
        'BackupTranTB
        '
        Me.BackupTranTB.Location = New System.Drawing.Point(82, 45)
        Me.BackupTranTB.Name = "BackupTranTB"
        Me.BackupTranTB.Size = New System.Drawing.Size(121, 20)
        Me.BackupTranTB.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Backup"
        '
        'MainTranTB
        '
        Me.MainTranTB.Location = New System.Drawing.Point(82, 19)
        Me.MainTranTB.Name = "MainTranTB"
        Me.MainTranTB.Size = New System.Drawing.Size(121, 20)
        Me.MainTranTB.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Main"
        '
        'NextBTN
        '
        Me.NextBTN.Location = New System.Drawing.Point(12, 317)
        Me.NextBTN.Name = "NextBTN"
        Me.NextBTN.Size = New System.Drawing.Size(75, 23)
        Me.NextBTN.TabIndex = 2
        Me.NextBTN.Text = "Next"
        Me.NextBTN.UseVisualStyleBackColor = True
        '
        'SaveBTN
        '
        Me.SaveBTN.Location = New System.Drawing.Point(93, 317)
        Me.SaveBTN.Name = "SaveBTN"
        Me.SaveBTN.Size = New System.Drawing.Size(75, 23)
        Me.SaveBTN.TabIndex = 3
        Me.SaveBTN.Text = "Save"
        Me.SaveBTN.UseVisualStyleBackColor = True
        '
        'CancelBTN
        '
        Me.CancelBTN.Location = New System.Drawing.Point(174, 317)
        Me.CancelBTN.Name = "CancelBTN"
        Me.CancelBTN.Size = New System.Drawing.Size(75, 23)
        Me.CancelBTN.TabIndex = 4
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.UseVisualStyleBackColor = True
        '
        'EditCompetitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(259, 348)
        Me.Controls.Add(Me.CancelBTN)
        Me.Controls.Add(Me.SaveBTN)
        Me.Controls.Add(Me.NextBTN)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditCompetitor"
        Me.Text = "EditCompetitor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents GUIDTB As Windows.Forms.TextBox
    Friend WithEvents LastNameTB As Windows.Forms.TextBox
    Friend WithEvents FirstNameTB As Windows.Forms.TextBox
    Friend WithEvents NumberTB As Windows.Forms.TextBox
    Friend WithEvents ClassCB As Windows.Forms.ComboBox
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label9 As Windows.Forms.Label
    Friend WithEvents RacelinkTB As Windows.Forms.TextBox
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents BackupTranTB As Windows.Forms.TextBox
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents MainTranTB As Windows.Forms.TextBox
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents NextBTN As Windows.Forms.Button
    Friend WithEvents SaveBTN As Windows.Forms.Button
    Friend WithEvents CancelBTN As Windows.Forms.Button
    Friend WithEvents RacelinkOwnerCH As Windows.Forms.CheckBox
    Friend WithEvents BackupOwnerCH As Windows.Forms.CheckBox
    Friend WithEvents MainOwnerCH As Windows.Forms.CheckBox
End Class
