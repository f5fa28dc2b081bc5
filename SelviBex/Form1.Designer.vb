<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MapZoomOut = New System.Windows.Forms.Button()
        Me.MapZoomIn = New System.Windows.Forms.Button()
        Me.MapBearing = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.X2GroupBox = New System.Windows.Forms.GroupBox()
        Me.X2Status = New System.Windows.Forms.Label()
        Me.ConnectToX2BTN = New System.Windows.Forms.Button()
        Me.X2ServerIP = New System.Windows.Forms.TextBox()
        Me.X2ServerUsername = New System.Windows.Forms.TextBox()
        Me.X2ServerPassword = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MapControlsGroupBox = New System.Windows.Forms.GroupBox()
        Me.EnableOrbits = New System.Windows.Forms.CheckBox()
        Me.FollowLeaderCB = New System.Windows.Forms.CheckBox()
        Me.MapType = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MapProvider = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MapPresetLoad = New System.Windows.Forms.Button()
        Me.MapPresetList = New System.Windows.Forms.ComboBox()
        Me.MapZoomToBaselink = New System.Windows.Forms.Button()
        Me.MapPresetDelete = New System.Windows.Forms.Button()
        Me.MapPresetSave = New System.Windows.Forms.Button()
        Me.ShowOnlyRegNumbers = New System.Windows.Forms.CheckBox()
        Me.ZoneControlGroupBox = New System.Windows.Forms.GroupBox()
        Me.DblYellowFlagBTN = New System.Windows.Forms.Button()
        Me.FullCourseBTN = New System.Windows.Forms.Button()
        Me.GreenFlagBTN = New System.Windows.Forms.Button()
        Me.WhiteFlagBTN = New System.Windows.Forms.Button()
        Me.PurpleFlagBTN = New System.Windows.Forms.Button()
        Me.CheckFlagBTN = New System.Windows.Forms.Button()
        Me.YellowFlagBTN = New System.Windows.Forms.Button()
        Me.RedFlagBTN = New System.Windows.Forms.Button()
        Me.ZonelistCB = New System.Windows.Forms.ComboBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MapEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompetitorEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemInfoBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProxySettingsBTN = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MessageLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMapToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowOnlyNumbersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListAllRacelinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenClassImagesFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoToFullscreenEscToExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpectatorFullscreenEscToExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DroppedMsgLB = New System.Windows.Forms.ListView()
        Me.Offset208797 = New System.Windows.Forms.CheckBox()
        Me.Offset208814 = New System.Windows.Forms.CheckBox()
        Me.Offset208823 = New System.Windows.Forms.CheckBox()
        Me.Offset208776 = New System.Windows.Forms.CheckBox()
        Me.Offset208775 = New System.Windows.Forms.CheckBox()
        Me.DebugMenuGB = New System.Windows.Forms.GroupBox()
        Me.GMap1 = New GMap.NET.WindowsForms.GMapControl()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.MapBearing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.X2GroupBox.SuspendLayout()
        Me.MapControlsGroupBox.SuspendLayout()
        Me.ZoneControlGroupBox.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.DebugMenuGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Zoom: "
        '
        'MapZoomOut
        '
        Me.MapZoomOut.Location = New System.Drawing.Point(80, 73)
        Me.MapZoomOut.Name = "MapZoomOut"
        Me.MapZoomOut.Size = New System.Drawing.Size(63, 23)
        Me.MapZoomOut.TabIndex = 11
        Me.MapZoomOut.Text = "-"
        Me.MapZoomOut.UseVisualStyleBackColor = True
        '
        'MapZoomIn
        '
        Me.MapZoomIn.Location = New System.Drawing.Point(6, 73)
        Me.MapZoomIn.Name = "MapZoomIn"
        Me.MapZoomIn.Size = New System.Drawing.Size(63, 23)
        Me.MapZoomIn.TabIndex = 9
        Me.MapZoomIn.Text = "+"
        Me.MapZoomIn.UseVisualStyleBackColor = True
        '
        'MapBearing
        '
        Me.MapBearing.Location = New System.Drawing.Point(56, 102)
        Me.MapBearing.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.MapBearing.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.MapBearing.Name = "MapBearing"
        Me.MapBearing.Size = New System.Drawing.Size(52, 20)
        Me.MapBearing.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Bearing"
        '
        'X2GroupBox
        '
        Me.X2GroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.X2GroupBox.Controls.Add(Me.X2Status)
        Me.X2GroupBox.Controls.Add(Me.ConnectToX2BTN)
        Me.X2GroupBox.Controls.Add(Me.X2ServerIP)
        Me.X2GroupBox.Controls.Add(Me.X2ServerUsername)
        Me.X2GroupBox.Controls.Add(Me.X2ServerPassword)
        Me.X2GroupBox.Controls.Add(Me.Label8)
        Me.X2GroupBox.Controls.Add(Me.Label6)
        Me.X2GroupBox.Controls.Add(Me.Label7)
        Me.X2GroupBox.Location = New System.Drawing.Point(950, 27)
        Me.X2GroupBox.Name = "X2GroupBox"
        Me.X2GroupBox.Size = New System.Drawing.Size(223, 154)
        Me.X2GroupBox.TabIndex = 52
        Me.X2GroupBox.TabStop = False
        Me.X2GroupBox.Text = "X2 Server Connection"
        '
        'X2Status
        '
        Me.X2Status.AutoSize = True
        Me.X2Status.Location = New System.Drawing.Point(8, 102)
        Me.X2Status.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.X2Status.Name = "X2Status"
        Me.X2Status.Size = New System.Drawing.Size(133, 13)
        Me.X2Status.TabIndex = 46
        Me.X2Status.Text = "X2 Server is Disconnected"
        '
        'ConnectToX2BTN
        '
        Me.ConnectToX2BTN.Location = New System.Drawing.Point(11, 122)
        Me.ConnectToX2BTN.Name = "ConnectToX2BTN"
        Me.ConnectToX2BTN.Size = New System.Drawing.Size(200, 23)
        Me.ConnectToX2BTN.TabIndex = 37
        Me.ConnectToX2BTN.Text = "Connect to X2 Server"
        Me.ConnectToX2BTN.UseVisualStyleBackColor = True
        '
        'X2ServerIP
        '
        Me.X2ServerIP.Location = New System.Drawing.Point(110, 19)
        Me.X2ServerIP.Name = "X2ServerIP"
        Me.X2ServerIP.Size = New System.Drawing.Size(100, 20)
        Me.X2ServerIP.TabIndex = 34
        '
        'X2ServerUsername
        '
        Me.X2ServerUsername.Location = New System.Drawing.Point(110, 47)
        Me.X2ServerUsername.Name = "X2ServerUsername"
        Me.X2ServerUsername.Size = New System.Drawing.Size(100, 20)
        Me.X2ServerUsername.TabIndex = 35
        '
        'X2ServerPassword
        '
        Me.X2ServerPassword.Location = New System.Drawing.Point(111, 75)
        Me.X2ServerPassword.Name = "X2ServerPassword"
        Me.X2ServerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.X2ServerPassword.Size = New System.Drawing.Size(100, 20)
        Me.X2ServerPassword.TabIndex = 36
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 78)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 13)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Password"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 22)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Server IP"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 50)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 39
        Me.Label7.Text = "Username"
        '
        'MapControlsGroupBox
        '
        Me.MapControlsGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapControlsGroupBox.Controls.Add(Me.EnableOrbits)
        Me.MapControlsGroupBox.Controls.Add(Me.FollowLeaderCB)
        Me.MapControlsGroupBox.Controls.Add(Me.MapType)
        Me.MapControlsGroupBox.Controls.Add(Me.Label9)
        Me.MapControlsGroupBox.Controls.Add(Me.MapProvider)
        Me.MapControlsGroupBox.Controls.Add(Me.Label5)
        Me.MapControlsGroupBox.Controls.Add(Me.MapPresetLoad)
        Me.MapControlsGroupBox.Controls.Add(Me.Label3)
        Me.MapControlsGroupBox.Controls.Add(Me.MapBearing)
        Me.MapControlsGroupBox.Controls.Add(Me.MapPresetList)
        Me.MapControlsGroupBox.Controls.Add(Me.MapZoomToBaselink)
        Me.MapControlsGroupBox.Controls.Add(Me.MapZoomIn)
        Me.MapControlsGroupBox.Controls.Add(Me.MapZoomOut)
        Me.MapControlsGroupBox.Controls.Add(Me.Label1)
        Me.MapControlsGroupBox.Location = New System.Drawing.Point(950, 187)
        Me.MapControlsGroupBox.Name = "MapControlsGroupBox"
        Me.MapControlsGroupBox.Size = New System.Drawing.Size(223, 172)
        Me.MapControlsGroupBox.TabIndex = 53
        Me.MapControlsGroupBox.TabStop = False
        Me.MapControlsGroupBox.Text = "Map Controls"
        '
        'EnableOrbits
        '
        Me.EnableOrbits.AutoSize = True
        Me.EnableOrbits.Location = New System.Drawing.Point(128, 118)
        Me.EnableOrbits.Name = "EnableOrbits"
        Me.EnableOrbits.Size = New System.Drawing.Size(89, 17)
        Me.EnableOrbits.TabIndex = 64
        Me.EnableOrbits.Text = "Enable Orbits"
        Me.EnableOrbits.UseVisualStyleBackColor = True
        '
        'FollowLeaderCB
        '
        Me.FollowLeaderCB.AutoSize = True
        Me.FollowLeaderCB.Enabled = False
        Me.FollowLeaderCB.Location = New System.Drawing.Point(128, 101)
        Me.FollowLeaderCB.Name = "FollowLeaderCB"
        Me.FollowLeaderCB.Size = New System.Drawing.Size(92, 17)
        Me.FollowLeaderCB.TabIndex = 63
        Me.FollowLeaderCB.Text = "Follow Leader"
        Me.FollowLeaderCB.UseVisualStyleBackColor = True
        '
        'MapType
        '
        Me.MapType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapType.FormattingEnabled = True
        Me.MapType.Items.AddRange(New Object() {"Map", "Satellite", "Hybrid"})
        Me.MapType.Location = New System.Drawing.Point(115, 33)
        Me.MapType.Name = "MapType"
        Me.MapType.Size = New System.Drawing.Size(102, 21)
        Me.MapType.TabIndex = 62
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(7, 17)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 13)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Map Type:"
        '
        'MapProvider
        '
        Me.MapProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapProvider.FormattingEnabled = True
        Me.MapProvider.Items.AddRange(New Object() {"Google", "Bing"})
        Me.MapProvider.Location = New System.Drawing.Point(6, 33)
        Me.MapProvider.Name = "MapProvider"
        Me.MapProvider.Size = New System.Drawing.Size(102, 21)
        Me.MapProvider.TabIndex = 60
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 58
        Me.Label5.Text = "Map Presets"
        '
        'MapPresetLoad
        '
        Me.MapPresetLoad.Location = New System.Drawing.Point(154, 141)
        Me.MapPresetLoad.Name = "MapPresetLoad"
        Me.MapPresetLoad.Size = New System.Drawing.Size(63, 23)
        Me.MapPresetLoad.TabIndex = 56
        Me.MapPresetLoad.Text = "Load"
        Me.MapPresetLoad.UseVisualStyleBackColor = True
        '
        'MapPresetList
        '
        Me.MapPresetList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapPresetList.FormattingEnabled = True
        Me.MapPresetList.Location = New System.Drawing.Point(11, 143)
        Me.MapPresetList.Name = "MapPresetList"
        Me.MapPresetList.Size = New System.Drawing.Size(137, 21)
        Me.MapPresetList.TabIndex = 55
        '
        'MapZoomToBaselink
        '
        Me.MapZoomToBaselink.Location = New System.Drawing.Point(154, 73)
        Me.MapZoomToBaselink.Name = "MapZoomToBaselink"
        Me.MapZoomToBaselink.Size = New System.Drawing.Size(63, 23)
        Me.MapZoomToBaselink.TabIndex = 54
        Me.MapZoomToBaselink.Text = "Baselink"
        Me.MapZoomToBaselink.UseVisualStyleBackColor = True
        '
        'MapPresetDelete
        '
        Me.MapPresetDelete.Location = New System.Drawing.Point(75, 73)
        Me.MapPresetDelete.Name = "MapPresetDelete"
        Me.MapPresetDelete.Size = New System.Drawing.Size(63, 23)
        Me.MapPresetDelete.TabIndex = 59
        Me.MapPresetDelete.Text = "Delete"
        Me.MapPresetDelete.UseVisualStyleBackColor = True
        '
        'MapPresetSave
        '
        Me.MapPresetSave.Location = New System.Drawing.Point(6, 73)
        Me.MapPresetSave.Name = "MapPresetSave"
        Me.MapPresetSave.Size = New System.Drawing.Size(63, 23)
        Me.MapPresetSave.TabIndex = 57
        Me.MapPresetSave.Text = "Save"
        Me.MapPresetSave.UseVisualStyleBackColor = True
        '
        'ShowOnlyRegNumbers
        '
        Me.ShowOnlyRegNumbers.AutoSize = True
        Me.ShowOnlyRegNumbers.Location = New System.Drawing.Point(1112, 4)
        Me.ShowOnlyRegNumbers.Name = "ShowOnlyRegNumbers"
        Me.ShowOnlyRegNumbers.Size = New System.Drawing.Size(122, 17)
        Me.ShowOnlyRegNumbers.TabIndex = 0
        Me.ShowOnlyRegNumbers.Text = "Show Numbers Only"
        Me.ShowOnlyRegNumbers.UseVisualStyleBackColor = True
        Me.ShowOnlyRegNumbers.Visible = False
        '
        'ZoneControlGroupBox
        '
        Me.ZoneControlGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZoneControlGroupBox.Controls.Add(Me.DblYellowFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.FullCourseBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.GreenFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.WhiteFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.PurpleFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.CheckFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.YellowFlagBTN)
        Me.ZoneControlGroupBox.Controls.Add(Me.RedFlagBTN)
        Me.ZoneControlGroupBox.Location = New System.Drawing.Point(1178, 27)
        Me.ZoneControlGroupBox.Name = "ZoneControlGroupBox"
        Me.ZoneControlGroupBox.Size = New System.Drawing.Size(65, 478)
        Me.ZoneControlGroupBox.TabIndex = 59
        Me.ZoneControlGroupBox.TabStop = False
        Me.ZoneControlGroupBox.Text = "Zone Control"
        '
        'DblYellowFlagBTN
        '
        Me.DblYellowFlagBTN.BackgroundImage = My.Resources.Resources.dblyellowflag
        Me.DblYellowFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.DblYellowFlagBTN.Location = New System.Drawing.Point(6, 197)
        Me.DblYellowFlagBTN.Name = "DblYellowFlagBTN"
        Me.DblYellowFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.DblYellowFlagBTN.TabIndex = 13
        Me.DblYellowFlagBTN.TabStop = False
        Me.DblYellowFlagBTN.UseVisualStyleBackColor = True
        '
        'FullCourseBTN
        '
        Me.FullCourseBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.FullCourseBTN.ForeColor = System.Drawing.Color.Black
        Me.FullCourseBTN.Location = New System.Drawing.Point(6, 421)
        Me.FullCourseBTN.Name = "FullCourseBTN"
        Me.FullCourseBTN.Size = New System.Drawing.Size(50, 50)
        Me.FullCourseBTN.TabIndex = 12
        Me.FullCourseBTN.TabStop = False
        Me.FullCourseBTN.Text = "Full Course"
        Me.FullCourseBTN.UseVisualStyleBackColor = True
        '
        'GreenFlagBTN
        '
        Me.GreenFlagBTN.BackgroundImage = My.Resources.Resources.greenflag
        Me.GreenFlagBTN.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GreenFlagBTN.Location = New System.Drawing.Point(6, 85)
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
        Me.WhiteFlagBTN.Location = New System.Drawing.Point(6, 309)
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
        Me.PurpleFlagBTN.Location = New System.Drawing.Point(6, 29)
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
        Me.CheckFlagBTN.Location = New System.Drawing.Point(6, 365)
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
        Me.YellowFlagBTN.Location = New System.Drawing.Point(6, 141)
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
        Me.RedFlagBTN.Location = New System.Drawing.Point(6, 253)
        Me.RedFlagBTN.Name = "RedFlagBTN"
        Me.RedFlagBTN.Size = New System.Drawing.Size(50, 50)
        Me.RedFlagBTN.TabIndex = 6
        Me.RedFlagBTN.TabStop = False
        Me.RedFlagBTN.UseVisualStyleBackColor = True
        '
        'ZonelistCB
        '
        Me.ZonelistCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZonelistCB.FormattingEnabled = True
        Me.ZonelistCB.Location = New System.Drawing.Point(144, 73)
        Me.ZonelistCB.Name = "ZonelistCB"
        Me.ZonelistCB.Size = New System.Drawing.Size(50, 21)
        Me.ZonelistCB.TabIndex = 0
        Me.ZonelistCB.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ClearMapToolStripMenuItem, Me.GoToFullscreenEscToExitToolStripMenuItem, Me.SpectatorFullscreenEscToExitToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.MenuStrip1.Size = New System.Drawing.Size(1246, 24)
        Me.MenuStrip1.TabIndex = 60
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MapEditorToolStripMenuItem, Me.CompetitorEditorToolStripMenuItem, Me.SystemInfoBTN, Me.ProxySettingsBTN, Me.SettingsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.CheckForUpdatesToolStripMenuItem, Me.MessageLogToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'MapEditorToolStripMenuItem
        '
        Me.MapEditorToolStripMenuItem.Name = "MapEditorToolStripMenuItem"
        Me.MapEditorToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.MapEditorToolStripMenuItem.Text = "Map Editor"
        '
        'CompetitorEditorToolStripMenuItem
        '
        Me.CompetitorEditorToolStripMenuItem.Name = "CompetitorEditorToolStripMenuItem"
        Me.CompetitorEditorToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CompetitorEditorToolStripMenuItem.Text = "Competitor Editor"
        '
        'SystemInfoBTN
        '
        Me.SystemInfoBTN.Name = "SystemInfoBTN"
        Me.SystemInfoBTN.Size = New System.Drawing.Size(173, 22)
        Me.SystemInfoBTN.Text = "System Info"
        '
        'ProxySettingsBTN
        '
        Me.ProxySettingsBTN.Name = "ProxySettingsBTN"
        Me.ProxySettingsBTN.Size = New System.Drawing.Size(173, 22)
        Me.ProxySettingsBTN.Text = "Proxy Settings"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.SettingsToolStripMenuItem.Text = "Other Settings"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Enabled = False
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check For Updates"
        '
        'MessageLogToolStripMenuItem
        '
        Me.MessageLogToolStripMenuItem.Enabled = False
        Me.MessageLogToolStripMenuItem.Name = "MessageLogToolStripMenuItem"
        Me.MessageLogToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.MessageLogToolStripMenuItem.Text = "Message Log"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'ClearMapToolStripMenuItem
        '
        Me.ClearMapToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearMapToolStripMenuItem1, Me.ShowOnlyNumbersToolStripMenuItem, Me.ListAllRacelinksToolStripMenuItem, Me.OpenClassImagesFolderToolStripMenuItem})
        Me.ClearMapToolStripMenuItem.Name = "ClearMapToolStripMenuItem"
        Me.ClearMapToolStripMenuItem.Size = New System.Drawing.Size(43, 20)
        Me.ClearMapToolStripMenuItem.Text = "Map"
        '
        'ClearMapToolStripMenuItem1
        '
        Me.ClearMapToolStripMenuItem1.Name = "ClearMapToolStripMenuItem1"
        Me.ClearMapToolStripMenuItem1.Size = New System.Drawing.Size(210, 22)
        Me.ClearMapToolStripMenuItem1.Text = "Clear Map"
        '
        'ShowOnlyNumbersToolStripMenuItem
        '
        Me.ShowOnlyNumbersToolStripMenuItem.Name = "ShowOnlyNumbersToolStripMenuItem"
        Me.ShowOnlyNumbersToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.ShowOnlyNumbersToolStripMenuItem.Text = "Show Only Numbers"
        '
        'ListAllRacelinksToolStripMenuItem
        '
        Me.ListAllRacelinksToolStripMenuItem.Name = "ListAllRacelinksToolStripMenuItem"
        Me.ListAllRacelinksToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.ListAllRacelinksToolStripMenuItem.Text = "Unhide All Racelinks"
        '
        'OpenClassImagesFolderToolStripMenuItem
        '
        Me.OpenClassImagesFolderToolStripMenuItem.Name = "OpenClassImagesFolderToolStripMenuItem"
        Me.OpenClassImagesFolderToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.OpenClassImagesFolderToolStripMenuItem.Text = "Open Class Images Folder"
        '
        'GoToFullscreenEscToExitToolStripMenuItem
        '
        Me.GoToFullscreenEscToExitToolStripMenuItem.Name = "GoToFullscreenEscToExitToolStripMenuItem"
        Me.GoToFullscreenEscToExitToolStripMenuItem.Size = New System.Drawing.Size(136, 20)
        Me.GoToFullscreenEscToExitToolStripMenuItem.Text = "Fullscreen (Esc to Exit)"
        '
        'SpectatorFullscreenEscToExitToolStripMenuItem
        '
        Me.SpectatorFullscreenEscToExitToolStripMenuItem.Name = "SpectatorFullscreenEscToExitToolStripMenuItem"
        Me.SpectatorFullscreenEscToExitToolStripMenuItem.Size = New System.Drawing.Size(189, 20)
        Me.SpectatorFullscreenEscToExitToolStripMenuItem.Text = "Spectator Fullscreen (Esc to Exit)"
        '
        'DroppedMsgLB
        '
        Me.DroppedMsgLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DroppedMsgLB.FullRowSelect = True
        Me.DroppedMsgLB.HideSelection = False
        Me.DroppedMsgLB.Location = New System.Drawing.Point(950, 511)
        Me.DroppedMsgLB.MultiSelect = False
        Me.DroppedMsgLB.Name = "DroppedMsgLB"
        Me.DroppedMsgLB.Size = New System.Drawing.Size(293, 105)
        Me.DroppedMsgLB.TabIndex = 61
        Me.DroppedMsgLB.UseCompatibleStateImageBehavior = False
        '
        'Offset208797
        '
        Me.Offset208797.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Offset208797.AutoSize = True
        Me.Offset208797.Location = New System.Drawing.Point(8, 19)
        Me.Offset208797.Name = "Offset208797"
        Me.Offset208797.Size = New System.Drawing.Size(62, 17)
        Me.Offset208797.TabIndex = 62
        Me.Offset208797.Text = "208797"
        Me.Offset208797.UseVisualStyleBackColor = True
        '
        'Offset208814
        '
        Me.Offset208814.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Offset208814.AutoSize = True
        Me.Offset208814.Location = New System.Drawing.Point(8, 41)
        Me.Offset208814.Name = "Offset208814"
        Me.Offset208814.Size = New System.Drawing.Size(62, 17)
        Me.Offset208814.TabIndex = 63
        Me.Offset208814.Text = "208814"
        Me.Offset208814.UseVisualStyleBackColor = True
        '
        'Offset208823
        '
        Me.Offset208823.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Offset208823.AutoSize = True
        Me.Offset208823.Location = New System.Drawing.Point(76, 41)
        Me.Offset208823.Name = "Offset208823"
        Me.Offset208823.Size = New System.Drawing.Size(62, 17)
        Me.Offset208823.TabIndex = 65
        Me.Offset208823.Text = "208823"
        Me.Offset208823.UseVisualStyleBackColor = True
        '
        'Offset208776
        '
        Me.Offset208776.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Offset208776.AutoSize = True
        Me.Offset208776.Location = New System.Drawing.Point(76, 19)
        Me.Offset208776.Name = "Offset208776"
        Me.Offset208776.Size = New System.Drawing.Size(62, 17)
        Me.Offset208776.TabIndex = 64
        Me.Offset208776.Text = "208776"
        Me.Offset208776.UseVisualStyleBackColor = True
        '
        'Offset208775
        '
        Me.Offset208775.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Offset208775.AutoSize = True
        Me.Offset208775.Location = New System.Drawing.Point(139, 19)
        Me.Offset208775.Name = "Offset208775"
        Me.Offset208775.Size = New System.Drawing.Size(62, 17)
        Me.Offset208775.TabIndex = 66
        Me.Offset208775.Text = "208775"
        Me.Offset208775.UseVisualStyleBackColor = True
        '
        'DebugMenuGB
        '
        Me.DebugMenuGB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DebugMenuGB.Controls.Add(Me.Button1)
        Me.DebugMenuGB.Controls.Add(Me.ZonelistCB)
        Me.DebugMenuGB.Controls.Add(Me.MapPresetSave)
        Me.DebugMenuGB.Controls.Add(Me.Offset208775)
        Me.DebugMenuGB.Controls.Add(Me.MapPresetDelete)
        Me.DebugMenuGB.Controls.Add(Me.Offset208823)
        Me.DebugMenuGB.Controls.Add(Me.Offset208797)
        Me.DebugMenuGB.Controls.Add(Me.Offset208776)
        Me.DebugMenuGB.Controls.Add(Me.Offset208814)
        Me.DebugMenuGB.Location = New System.Drawing.Point(953, 365)
        Me.DebugMenuGB.Name = "DebugMenuGB"
        Me.DebugMenuGB.Size = New System.Drawing.Size(220, 140)
        Me.DebugMenuGB.TabIndex = 67
        Me.DebugMenuGB.TabStop = False
        Me.DebugMenuGB.Text = "DebugMenu"
        Me.DebugMenuGB.Visible = False
        '
        'GMap1
        '
        Me.GMap1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMap1.AutoSize = True
        Me.GMap1.Bearing = 0!
        Me.GMap1.CanDragMap = True
        Me.GMap1.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap1.GrayScaleMode = False
        Me.GMap1.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap1.LevelsKeepInMemory = 5
        Me.GMap1.Location = New System.Drawing.Point(0, 26)
        Me.GMap1.MarkersEnabled = True
        Me.GMap1.MaxZoom = 20
        Me.GMap1.MinZoom = 2
        Me.GMap1.MouseWheelZoomEnabled = True
        Me.GMap1.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GMap1.Name = "GMap1"
        Me.GMap1.NegativeMode = False
        Me.GMap1.PolygonsEnabled = True
        Me.GMap1.RetryLoadTile = 0
        Me.GMap1.RoutesEnabled = True
        Me.GMap1.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GMap1.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMap1.ShowTileGridLines = False
        Me.GMap1.Size = New System.Drawing.Size(947, 595)
        Me.GMap1.TabIndex = 0
        Me.GMap1.Zoom = 2R
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(75, 102)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 23)
        Me.Button1.TabIndex = 67
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1246, 621)
        Me.Controls.Add(Me.DebugMenuGB)
        Me.Controls.Add(Me.DroppedMsgLB)
        Me.Controls.Add(Me.ShowOnlyRegNumbers)
        Me.Controls.Add(Me.ZoneControlGroupBox)
        Me.Controls.Add(Me.MapControlsGroupBox)
        Me.Controls.Add(Me.X2GroupBox)
        Me.Controls.Add(Me.GMap1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Race Tracking By Lorvono Timing Services"
        CType(Me.MapBearing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.X2GroupBox.ResumeLayout(False)
        Me.X2GroupBox.PerformLayout()
        Me.MapControlsGroupBox.ResumeLayout(False)
        Me.MapControlsGroupBox.PerformLayout()
        Me.ZoneControlGroupBox.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.DebugMenuGB.ResumeLayout(False)
        Me.DebugMenuGB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MapZoomOut As System.Windows.Forms.Button
    Friend WithEvents MapZoomIn As System.Windows.Forms.Button
    Friend WithEvents GMap1 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents MapBearing As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents X2GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents X2Status As System.Windows.Forms.Label
    Friend WithEvents ConnectToX2BTN As System.Windows.Forms.Button
    Friend WithEvents X2ServerIP As System.Windows.Forms.TextBox
    Friend WithEvents X2ServerUsername As System.Windows.Forms.TextBox
    Friend WithEvents X2ServerPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MapControlsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents MapZoomToBaselink As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MapPresetLoad As System.Windows.Forms.Button
    Friend WithEvents MapPresetSave As System.Windows.Forms.Button
    Friend WithEvents MapPresetList As System.Windows.Forms.ComboBox
    Friend WithEvents MapPresetDelete As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MapProvider As System.Windows.Forms.ComboBox
    Friend WithEvents MapType As System.Windows.Forms.ComboBox
    Friend WithEvents ShowOnlyRegNumbers As System.Windows.Forms.CheckBox
    Friend WithEvents ZoneControlGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ZonelistCB As System.Windows.Forms.ComboBox
    Friend WithEvents GreenFlagBTN As System.Windows.Forms.Button
    Friend WithEvents WhiteFlagBTN As System.Windows.Forms.Button
    Friend WithEvents PurpleFlagBTN As System.Windows.Forms.Button
    Friend WithEvents CheckFlagBTN As System.Windows.Forms.Button
    Friend WithEvents YellowFlagBTN As System.Windows.Forms.Button
    Friend WithEvents RedFlagBTN As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompetitorEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MapEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoToFullscreenEscToExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemInfoBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearMapToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowOnlyNumbersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FullCourseBTN As System.Windows.Forms.Button
    Friend WithEvents ProxySettingsBTN As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DroppedMsgLB As System.Windows.Forms.ListView
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListAllRacelinksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Offset208797 As System.Windows.Forms.CheckBox
    Friend WithEvents Offset208814 As System.Windows.Forms.CheckBox
    Friend WithEvents Offset208823 As System.Windows.Forms.CheckBox
    Friend WithEvents Offset208776 As System.Windows.Forms.CheckBox
    Friend WithEvents DblYellowFlagBTN As System.Windows.Forms.Button
    Friend WithEvents Offset208775 As System.Windows.Forms.CheckBox
    Friend WithEvents FollowLeaderCB As System.Windows.Forms.CheckBox
    Friend WithEvents OpenClassImagesFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpectatorFullscreenEscToExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MessageLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugMenuGB As System.Windows.Forms.GroupBox
    Friend WithEvents EnableOrbits As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

End Class
