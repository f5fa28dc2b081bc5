<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompetitorEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CompetitorEditor))
        Me.ImportDatabaseBTN = New System.Windows.Forms.Button()
        Me.ExportDatabaseBTN = New System.Windows.Forms.Button()
        Me.EditCompBTN = New System.Windows.Forms.Button()
        Me.InsertCompBTN = New System.Windows.Forms.Button()
        Me.DeleteCompBTN = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ClassesLB = New System.Windows.Forms.ListView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CompetitorListLB = New System.Windows.Forms.ListView()
        Me.SearchTB = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImportDatabaseBTN
        '
        Me.ImportDatabaseBTN.Enabled = False
        Me.ImportDatabaseBTN.Location = New System.Drawing.Point(6, 19)
        Me.ImportDatabaseBTN.Name = "ImportDatabaseBTN"
        Me.ImportDatabaseBTN.Size = New System.Drawing.Size(75, 23)
        Me.ImportDatabaseBTN.TabIndex = 0
        Me.ImportDatabaseBTN.Text = "Import"
        Me.ImportDatabaseBTN.UseVisualStyleBackColor = True
        '
        'ExportDatabaseBTN
        '
        Me.ExportDatabaseBTN.Enabled = False
        Me.ExportDatabaseBTN.Location = New System.Drawing.Point(87, 19)
        Me.ExportDatabaseBTN.Name = "ExportDatabaseBTN"
        Me.ExportDatabaseBTN.Size = New System.Drawing.Size(75, 23)
        Me.ExportDatabaseBTN.TabIndex = 1
        Me.ExportDatabaseBTN.Text = "Export"
        Me.ExportDatabaseBTN.UseVisualStyleBackColor = True
        '
        'EditCompBTN
        '
        Me.EditCompBTN.Location = New System.Drawing.Point(87, 19)
        Me.EditCompBTN.Name = "EditCompBTN"
        Me.EditCompBTN.Size = New System.Drawing.Size(75, 23)
        Me.EditCompBTN.TabIndex = 2
        Me.EditCompBTN.Text = "Edit"
        Me.EditCompBTN.UseVisualStyleBackColor = True
        '
        'InsertCompBTN
        '
        Me.InsertCompBTN.Location = New System.Drawing.Point(6, 19)
        Me.InsertCompBTN.Name = "InsertCompBTN"
        Me.InsertCompBTN.Size = New System.Drawing.Size(75, 23)
        Me.InsertCompBTN.TabIndex = 3
        Me.InsertCompBTN.Text = "Insert"
        Me.InsertCompBTN.UseVisualStyleBackColor = True
        '
        'DeleteCompBTN
        '
        Me.DeleteCompBTN.Location = New System.Drawing.Point(87, 48)
        Me.DeleteCompBTN.Name = "DeleteCompBTN"
        Me.DeleteCompBTN.Size = New System.Drawing.Size(75, 23)
        Me.DeleteCompBTN.TabIndex = 4
        Me.DeleteCompBTN.Text = "Delete"
        Me.DeleteCompBTN.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.InsertCompBTN)
        Me.GroupBox1.Controls.Add(Me.DeleteCompBTN)
        Me.GroupBox1.Controls.Add(Me.EditCompBTN)
        Me.GroupBox1.Location = New System.Drawing.Point(183, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 77)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Competitors"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ImportDatabaseBTN)
        Me.GroupBox2.Controls.Add(Me.ExportDatabaseBTN)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(168, 77)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Database"
        '
        'ClassesLB
        '
        Me.ClassesLB.HideSelection = False
        Me.ClassesLB.Location = New System.Drawing.Point(6, 19)
        Me.ClassesLB.Name = "ClassesLB"
        Me.ClassesLB.Size = New System.Drawing.Size(213, 465)
        Me.ClassesLB.TabIndex = 7
        Me.ClassesLB.UseCompatibleStateImageBehavior = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ClassesLB)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 95)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(225, 490)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Classes"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CompetitorListLB)
        Me.GroupBox4.Location = New System.Drawing.Point(240, 95)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(806, 490)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Competitors"
        '
        'CompetitorListLB
        '
        Me.CompetitorListLB.HideSelection = False
        Me.CompetitorListLB.Location = New System.Drawing.Point(6, 19)
        Me.CompetitorListLB.MultiSelect = False
        Me.CompetitorListLB.Name = "CompetitorListLB"
        Me.CompetitorListLB.Size = New System.Drawing.Size(794, 465)
        Me.CompetitorListLB.TabIndex = 7
        Me.CompetitorListLB.UseCompatibleStateImageBehavior = False
        '
        'SearchTB
        '
        Me.SearchTB.Location = New System.Drawing.Point(357, 69)
        Me.SearchTB.Name = "SearchTB"
        Me.SearchTB.Size = New System.Drawing.Size(213, 20)
        Me.SearchTB.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(357, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Search"
        '
        'CompetitorEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1058, 590)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SearchTB)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CompetitorEditor"
        Me.Text = "CompetitorEditor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ImportDatabaseBTN As Button
    Friend WithEvents ExportDatabaseBTN As Button
    Friend WithEvents EditCompBTN As Button
    Friend WithEvents InsertCompBTN As Button
    Friend WithEvents DeleteCompBTN As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ClassesLB As ListView
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CompetitorListLB As ListView
    Friend WithEvents SearchTB As TextBox
    Friend WithEvents Label1 As Label
End Class
