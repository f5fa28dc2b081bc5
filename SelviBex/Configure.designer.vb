<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Configure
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Configure))
        Me.MapsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ExportMapBTN = New System.Windows.Forms.Button()
        Me.ImportMapBTN = New System.Windows.Forms.Button()
        Me.RenameMapBTN = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.EditZonesBTN = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LoadOnStartCB = New System.Windows.Forms.CheckBox()
        Me.MapBearing = New System.Windows.Forms.NumericUpDown()
        Me.MapZoomIn = New System.Windows.Forms.Button()
        Me.MapZoomOut = New System.Windows.Forms.Button()
        Me.ZoomLB = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MapLngTB = New System.Windows.Forms.TextBox()
        Me.MapLatTB = New System.Windows.Forms.TextBox()
        Me.MapSaveBTN = New System.Windows.Forms.Button()
        Me.RemoveCurrentMapBTN = New System.Windows.Forms.Button()
        Me.AddNewMapBTN = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MapList = New System.Windows.Forms.ComboBox()
        Me.MapType = New System.Windows.Forms.ComboBox()
        Me.MapProvider = New System.Windows.Forms.ComboBox()
        Me.ZonesGroupBox = New System.Windows.Forms.GroupBox()
        Me.PointDownBTN = New System.Windows.Forms.Button()
        Me.PointUpBTN = New System.Windows.Forms.Button()
        Me.ZoneRenameBTN = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ZoneTypeLB = New System.Windows.Forms.ComboBox()
        Me.BlueWhenSafeBTN = New System.Windows.Forms.CheckBox()
        Me.LinkedZoneLB = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RemovePointBTN = New System.Windows.Forms.Button()
        Me.ZonesSaveBTN = New System.Windows.Forms.Button()
        Me.AddPointBTN = New System.Windows.Forms.Button()
        Me.ZonesDoneBTN = New System.Windows.Forms.Button()
        Me.ZonesRemoveBTN = New System.Windows.Forms.Button()
        Me.ZonePointsList = New System.Windows.Forms.ListView()
        Me.ZonesAddBtn = New System.Windows.Forms.Button()
        Me.ZonesListCB = New System.Windows.Forms.ComboBox()
        Me.GMap2 = New GMap.NET.WindowsForms.GMapControl()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MapsGroupBox.SuspendLayout()
        CType(Me.MapBearing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ZonesGroupBox.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'MapsGroupBox
        '
        Me.MapsGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapsGroupBox.Controls.Add(Me.ExportMapBTN)
        Me.MapsGroupBox.Controls.Add(Me.ImportMapBTN)
        Me.MapsGroupBox.Controls.Add(Me.RenameMapBTN)
        Me.MapsGroupBox.Controls.Add(Me.Label4)
        Me.MapsGroupBox.Controls.Add(Me.EditZonesBTN)
        Me.MapsGroupBox.Controls.Add(Me.Label11)
        Me.MapsGroupBox.Controls.Add(Me.LoadOnStartCB)
        Me.MapsGroupBox.Controls.Add(Me.MapBearing)
        Me.MapsGroupBox.Controls.Add(Me.MapZoomIn)
        Me.MapsGroupBox.Controls.Add(Me.MapZoomOut)
        Me.MapsGroupBox.Controls.Add(Me.ZoomLB)
        Me.MapsGroupBox.Controls.Add(Me.Label3)
        Me.MapsGroupBox.Controls.Add(Me.Label2)
        Me.MapsGroupBox.Controls.Add(Me.MapLngTB)
        Me.MapsGroupBox.Controls.Add(Me.MapLatTB)
        Me.MapsGroupBox.Controls.Add(Me.MapSaveBTN)
        Me.MapsGroupBox.Controls.Add(Me.RemoveCurrentMapBTN)
        Me.MapsGroupBox.Controls.Add(Me.AddNewMapBTN)
        Me.MapsGroupBox.Controls.Add(Me.Label1)
        Me.MapsGroupBox.Controls.Add(Me.MapList)
        Me.MapsGroupBox.Location = New System.Drawing.Point(1070, 68)
        Me.MapsGroupBox.Name = "MapsGroupBox"
        Me.MapsGroupBox.Size = New System.Drawing.Size(226, 378)
        Me.MapsGroupBox.TabIndex = 0
        Me.MapsGroupBox.TabStop = False
        Me.MapsGroupBox.Text = "Maps"
        '
        'ExportMapBTN
        '
        Me.ExportMapBTN.Location = New System.Drawing.Point(6, 101)
        Me.ExportMapBTN.Name = "ExportMapBTN"
        Me.ExportMapBTN.Size = New System.Drawing.Size(104, 23)
        Me.ExportMapBTN.TabIndex = 23
        Me.ExportMapBTN.Text = "Export Map"
        Me.ExportMapBTN.UseVisualStyleBackColor = True
        '
        'ImportMapBTN
        '
        Me.ImportMapBTN.Location = New System.Drawing.Point(116, 101)
        Me.ImportMapBTN.Name = "ImportMapBTN"
        Me.ImportMapBTN.Size = New System.Drawing.Size(104, 23)
        Me.ImportMapBTN.TabIndex = 22
        Me.ImportMapBTN.Text = "Import Map"
        Me.ImportMapBTN.UseVisualStyleBackColor = True
        '
        'RenameMapBTN
        '
        Me.RenameMapBTN.Location = New System.Drawing.Point(116, 72)
        Me.RenameMapBTN.Name = "RenameMapBTN"
        Me.RenameMapBTN.Size = New System.Drawing.Size(104, 23)
        Me.RenameMapBTN.TabIndex = 21
        Me.RenameMapBTN.Text = "Rename Map"
        Me.RenameMapBTN.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 296)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(188, 26)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "If no Load on Start is selected map " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "closest to valid X2 GPS will be l" & _
    "oaded."
        '
        'EditZonesBTN
        '
        Me.EditZonesBTN.Location = New System.Drawing.Point(6, 349)
        Me.EditZonesBTN.Name = "EditZonesBTN"
        Me.EditZonesBTN.Size = New System.Drawing.Size(207, 23)
        Me.EditZonesBTN.TabIndex = 17
        Me.EditZonesBTN.Text = "Edit Zones"
        Me.EditZonesBTN.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(158, 142)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(43, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Bearing"
        '
        'LoadOnStartCB
        '
        Me.LoadOnStartCB.AutoSize = True
        Me.LoadOnStartCB.Location = New System.Drawing.Point(6, 276)
        Me.LoadOnStartCB.Name = "LoadOnStartCB"
        Me.LoadOnStartCB.Size = New System.Drawing.Size(90, 17)
        Me.LoadOnStartCB.TabIndex = 16
        Me.LoadOnStartCB.Text = "Load on Start"
        Me.LoadOnStartCB.UseVisualStyleBackColor = True
        '
        'MapBearing
        '
        Me.MapBearing.Location = New System.Drawing.Point(161, 160)
        Me.MapBearing.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.MapBearing.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.MapBearing.Name = "MapBearing"
        Me.MapBearing.Size = New System.Drawing.Size(52, 20)
        Me.MapBearing.TabIndex = 18
        '
        'MapZoomIn
        '
        Me.MapZoomIn.Location = New System.Drawing.Point(8, 158)
        Me.MapZoomIn.Name = "MapZoomIn"
        Me.MapZoomIn.Size = New System.Drawing.Size(63, 23)
        Me.MapZoomIn.TabIndex = 9
        Me.MapZoomIn.Text = "+"
        Me.MapZoomIn.UseVisualStyleBackColor = True
        '
        'MapZoomOut
        '
        Me.MapZoomOut.Location = New System.Drawing.Point(82, 158)
        Me.MapZoomOut.Name = "MapZoomOut"
        Me.MapZoomOut.Size = New System.Drawing.Size(63, 23)
        Me.MapZoomOut.TabIndex = 11
        Me.MapZoomOut.Text = "-"
        Me.MapZoomOut.UseVisualStyleBackColor = True
        '
        'ZoomLB
        '
        Me.ZoomLB.AutoSize = True
        Me.ZoomLB.Location = New System.Drawing.Point(8, 142)
        Me.ZoomLB.Name = "ZoomLB"
        Me.ZoomLB.Size = New System.Drawing.Size(40, 13)
        Me.ZoomLB.TabIndex = 12
        Me.ZoomLB.Text = "Zoom: "
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(113, 188)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Lng"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Lat"
        '
        'MapLngTB
        '
        Me.MapLngTB.Location = New System.Drawing.Point(116, 204)
        Me.MapLngTB.Name = "MapLngTB"
        Me.MapLngTB.Size = New System.Drawing.Size(105, 20)
        Me.MapLngTB.TabIndex = 7
        '
        'MapLatTB
        '
        Me.MapLatTB.Location = New System.Drawing.Point(6, 204)
        Me.MapLatTB.Name = "MapLatTB"
        Me.MapLatTB.Size = New System.Drawing.Size(105, 20)
        Me.MapLatTB.TabIndex = 6
        '
        'MapSaveBTN
        '
        Me.MapSaveBTN.Location = New System.Drawing.Point(157, 272)
        Me.MapSaveBTN.Name = "MapSaveBTN"
        Me.MapSaveBTN.Size = New System.Drawing.Size(56, 23)
        Me.MapSaveBTN.TabIndex = 5
        Me.MapSaveBTN.Text = "Save"
        Me.MapSaveBTN.UseVisualStyleBackColor = True
        '
        'RemoveCurrentMapBTN
        '
        Me.RemoveCurrentMapBTN.Location = New System.Drawing.Point(6, 46)
        Me.RemoveCurrentMapBTN.Name = "RemoveCurrentMapBTN"
        Me.RemoveCurrentMapBTN.Size = New System.Drawing.Size(104, 23)
        Me.RemoveCurrentMapBTN.TabIndex = 4
        Me.RemoveCurrentMapBTN.Text = "Remove Current"
        Me.RemoveCurrentMapBTN.UseVisualStyleBackColor = True
        '
        'AddNewMapBTN
        '
        Me.AddNewMapBTN.Location = New System.Drawing.Point(116, 46)
        Me.AddNewMapBTN.Name = "AddNewMapBTN"
        Me.AddNewMapBTN.Size = New System.Drawing.Size(104, 23)
        Me.AddNewMapBTN.TabIndex = 3
        Me.AddNewMapBTN.Text = "Add New"
        Me.AddNewMapBTN.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 1
        '
        'MapList
        '
        Me.MapList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapList.FormattingEnabled = True
        Me.MapList.Location = New System.Drawing.Point(6, 19)
        Me.MapList.Name = "MapList"
        Me.MapList.Size = New System.Drawing.Size(214, 21)
        Me.MapList.TabIndex = 0
        '
        'MapType
        '
        Me.MapType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapType.FormattingEnabled = True
        Me.MapType.Items.AddRange(New Object() {"Map", "Satellite", "Hybrid"})
        Me.MapType.Location = New System.Drawing.Point(115, 19)
        Me.MapType.Name = "MapType"
        Me.MapType.Size = New System.Drawing.Size(102, 21)
        Me.MapType.TabIndex = 62
        '
        'MapProvider
        '
        Me.MapProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MapProvider.FormattingEnabled = True
        Me.MapProvider.Items.AddRange(New Object() {"Google", "Bing"})
        Me.MapProvider.Location = New System.Drawing.Point(6, 19)
        Me.MapProvider.Name = "MapProvider"
        Me.MapProvider.Size = New System.Drawing.Size(102, 21)
        Me.MapProvider.TabIndex = 60
        '
        'ZonesGroupBox
        '
        Me.ZonesGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ZonesGroupBox.Controls.Add(Me.PointDownBTN)
        Me.ZonesGroupBox.Controls.Add(Me.PointUpBTN)
        Me.ZonesGroupBox.Controls.Add(Me.ZoneRenameBTN)
        Me.ZonesGroupBox.Controls.Add(Me.Label8)
        Me.ZonesGroupBox.Controls.Add(Me.ZoneTypeLB)
        Me.ZonesGroupBox.Controls.Add(Me.BlueWhenSafeBTN)
        Me.ZonesGroupBox.Controls.Add(Me.LinkedZoneLB)
        Me.ZonesGroupBox.Controls.Add(Me.Label7)
        Me.ZonesGroupBox.Controls.Add(Me.RemovePointBTN)
        Me.ZonesGroupBox.Controls.Add(Me.ZonesSaveBTN)
        Me.ZonesGroupBox.Controls.Add(Me.AddPointBTN)
        Me.ZonesGroupBox.Controls.Add(Me.ZonesDoneBTN)
        Me.ZonesGroupBox.Controls.Add(Me.ZonesRemoveBTN)
        Me.ZonesGroupBox.Controls.Add(Me.ZonePointsList)
        Me.ZonesGroupBox.Controls.Add(Me.ZonesAddBtn)
        Me.ZonesGroupBox.Controls.Add(Me.ZonesListCB)
        Me.ZonesGroupBox.Location = New System.Drawing.Point(838, 68)
        Me.ZonesGroupBox.Name = "ZonesGroupBox"
        Me.ZonesGroupBox.Size = New System.Drawing.Size(226, 570)
        Me.ZonesGroupBox.TabIndex = 1
        Me.ZonesGroupBox.TabStop = False
        Me.ZonesGroupBox.Text = "Zones"
        '
        'PointDownBTN
        '
        Me.PointDownBTN.Font = New System.Drawing.Font("Wingdings 3", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.PointDownBTN.Location = New System.Drawing.Point(38, 541)
        Me.PointDownBTN.Name = "PointDownBTN"
        Me.PointDownBTN.Size = New System.Drawing.Size(26, 23)
        Me.PointDownBTN.TabIndex = 36
        Me.PointDownBTN.Text = "¼"
        Me.PointDownBTN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PointDownBTN.UseVisualStyleBackColor = True
        '
        'PointUpBTN
        '
        Me.PointUpBTN.Font = New System.Drawing.Font("Wingdings 3", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.PointUpBTN.Location = New System.Drawing.Point(6, 541)
        Me.PointUpBTN.Name = "PointUpBTN"
        Me.PointUpBTN.Size = New System.Drawing.Size(26, 23)
        Me.PointUpBTN.TabIndex = 35
        Me.PointUpBTN.Text = "»"
        Me.PointUpBTN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.PointUpBTN.UseVisualStyleBackColor = True
        '
        'ZoneRenameBTN
        '
        Me.ZoneRenameBTN.Location = New System.Drawing.Point(116, 72)
        Me.ZoneRenameBTN.Name = "ZoneRenameBTN"
        Me.ZoneRenameBTN.Size = New System.Drawing.Size(104, 23)
        Me.ZoneRenameBTN.TabIndex = 22
        Me.ZoneRenameBTN.Text = "Rename Zone"
        Me.ZoneRenameBTN.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Zone Type"
        '
        'ZoneTypeLB
        '
        Me.ZoneTypeLB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZoneTypeLB.FormattingEnabled = True
        Me.ZoneTypeLB.Location = New System.Drawing.Point(75, 101)
        Me.ZoneTypeLB.Name = "ZoneTypeLB"
        Me.ZoneTypeLB.Size = New System.Drawing.Size(148, 21)
        Me.ZoneTypeLB.TabIndex = 33
        '
        'BlueWhenSafeBTN
        '
        Me.BlueWhenSafeBTN.AutoSize = True
        Me.BlueWhenSafeBTN.Location = New System.Drawing.Point(13, 189)
        Me.BlueWhenSafeBTN.Name = "BlueWhenSafeBTN"
        Me.BlueWhenSafeBTN.Size = New System.Drawing.Size(207, 17)
        Me.BlueWhenSafeBTN.TabIndex = 32
        Me.BlueWhenSafeBTN.Text = "Send Blue when Entering Safety Zone"
        Me.BlueWhenSafeBTN.UseVisualStyleBackColor = True
        '
        'LinkedZoneLB
        '
        Me.LinkedZoneLB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LinkedZoneLB.FormattingEnabled = True
        Me.LinkedZoneLB.Location = New System.Drawing.Point(55, 162)
        Me.LinkedZoneLB.Name = "LinkedZoneLB"
        Me.LinkedZoneLB.Size = New System.Drawing.Size(165, 21)
        Me.LinkedZoneLB.TabIndex = 31
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 166)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Link To:"
        '
        'RemovePointBTN
        '
        Me.RemovePointBTN.Location = New System.Drawing.Point(116, 210)
        Me.RemovePointBTN.Name = "RemovePointBTN"
        Me.RemovePointBTN.Size = New System.Drawing.Size(104, 23)
        Me.RemovePointBTN.TabIndex = 23
        Me.RemovePointBTN.Text = "Remove Point"
        Me.RemovePointBTN.UseVisualStyleBackColor = True
        '
        'ZonesSaveBTN
        '
        Me.ZonesSaveBTN.Location = New System.Drawing.Point(102, 541)
        Me.ZonesSaveBTN.Name = "ZonesSaveBTN"
        Me.ZonesSaveBTN.Size = New System.Drawing.Size(56, 23)
        Me.ZonesSaveBTN.TabIndex = 22
        Me.ZonesSaveBTN.Text = "Save"
        Me.ZonesSaveBTN.UseVisualStyleBackColor = True
        '
        'AddPointBTN
        '
        Me.AddPointBTN.Location = New System.Drawing.Point(6, 210)
        Me.AddPointBTN.Name = "AddPointBTN"
        Me.AddPointBTN.Size = New System.Drawing.Size(104, 23)
        Me.AddPointBTN.TabIndex = 21
        Me.AddPointBTN.Text = "Add Point"
        Me.AddPointBTN.UseVisualStyleBackColor = True
        '
        'ZonesDoneBTN
        '
        Me.ZonesDoneBTN.Location = New System.Drawing.Point(164, 541)
        Me.ZonesDoneBTN.Name = "ZonesDoneBTN"
        Me.ZonesDoneBTN.Size = New System.Drawing.Size(56, 23)
        Me.ZonesDoneBTN.TabIndex = 20
        Me.ZonesDoneBTN.Text = "Done"
        Me.ZonesDoneBTN.UseVisualStyleBackColor = True
        '
        'ZonesRemoveBTN
        '
        Me.ZonesRemoveBTN.Location = New System.Drawing.Point(6, 46)
        Me.ZonesRemoveBTN.Name = "ZonesRemoveBTN"
        Me.ZonesRemoveBTN.Size = New System.Drawing.Size(104, 23)
        Me.ZonesRemoveBTN.TabIndex = 19
        Me.ZonesRemoveBTN.Text = "Remove Current"
        Me.ZonesRemoveBTN.UseVisualStyleBackColor = True
        '
        'ZonePointsList
        '
        Me.ZonePointsList.AllowDrop = True
        Me.ZonePointsList.AutoArrange = False
        Me.ZonePointsList.FullRowSelect = True
        Me.ZonePointsList.HideSelection = False
        Me.ZonePointsList.Location = New System.Drawing.Point(1, 239)
        Me.ZonePointsList.MultiSelect = False
        Me.ZonePointsList.Name = "ZonePointsList"
        Me.ZonePointsList.Size = New System.Drawing.Size(224, 296)
        Me.ZonePointsList.TabIndex = 0
        Me.ZonePointsList.UseCompatibleStateImageBehavior = False
        '
        'ZonesAddBtn
        '
        Me.ZonesAddBtn.Location = New System.Drawing.Point(116, 46)
        Me.ZonesAddBtn.Name = "ZonesAddBtn"
        Me.ZonesAddBtn.Size = New System.Drawing.Size(104, 23)
        Me.ZonesAddBtn.TabIndex = 18
        Me.ZonesAddBtn.Text = "Add New"
        Me.ZonesAddBtn.UseVisualStyleBackColor = True
        '
        'ZonesListCB
        '
        Me.ZonesListCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ZonesListCB.FormattingEnabled = True
        Me.ZonesListCB.Location = New System.Drawing.Point(6, 19)
        Me.ZonesListCB.Name = "ZonesListCB"
        Me.ZonesListCB.Size = New System.Drawing.Size(214, 21)
        Me.ZonesListCB.TabIndex = 17
        '
        'GMap2
        '
        Me.GMap2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GMap2.AutoSize = True
        Me.GMap2.Bearing = 0!
        Me.GMap2.CanDragMap = True
        Me.GMap2.Cursor = System.Windows.Forms.Cursors.Default
        Me.GMap2.EmptyTileColor = System.Drawing.Color.Navy
        Me.GMap2.GrayScaleMode = False
        Me.GMap2.HelperLineOption = GMap.NET.WindowsForms.HelperLineOptions.DontShow
        Me.GMap2.LevelsKeepInMemory = 5
        Me.GMap2.Location = New System.Drawing.Point(12, 12)
        Me.GMap2.MarkersEnabled = True
        Me.GMap2.MaxZoom = 20
        Me.GMap2.MinZoom = 2
        Me.GMap2.MouseWheelZoomEnabled = True
        Me.GMap2.MouseWheelZoomType = GMap.NET.MouseWheelZoomType.MousePositionAndCenter
        Me.GMap2.Name = "GMap2"
        Me.GMap2.NegativeMode = False
        Me.GMap2.PolygonsEnabled = True
        Me.GMap2.RetryLoadTile = 0
        Me.GMap2.RoutesEnabled = True
        Me.GMap2.ScaleMode = GMap.NET.WindowsForms.ScaleModes.[Integer]
        Me.GMap2.SelectedAreaFillColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.GMap2.ShowTileGridLines = False
        Me.GMap2.Size = New System.Drawing.Size(1052, 626)
        Me.GMap2.TabIndex = 2
        Me.GMap2.Zoom = 2.0R
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.MapType)
        Me.GroupBox3.Controls.Add(Me.MapProvider)
        Me.GroupBox3.Location = New System.Drawing.Point(1070, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(226, 50)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Map Type"
        '
        'Configure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1308, 650)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ZonesGroupBox)
        Me.Controls.Add(Me.MapsGroupBox)
        Me.Controls.Add(Me.GMap2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Configure"
        Me.Text = "Configure Car Tracking By Lorvono Timing Services"
        Me.MapsGroupBox.ResumeLayout(False)
        Me.MapsGroupBox.PerformLayout()
        CType(Me.MapBearing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ZonesGroupBox.ResumeLayout(False)
        Me.ZonesGroupBox.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MapsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MapList As System.Windows.Forms.ComboBox
    Friend WithEvents ZonesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RemoveCurrentMapBTN As System.Windows.Forms.Button
    Friend WithEvents AddNewMapBTN As System.Windows.Forms.Button
    Friend WithEvents AddPointBTN As System.Windows.Forms.Button
    Friend WithEvents ZonesDoneBTN As System.Windows.Forms.Button
    Friend WithEvents ZonesRemoveBTN As System.Windows.Forms.Button
    Friend WithEvents ZonePointsList As System.Windows.Forms.ListView
    Friend WithEvents ZonesAddBtn As System.Windows.Forms.Button
    Friend WithEvents ZonesListCB As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RemovePointBTN As System.Windows.Forms.Button
    Friend WithEvents ZonesSaveBTN As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ZoneTypeLB As System.Windows.Forms.ComboBox
    Friend WithEvents LinkedZoneLB As System.Windows.Forms.ComboBox
    Friend WithEvents BlueWhenSafeBTN As System.Windows.Forms.CheckBox
    Friend WithEvents MapProvider As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MapBearing As System.Windows.Forms.NumericUpDown
    Friend WithEvents MapZoomIn As System.Windows.Forms.Button
    Friend WithEvents MapZoomOut As System.Windows.Forms.Button
    Friend WithEvents ZoomLB As System.Windows.Forms.Label
    Friend WithEvents MapType As System.Windows.Forms.ComboBox
    Friend WithEvents EditZonesBTN As System.Windows.Forms.Button
    Friend WithEvents LoadOnStartCB As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MapLngTB As System.Windows.Forms.TextBox
    Friend WithEvents MapLatTB As System.Windows.Forms.TextBox
    Friend WithEvents MapSaveBTN As System.Windows.Forms.Button
    Friend WithEvents GMap2 As GMap.NET.WindowsForms.GMapControl
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RenameMapBTN As System.Windows.Forms.Button
    Friend WithEvents ZoneRenameBTN As System.Windows.Forms.Button
    Friend WithEvents PointDownBTN As System.Windows.Forms.Button
    Friend WithEvents PointUpBTN As System.Windows.Forms.Button
    Friend WithEvents ExportMapBTN As System.Windows.Forms.Button
    Friend WithEvents ImportMapBTN As System.Windows.Forms.Button
End Class
