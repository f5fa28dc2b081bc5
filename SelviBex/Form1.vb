' Main window of a live car-tracking map. X2 callbacks bring GPS, speed, flag acknowledgements and
' competitor data, and each is marshalled onto the UI thread, where a Driver with a map marker is
' created or updated in DriverList. After each move the driver's zone is looked up in the shared
' ZonesList, and CheckZoneFlag sends that zone's flag to the car's transponder only when the flag
' changes. Flag buttons arm CurrentFlag, which is then applied to one clicked zone or to the whole
' course, and the zone polygons are repainted. Form1_Load loads settings, offsets and zones, adds
' the overlays and subscribes the callbacks that everything else relies on, and Orbits data can
' also set flags and choose which car the map follows.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports MylapsSDK
Imports MylapsSDK.MylapsSDKLibrary
Imports MylapsSDK.Objects
Imports MylapsSDK.OnboardFeed
Imports FenteTia
Imports MelroRia

Public Class Form1
    Dim rnd As New Random
    ''' <summary>
    ''' Written to by every catch block and subscribed to X2 error and info logging in Form1_Load,
    ''' so it must be assigned before the form loads.
    ''' </summary>
    Public ErrorLog As LogWriter
    Private MapListLocation As String = ""
    Private ZoneListLocation As String = ""
    ''' <summary>
    ''' Supplies the data folder used for icons, offsets and settings. Several paths in Form1_Load
    ''' and GetClassImage read it without a null check.
    ''' </summary>
    Public Registration As RegPlug
    Public X2Master As X2Connection = New X2Connection("FenteTia")
    Public OrbitsMaster As New OrbitsConnection
    Public AppVersion As String = ""
    ''' <summary>
    ''' Shared so the nested Driver class and other code can reach the same zone polygons. Zone
    ''' fills are repainted through this overlay when flags change.
    ''' </summary>
    Public Shared ZonesOverlay As New GMapOverlay("ZonesOverlay")
    ''' <summary>
    ''' Shared list of active zones, rebuilt by LoadZones from CurrentMap. Driver.UpdateSection
    ''' reads it to find the section a car is in.
    ''' </summary>
    Private Shared ZonesList As List(Of Zone) = New List(Of Zone)
    Private CarMarkersOverlay As GMapOverlay = New GMapOverlay("CarMarkersOverlay")
    Private DriverList As List(Of Driver) = New List(Of Driver)
    ''' <summary>
    ''' Guards DriverList and the Driver objects in it, because X2 callbacks can arrive on worker
    ''' threads while UI handlers walk the same list.
    ''' </summary>
    Private DriverListLock As Object = New Object
    Private RoutesOverlay As GMapOverlay = New GMapOverlay("RoutesOverlay")
    Private RoutesList As List(Of GMapRoute) = New List(Of GMapRoute)
    Private TempOverlay As GMapOverlay = New GMapOverlay("TestOverlay")
    Private TempPolygon As GMapPolygon
    Private marker As GMarkerGoogle
    Dim AppSettingsLocation As String = ""
    Private AppSettings As SelviBexSettings
    Private CurrentMap As Maps
    Private OffsetList As List(Of TransponderOffsets)
    Public LogWindow As LogViewer = New LogViewer()
    ''' <summary>
    ''' Transponder the map recentres on whenever that car moves. Right-click on the map restores
    ''' this initial value, and UpdateLeader or the Follow menu item replace it.
    ''' </summary>
    Private FollowedRacelink As UInt32 = &HFFFFFFFFUI
    ''' <summary>
    ''' Mirrors GMap1.Zoom so the zoom buttons can step it one level at a time. OnMapZoomChanged
    ''' resynchronises it after mouse-wheel zooms.
    ''' </summary>
    Private zoom As Integer = 16
    Private isFullscreen As Boolean = False
    ''' <summary>
    ''' The flag that is armed but not yet applied. Flag buttons set it, and it is then painted onto
    ''' a clicked zone, onto all zones by Full Course, or sent directly to cars when no map is
    ''' loaded.
    ''' </summary>
    Private CurrentFlag As Flag = Flag.Unknown
    ''' <summary>
    ''' Chooses a car's flag from the zone it is in and sends it only on change, so a car sitting in
    ''' one zone does not get the same flag resent on every GPS update.
    ''' </summary>
    Private Sub CheckZoneFlag(ByRef Driver As Driver)
        SyncLock (DriverListLock)
            ' VB gives And higher precedence than Or, so this reads as (in a section and not
            ' ignored) or no map loaded. With no map, every driver gets the armed CurrentFlag
            ' whatever its section.
            If Driver.CurrentSection <> "None" And Driver.IsIgnored = False Or CurrentMap Is Nothing Then
                Dim NewFlag As Flag
                If CurrentMap IsNot Nothing Then
                    ' Scans from the end and stops at the first zone whose name matches the car's
                    ' section. The order only matters when two zones share a name.
                    For Z = ZonesList.Count - 1 To 0 Step -1
                        If ZonesList(Z).Name = Driver.CurrentSection Then
                            ' Example: a car in safety zone A that is linked to section B paints B
                            ' yellow for everyone else, and the car itself is sent Blue.
                            If ZonesList(Z).ZoneType = ZoneType.Safety Then
                                SetZoneFlag(ZonesList(Z).LinkedSection, Flag.Yellow)
                                NewFlag = Flag.Blue
                                Exit For
                            Else
                                NewFlag = ZonesList(Z).Flag
                                Exit For
                            End If
                        End If
                    Next
                Else
                    NewFlag = CurrentFlag
                End If
                ' Driver.CurrentFlag starts as Black, so the first check after a marker is created
                ' sends a flag unless the chosen flag is also Black.
                If Driver.CurrentFlag <> NewFlag Then
                    X2Master.SendAFlag(Driver.Transponder, NewFlag)
                    Driver.CurrentFlag = NewFlag
                End If
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Rebuilds ZonesList from a track. With Boot the default track is used and the view is moved
    ''' to it; otherwise the track is the one named in MapPresetList. Nothing happens if settings
    ''' are not loaded yet.
    ''' </summary>
    Private Sub LoadZones(Optional Boot As Boolean = False)
        If AppSettings IsNot Nothing Then
            ZonesList.Clear()
            If Boot Then
                ' The preset combo has to be filled before FindString can select the default
                ' track's name in it.
                Me.LoadList()
                CurrentMap = AppSettings.GetDefaultTrack()
                If CurrentMap IsNot Nothing Then
                    GMap1.Position = CurrentMap.Location
                    MapBearing.Value = CurrentMap.Bearing
                    zoom = CurrentMap.Zoom
                    GMap1.Zoom = zoom
                    ' Clearing the text first lets SelectedIndex set the displayed text from the
                    ' list entry. FindString returns -1, which means no selection, when the name
                    ' is absent.
                    MapPresetList.Text = ""
                    MapPresetList.SelectedIndex = MapPresetList.FindString(CurrentMap.Name)
                End If
            Else
                CurrentMap = AppSettings.GetTrack(MapPresetList.Text)
            End If
            If CurrentMap IsNot Nothing Then
                For Z = 0 To (CurrentMap.ZoneList.Count - 1)
                    ' Zones without a polygon are skipped, so ZonesList can hold fewer entries
                    ' than the track's zone list.
                    If CurrentMap.ZoneList.Item(Z).Poly IsNot Nothing Then
                        ZonesList.Add(New Zone(CurrentMap.ZoneList.Item(Z).Poly, Flag.Unknown, CurrentMap.ZoneList.Item(Z).Name, CurrentMap.ZoneList.Item(Z).ZoneType, CurrentMap.ZoneList.Item(Z).LinkedZone))
                    End If
                Next
                ReloadZones()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refills both the zone combo box and the polygon overlay from ZonesList in reverse order, so
    ''' both show the same zones in the same order.
    ''' </summary>
    Private Sub ReloadZones()
        ZonelistCB.Items.Clear()
        ZonesOverlay.Polygons.Clear()
        For Z = ZonesList.Count - 1 To 0 Step -1
            ZonelistCB.Items.Add(ZonesList(Z).Name)
            ZonesOverlay.Polygons.Add(ZonesList(Z).Polygon)
        Next
        GMap1.Refresh()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Sets the default culture only for threads created after this point. It fixes the number
        ' and date formats used when parsing and showing values on those threads.
        Dim customeCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo("en-AU")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = customeCulture
        System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = customeCulture
        ' Hooks the connection's log and failed-flag notifications into this form before any
        ' connection is made, so early errors are not lost.
        X2Master.X2LogErrors.Add(AddressOf ErrorLog.WriteEx)
        X2Master.X2LogInfo.Add(AddressOf ErrorLog.WriteInfomationOnly)
        X2Master.X2NotifyFailedFlags.Add(AddressOf UpdateMissedFlagList)
        ' DirectoryExists returns a Boolean, and False compares equal to 0. The default icons are
        ' therefore copied only on the first run, when the CarIcons folder does not exist yet.
        If My.Computer.FileSystem.DirectoryExists(Registration._FileLocation + "\CarIcons") = 0 Then
            My.Computer.FileSystem.CreateDirectory(Registration._FileLocation + "\CarIcons")
            Dim SourceFolder As String = Application.StartupPath + "\DefaultIcons\"
            Dim ImageFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(SourceFolder)
            For Each filename As String In ImageFiles
                Dim ReturnImageFileName As String = Registration._FileLocation + "\CarIcons\" & Path.GetFileName(filename)
                My.Computer.FileSystem.CopyFile(filename, ReturnImageFileName)
            Next
        End If
        Dim FileLocation As String
        ' Fixed fallback path, replaced by the registration folder whenever Registration is set.
        FileLocation = "C:\Users\Operator\AppData\Roaming\FenteTia\CarTracking\TransponderOffsets.csv"
        If Registration IsNot Nothing Then
            FileLocation = Registration._FileLocation + "\TransponderOffsets.csv"
        End If
        ' Each line of the file is one offset, and an existing but empty file leaves OffsetList as
        ' Nothing. A missing file leaves it as it was, which is Nothing at start-up, so GPS
        ' positions are then used unchanged.
        If My.Computer.FileSystem.FileExists(FileLocation) Then
            Dim Offsets As List(Of String)
            Offsets = PRIRIMEXFileSystem.LoadArrayFromFile(FileLocation)
            If Offsets.Count > 0 Then
                If OffsetList Is Nothing Then
                    OffsetList = New List(Of TransponderOffsets)
                End If
                For Each A As String In Offsets
                    Dim Offset As New TransponderOffsets(A)
                    OffsetList.Add(Offset)
                Next
            Else
                OffsetList = Nothing
            End If
        End If

        If Registration IsNot Nothing Then
            AppSettingsLocation = Registration._FileLocation + "\AppSettings.dat"
        Else
            AppSettingsLocation = "C:\Users\Operator\AppData\Roaming\FenteTia\CarTracking\AppSettings.dat"
        End If
        ' If the executable's version cannot be read, AppVersion stays empty, and that empty value
        ' is what NeedsUpdate and the new settings receive.
        Try
            Dim assemblyInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Application.StartupPath + "\" + Registration._SoftwareName + ".exe")
            AppVersion = Version.Parse(assemblyInfo.FileVersion).ToString
        Catch ex As Exception
        End Try

        Me.AppSettings = Objects.LoadObject(AppSettingsLocation)
        If AppSettings IsNot Nothing Then
            ' Settings saved by a version that NeedsUpdate rejects are deleted, not migrated, so
            ' the defaults below replace them.
            If AppSettings.NeedsUpdate(AppVersion) Then
                My.Computer.FileSystem.DeleteFile(AppSettingsLocation)
                AppSettings = Nothing
            End If
        End If
        ' Builds and saves default settings when none loaded or the old ones were discarded. This
        ' guarantees AppSettings is non-null for the rest of the form.
        If AppSettings Is Nothing Then
            AppSettings = New SelviBexSettings
            AppSettings.Version = AppVersion
            AppSettings.ProxyEnable = False
            AppSettings.ProxyPort = 0
            AppSettings.ProxyServer = ""
            AppSettings.ServerIP = ""
            AppSettings.ServerUsername = ""
            AppSettings.ServerPassword = ""
            AppSettings.TrackList = New List(Of Maps)
            AppSettings.FileLocation = AppSettingsLocation
            Objects.SaveObject(AppSettingsLocation, AppSettings)
        End If
        KeyPreview = True
        CurrentMap = AppSettings.GetDefaultTrack
        Dim MyIP As String = PRIRIMEXNetwork.Network_MyIPv4.ToString
        UpdateProxy()
        ' A stored provider index outside the combo's range falls back to 0. A stored map type is
        ' reset only when it is negative.
        If AppSettings.MyMapProvider < 0 Or AppSettings.MyMapProvider > MapProvider.Items.Count - 1 Then
            AppSettings.MyMapProvider = 0
            MapProvider.SelectedIndex = 0
        Else
            MapProvider.SelectedIndex = AppSettings.MyMapProvider
        End If
        If AppSettings.MyMapType < 0 Then
            AppSettings.MyMapType = 0
            MapType.SelectedIndex = 0
        Else
            MapType.SelectedIndex = AppSettings.MyMapType
        End If
        ' The change handlers are attached only after the saved indexes are applied, so restoring
        ' them does not fire MapOptions_SelectedIndexChanged, reload the map and re-save settings.
        AddHandler MapProvider.SelectedIndexChanged, AddressOf MapOptions_SelectedIndexChanged
        AddHandler MapType.SelectedIndexChanged, AddressOf MapOptions_SelectedIndexChanged
        If AppSettings.ServerIP <> "" Then
            X2ServerIP.Text = AppSettings.ServerIP
        End If
        If AppSettings.ServerUsername <> "" Then
            X2ServerUsername.Text = AppSettings.ServerUsername
        End If
        If AppSettings.ServerPassword <> "" Then
            X2ServerPassword.Text = AppSettings.ServerPassword
        End If
        ' ServerAndCache lets tiles come from the server and be kept in the local cache.
        Singleton(Of GMaps).Instance.Mode = AccessMode.ServerAndCache
        GMap1.MapProvider = ChangeMapProvider(MapProvider.SelectedIndex, MapType.SelectedIndex)
        GMap1.Position = New GMap.NET.PointLatLng(0, 0)
        GMap1.IgnoreMarkerOnMouseWheel = True
        GMap1.ShowCenter = False

        ' Overlays are drawn in the order they are added, so car markers sit above zone polygons.
        ' ClearMap_Click and MapPresetLoad_Click re-add them in the same order.
        GMap1.Overlays.Add(ZonesOverlay)
        GMap1.Overlays.Add(CarMarkersOverlay)
        GMap1.Overlays.Add(TempOverlay)
        GMap1.Overlays.Add(RoutesOverlay)
        ' Loading zones after the overlays are attached makes the polygons added by ReloadZones
        ' appear on the map straight away.
        LoadZones(True)
        X2Master.X2NotifyRfTransponderGpsInfo.Add(AddressOf NotifyRfTransponderGpsInfo)
        X2Master.X2NotifyRfTransponderSpeedInfo.Add(AddressOf NotifyRfTransponderSpeedInfo)
        X2Master.X2NotifyAckFlags.Add(AddressOf UpdateMarkerFlag)
        X2Master.X2NotifyCompetitor.Add(AddressOf NotifyCompetitor)

        ' Pushes the saved lighting, timeout, auto-flag, refresh and course-mode options to the X2
        ' connection before any flags are sent.
        X2Master.SetBrightness(AppSettings.Brightness)
        X2Master.SetTimeouts(AppSettings.Timeouts)
        X2Master.SetEnabled(AppSettings.AutoFlag)
        X2Master.SetRefreshRate(AppSettings.X2UpdateFreq)
        X2Master.SetSingleCar(Not AppSettings.FullCourse, AppSettings.WhiteLaps)
        OrbitsMaster.KeepConnectionAlive(AppSettings.OrbitsKeepConnected)
        If AppSettings.OrbitsKeepConnected = True Then
            OrbitsMaster.Connect(AppSettings.OrbitsIP)
        End If


        ' Configures the failed-flag list with four columns. AddItem fills them from
        ' comma-separated Name, Time, Flag and Retries fields.
        DroppedMsgLB.View = View.Details
        DroppedMsgLB.GridLines = True
        DroppedMsgLB.FullRowSelect = True
        DroppedMsgLB.Columns.Add("Name", 110, HorizontalAlignment.Left)
        DroppedMsgLB.Columns.Add("Time", 65, HorizontalAlignment.Left)
        DroppedMsgLB.Columns.Add("Flag", 55, HorizontalAlignment.Left)
        DroppedMsgLB.Columns.Add("Retries", 48, HorizontalAlignment.Left)
        ' Orbits forwarding starts switched off whatever the checkbox shows, until EnableOrbits
        ' changes.
        EnableOrbitsToLightBar(False)

    End Sub

    Private Sub EnableOrbits_CheckedChanged(sender As Object, e As EventArgs) Handles EnableOrbits.CheckedChanged
        EnableOrbitsToLightBar(EnableOrbits.Checked)
        FollowLeaderCB.Enabled = EnableOrbits.Checked
    End Sub

    ''' <summary>
    ''' Adds or removes this form's Orbits subscriptions. Delegates made with AddressOf compare
    ''' equal when they point at the same method and target, so the Contains checks stop the same
    ''' handler being added twice.
    ''' </summary>
    Private Sub EnableOrbitsToLightBar(Enable As Boolean)
        If Enable Then
            If OrbitsMaster.FNotify.Contains(AddressOf Me.OTLBDataIn) = False Then
                OrbitsMaster.FNotify.Add(AddressOf Me.OTLBDataIn)
            End If
            If OrbitsMaster.SendWhiteFlag.Contains(AddressOf X2Master.SingleCarFlagQueue) = False Then
                OrbitsMaster.SendWhiteFlag.Add(AddressOf X2Master.SingleCarFlagQueue)
            End If
            ' The leader feed is subscribed only when Follow Leader is also ticked.
            ' FollowLeaderCB_CheckedChanged handles the opposite order of ticking.
            If OrbitsMaster.LeaderNotify.Contains(AddressOf UpdateLeader) = False And FollowLeaderCB.Checked Then
                OrbitsMaster.LeaderNotify.Add(AddressOf UpdateLeader)
            End If
        Else
            If OrbitsMaster.FNotify.Contains(AddressOf Me.OTLBDataIn) Then
                OrbitsMaster.FNotify.Remove(AddressOf Me.OTLBDataIn)
            End If
            If OrbitsMaster.SendWhiteFlag.Contains(AddressOf X2Master.SingleCarFlagQueue) Then
                OrbitsMaster.SendWhiteFlag.Remove(AddressOf X2Master.SingleCarFlagQueue)
            End If
            If OrbitsMaster.LeaderNotify.Contains(AddressOf UpdateLeader) Then
                OrbitsMaster.LeaderNotify.Remove(AddressOf UpdateLeader)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes a comma-separated Orbits record and uses field 4 as the flag and field 0 as the lap
    ''' count. A record with fewer than five fields throws and is ignored by the empty catch.
    ''' </summary>
    Public Sub OTLBDataIn(FString As String)
        Try
            If EnableOrbits.Checked Then
                Dim Result() As String
                Result = Split(FString, ",")
                X2Master.SetFlag(Result(4))
                X2Master.SetLaps(Result(0))
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Maps the two combo indexes to a tile provider: provider 0 is Google and 1 is Bing, and type
    ''' 0, 1 and 2 give road, satellite and hybrid. Any other pair, for example provider 1 with type
    ''' 5, keeps the Google road default.
    ''' </summary>
    Public Function ChangeMapProvider(provider As Integer, type As Integer) As GMapProvider
        ChangeMapProvider = GoogleMapProvider.Instance
        If provider = 0 Then
            If type = 0 Then
                ChangeMapProvider = GoogleMapProvider.Instance
            ElseIf type = 1 Then
                ChangeMapProvider = GoogleSatelliteMapProvider.Instance
            ElseIf type = 2 Then
                ChangeMapProvider = GoogleHybridMapProvider.Instance
            End If
        ElseIf provider = 1 Then
            If type = 0 Then
                ChangeMapProvider = BingMapProvider.Instance
            ElseIf type = 1 Then
                ChangeMapProvider = BingSatelliteMapProvider.Instance
            ElseIf type = 2 Then
                ChangeMapProvider = BingHybridMapProvider.Instance
            End If
        End If

    End Function
    ''' <summary>
    ''' Drops every car marker by replacing CarMarkersOverlay and clearing DriverList, then reloads
    ''' the selected preset's zones. Markers are rebuilt as new GPS updates arrive.
    ''' </summary>
    Private Sub ClearMap_Click(sender As Object, e As EventArgs) Handles ClearMapToolStripMenuItem1.Click
        GMap1.Overlays.Remove(CarMarkersOverlay)
        GMap1.Overlays.Remove(ZonesOverlay)
        GMap1.Overlays.Remove(TempOverlay)
        GMap1.Overlays.Remove(RoutesOverlay)

        ' A new overlay object is used rather than clearing the old one. The overlays are removed
        ' and re-added above so the draw order stays zones, cars, temp, routes.
        CarMarkersOverlay = New GMapOverlay("CarMarkers")

        GMap1.Overlays.Add(ZonesOverlay)
        GMap1.Overlays.Add(CarMarkersOverlay)
        GMap1.Overlays.Add(TempOverlay)
        GMap1.Overlays.Add(RoutesOverlay)
        ' LoadZones(False) reads the track named in MapPresetList, which is the track the user
        ' selected last.
        LoadZones(False)
        DriverList.Clear()
        UpdateZonesOverlay()
        GMap1.ReloadMap()
    End Sub

    Private Sub Gmapdisplay_OnClick(item As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap1.Click
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim Lat As Double = GMap1.FromLocalToLatLng(e.X, e.Y).Lat
            Dim lng As Double = GMap1.FromLocalToLatLng(e.X, e.Y).Lng
            Console.WriteLine(String.Format("{0}, {1} ", Lat, lng))
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Right-click stops map tracking: the followed transponder is reset to its initial
            ' value and Follow Leader is unticked, which also removes the leader subscription.
            FollowedRacelink = &HFFFFFFFFUI
            FollowLeaderCB.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Builds a fresh context menu on each right-click. Each item's Tag carries the marker's Tag,
    ''' which is the transponder number set in UpdateMarker, so the handlers know which car was
    ''' clicked.
    ''' </summary>
    Private Sub Gmapdisplay_OnMarkerClick(ByVal item As GMapMarker, ByVal e As MouseEventArgs) Handles GMap1.OnMarkerClick
        Console.WriteLine(String.Format("Marker {0} was clicked.", item.Tag))
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim cms As New ContextMenuStrip

            ' hide item event
            Dim item1 As ToolStripItem = cms.Items.Add("Hide")
            item1.Tag = item.Tag
            AddHandler item1.Click, AddressOf Me.HideRacelink

            ' ignore and hide item event
            Dim item3 As ToolStripItem = cms.Items.Add("Hide and Ignore")
            item3.Tag = item.Tag
            AddHandler item3.Click, AddressOf Me.IgnoreRacelink

            ' flag item event
            Dim item2 As ToolStripItem = cms.Items.Add("Send Custom Flag")
            item2.Tag = item.Tag
            AddHandler item2.Click, AddressOf Me.SendRacelinkFlag

            ' can item event
            Dim item4 As ToolStripItem = cms.Items.Add("Send CAN Message")
            item4.Tag = item.Tag
            AddHandler item4.Click, AddressOf Me.SendRacelinkCAN

            ' Follow item event
            Dim item5 As ToolStripItem = cms.Items.Add("Follow Racelink")
            item5.Tag = item.Tag
            AddHandler item5.Click, AddressOf Me.FollowRacelink

            ' ... just show it ...
            cms.Show(GMap1, e.Location)
        End If
    End Sub
    ''' <summary>
    ''' Hides the marker but keeps updating it and sending flags. IgnoreRacelink also stops flags,
    ''' and ListAllRacelinks undoes both.
    ''' </summary>
    Private Sub HideRacelink(ByVal sender As Object, ByVal e As EventArgs)
        Dim RacelinkNum As Integer = CType(sender, ToolStripMenuItem).Tag
        Console.WriteLine(String.Format("Hide Racelink {0}.", RacelinkNum))
        Dim CarMarker As Driver
        ' DriverList is read here without DriverListLock, unlike the callback paths further down.
        CarMarker = DriverList.Find(Function(p) p.Transponder = RacelinkNum)
        If CarMarker IsNot Nothing Then
            CarMarker.IsHidden = True
        End If
    End Sub
    Private Sub IgnoreRacelink(ByVal sender As Object, ByVal e As EventArgs)
        Dim RacelinkNum As Integer = CType(sender, ToolStripMenuItem).Tag
        Console.WriteLine(String.Format("Ignore Racelink {0}.", RacelinkNum))
        Dim CarMarker As Driver
        CarMarker = DriverList.Find(Function(p) p.Transponder = RacelinkNum)
        If CarMarker IsNot Nothing Then
            CarMarker.IsHidden = True
            ' Ignored drivers fail the section test in CheckZoneFlag, so they receive no further
            ' zone flags while a map is loaded.
            CarMarker.IsIgnored = True
        End If
    End Sub
    Private Sub SendRacelinkFlag(ByVal sender As Object, ByVal e As EventArgs)
        Dim RacelinkNum As Integer = CType(sender, ToolStripMenuItem).Tag
        Console.WriteLine(String.Format("Send Racelink {0} Flag.", RacelinkNum))
        ' The dialog borrows the shared X2 connection only while it is open. The Finally clears
        ' the reference and disposes the dialog even if ShowDialog throws.
        Dim FlagEvent As New SendSingleFlag()
        Try
            FlagEvent.X2Master = X2Master
            FlagEvent.TransponderNo = RacelinkNum
            FlagEvent.ShowDialog()
        Finally
            FlagEvent.X2Master = Nothing
            FlagEvent.Dispose()
        End Try
    End Sub
    Private Sub SendRacelinkCAN(ByVal sender As Object, ByVal e As EventArgs)
        Dim RacelinkNum As Integer = CType(sender, ToolStripMenuItem).Tag
        Console.WriteLine(String.Format("Send Racelink {0} CAN.", RacelinkNum))
        Dim CANDialog As New CANMessage()
        Try
            CANDialog.X2Master = X2Master
            CANDialog.TransponderNo = RacelinkNum
            CANDialog.ShowDialog()
        Finally
            CANDialog.X2Master = Nothing
            CANDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Only a car that already has a marker can be followed. UpdateMarker recentres the map on that
    ''' car's next position.
    ''' </summary>
    Private Sub FollowRacelink(ByVal sender As Object, ByVal e As EventArgs)
        Dim RacelinkNum As Integer = CType(sender, ToolStripMenuItem).Tag
        Console.WriteLine(String.Format("Follow Racelink {0}.", RacelinkNum))
        Dim CarMarker As Driver
        CarMarker = DriverList.Find(Function(p) p.Transponder = RacelinkNum)
        If CarMarker IsNot Nothing Then
            FollowedRacelink = CarMarker.Transponder
        End If
    End Sub

    ''' <summary>
    ''' Steps one level at a time, and at MaxZoom it just resyncs the field. For example, at zoom 16
    ''' a click sets 17 on both the field and the map.
    ''' </summary>
    Private Sub MapZoomIn_Click(sender As Object, e As EventArgs) Handles MapZoomIn.Click
        If zoom <> GMap1.MaxZoom Then
            zoom += 1
            GMap1.Zoom = zoom
        Else
            zoom = GMap1.Zoom
        End If
    End Sub

    Private Sub MapZoomOut_Click(sender As Object, e As EventArgs) Handles MapZoomOut.Click
        If zoom <> GMap1.MinZoom Then
            zoom -= 1
            GMap1.Zoom = zoom
        Else
            zoom = GMap1.Zoom
        End If
    End Sub

    ''' <summary>
    ''' Keeps the zoom field in step with zoom changes from the mouse wheel, so the next button
    ''' press steps from the actual level.
    ''' </summary>
    Private Sub Gmapdisplay_OnMapZoomChanged() Handles GMap1.OnMapZoomChanged
        Label1.Text = "Zoom: " & GMap1.Zoom
        If zoom <> GMap1.Zoom Then zoom = GMap1.Zoom
    End Sub
    Private Delegate Sub UpdateMarkerSpeedDelagate(RfTransponderId As UInt32, SpeedValid As Boolean, Speed As Double)
    ''' <summary>
    ''' Invalid speed readings are dropped before any UI work. Valid ones are marshalled to the
    ''' map's UI thread, and the call then re-enters this method.
    ''' </summary>
    Private Sub UpdateMarkerSpeed(ByVal RfTransponderId As UInt32, ByVal SpeedValid As Boolean, ByVal Speed As Double)
        If SpeedValid = True Then
            Try
                If GMap1.InvokeRequired Then
                    GMap1.Invoke(New UpdateMarkerSpeedDelagate(AddressOf UpdateMarkerSpeed), RfTransponderId, SpeedValid, Speed)
                Else
                    Dim CarMarker As Driver
                    ' The lookup and the update take the lock separately, so the lock is never
                    ' held across the Invoke above.
                    SyncLock (DriverListLock)
                        CarMarker = DriverList.Find(Function(p) p.Transponder = RfTransponderId)
                    End SyncLock
                    If CarMarker IsNot Nothing Then
                        SyncLock (DriverListLock)
                            CarMarker.UpdateSpeed(Speed)
                        End SyncLock
                    End If
                End If
            Catch ex As Exception
                ErrorLog.WriteEx(ex)
            End Try
        End If
    End Sub
    Private Delegate Sub UpdateMarkerFlagDelagate(RfTransponderId As UInt32, FlagAck As Flag)
    ''' <summary>
    ''' Called when X2 acknowledges a flag. It recolours the car's marker through Driver.UpdateFlag
    ''' on the UI thread.
    ''' </summary>
    Private Sub UpdateMarkerFlag(ByVal RfTransponderId As UInt32, ByVal FlagAck As Flag)
        Try
            If GMap1.InvokeRequired Then
                GMap1.Invoke(New UpdateMarkerFlagDelagate(AddressOf UpdateMarkerFlag), RfTransponderId, FlagAck)
            Else
                Dim CarMarker As Driver
                SyncLock (DriverListLock)
                    CarMarker = DriverList.Find(Function(p) p.Transponder = RfTransponderId)
                End SyncLock
                If CarMarker IsNot Nothing Then
                    SyncLock (DriverListLock)
                        CarMarker.UpdateFlag(FlagAck)
                    End SyncLock
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try
    End Sub
    Private Delegate Sub UpdateMarkerNameDelagate(TempCompetitor As Competitor)
    ''' <summary>
    ''' Matches a competitor to a marker by its RF, main or backup transponder, so a competitor
    ''' update can rename a car that reports under any of the three.
    ''' </summary>
    Private Sub UpdateMarkerName(ByVal TempCompetitor As Competitor)
        Try
            If GMap1.InvokeRequired Then
                GMap1.Invoke(New UpdateMarkerNameDelagate(AddressOf UpdateMarkerName), TempCompetitor)
            Else
                Dim CarMarker As Driver
                SyncLock (DriverListLock)
                    CarMarker = DriverList.Find(Function(p) ((p.Transponder = TempCompetitor.RfTransponder) Or (p.Transponder = TempCompetitor.MainTransponder) Or ((p.Transponder = TempCompetitor.BackupTransponder))))
                End SyncLock
                If CarMarker IsNot Nothing Then
                    SyncLock (DriverListLock)
                        CarMarker.UpdateName(TempCompetitor.FirstName + " " + TempCompetitor.LastName, TempCompetitor.Number)
                    End SyncLock
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first file in CarIcons whose name without extension equals the class name, for
    ''' example "GT.png" for class "GT". It returns Nothing when there is no match or no
    ''' registration.
    ''' </summary>
    Private Function GetClassImage(ClassName As String) As Image

        Dim ClassImage As Image = Nothing
        If Registration IsNot Nothing Then
            Dim CarIconPath As String = Registration._FileLocation + "\CarIcons\"
            Dim ImageFiles As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(CarIconPath)
            For Each filename As String In ImageFiles
                If Path.GetFileNameWithoutExtension(filename) = ClassName Then
                    ' Image.FromFile keeps the file open until the image is disposed. UpdateMarker
                    ' therefore disposes the class image once the marker bitmap has been made from
                    ' it.
                    Return Image.FromFile(filename)
                End If
            Next
        End If
        Return ClassImage
    End Function
    Private Delegate Sub UpdateMarkerDelagate(RfTransponderId As UInt32, Latitude As Double, Longitude As Double)
    ''' <summary>
    ''' Central GPS handler: the first fix for a transponder creates its Driver and marker, and
    ''' later fixes move the marker, follow the car if selected, and re-run the zone flag check.
    ''' </summary>
    Private Sub UpdateMarker(ByVal RfTransponderId As UInt32, ByVal Latitude As Double, ByVal Longitude As Double)
        Try
            If GMap1.InvokeRequired Then
                GMap1.Invoke(New UpdateMarkerDelagate(AddressOf UpdateMarker), RfTransponderId, Latitude, Longitude)
            Else
                Dim CarMarker As Driver
                SyncLock (DriverListLock)
                    CarMarker = DriverList.Find(Function(p) p.Transponder = RfTransponderId)
                End SyncLock
                If CarMarker Is Nothing Then
                    Dim temp_name As String = X2Master.GetCompetitorsName(RfTransponderId)
                    Dim temp_Number As String = X2Master.GetCompetitorsNumber(RfTransponderId)
                    Dim temp_Class As String = X2Master.GetCompetitorsClass(RfTransponderId)
                    ' Without competitor data the transponder number becomes the tooltip name and
                    ' the car number is blank.
                    If temp_name Is Nothing Then
                        temp_name = RfTransponderId
                        temp_Number = ""
                    End If
                    Dim temp_image As Bitmap = RacerCircles.CreateRacerCircle("True", temp_Number, ShowOnlyRegNumbers.Checked)
                    Dim class_image As Image = GetClassImage(temp_Class)
                    ' A class icon, when found, replaces the default coloured circle as the marker
                    ' image.
                    If temp_Class IsNot Nothing And class_image IsNot Nothing Then
                        temp_image = RacerCircles.CreateRacerCircle(class_image, temp_Number, ShowOnlyRegNumbers.Checked)
                    End If
                    If class_image IsNot Nothing Then class_image.Dispose()


                    Dim marker As GMap.NET.WindowsForms.Markers.GMarkerGoogle = New GMarkerGoogle(New GMap.NET.PointLatLng(Latitude, Longitude), temp_image)

                    marker.ToolTipText = temp_name
                    marker.ToolTip.Fill = Brushes.Black
                    marker.ToolTip.Foreground = Brushes.White
                    marker.ToolTip.Stroke = Pens.Black
                    marker.ToolTip.TextPadding = New Size(20, 20)

                    ' The Tag holds the transponder number, and the marker context-menu handlers
                    ' read it back.
                    marker.Tag = RfTransponderId

                    Dim tempCar As New Driver(temp_name, temp_Number, marker, RfTransponderId)
                    ' BackColour set to Nothing marks a class-icon marker. Driver.UpdateFlag
                    ' checks it and leaves such images unrecoloured.
                    If temp_Class IsNot Nothing And class_image IsNot Nothing Then
                        tempCar.BackColour = Nothing
                    End If
                    ' The Driver is added to the list and its marker to the overlay under the same
                    ' lock, so other threads never see one without the other.
                    SyncLock (DriverListLock)
                        DriverList.Add(tempCar)
                        CarMarkersOverlay.Markers.Add(tempCar.Marker)
                    End SyncLock
                Else
                    SyncLock (DriverListLock)
                        CarMarker.UpdateLocation(Latitude, Longitude)
                        If CarMarker.Transponder = FollowedRacelink Then
                            GMap1.Position = New GMap.NET.PointLatLng(Latitude, Longitude)
                        End If
                    End SyncLock
                    ' Called outside the lock above. CheckZoneFlag takes DriverListLock itself,
                    ' and the UI thread can re-enter a lock it already holds.
                    CheckZoneFlag(CarMarker)
                End If
            End If
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Snaps nearly shared corners of different polygons together. Any two points less than 0.00015
    ''' degrees apart in both latitude and longitude are both replaced by their midpoint, and
    ''' duplicates within each polygon are then removed.
    ''' </summary>
    Private Function MashPoints(PolyList As List(Of List(Of PointLatLng)))
        Dim Threshhold As Double = 0.00015
        ' NewList refers to the same list as PolyList, so the averaging changes the caller's lists
        ' in place, and later comparisons see points that have already been moved.
        Dim NewList As List(Of List(Of PointLatLng)) = PolyList
        For A As Integer = 0 To PolyList.Count - 1
            For B As Integer = 0 To PolyList(A).Count - 1
                For C As Integer = 0 To PolyList.Count - 1
                    If C = A Then C += 1
                    If C > PolyList.Count - 1 Then Exit For
                    For D As Integer = 0 To PolyList(C).Count - 1
                        If PolyList(A)(B).Lat - Threshhold < PolyList(C)(D).Lat And PolyList(A)(B).Lat + Threshhold > PolyList(C)(D).Lat Then
                            If PolyList(A)(B).Lng - Threshhold < PolyList(C)(D).Lng And PolyList(A)(B).Lng + Threshhold > PolyList(C)(D).Lng Then
                                ' Worked example: (-37.85600, 144.65200) and (-37.85610,
                                ' 144.65210) differ by 0.0001 in each axis, so both become
                                ' (-37.85605, 144.65205).
                                Dim TempPoint As PointLatLng = New PointLatLng((PolyList(C)(D).Lat / 2) + (PolyList(A)(B).Lat / 2), (PolyList(C)(D).Lng / 2) + (PolyList(A)(B).Lng / 2))
                                NewList(A)(B) = TempPoint
                                NewList(C)(D) = TempPoint
                            End If
                        End If
                    Next
                Next
            Next
        Next
        ' Distinct removes a point that now equals an earlier point in the same polygon, for
        ' example after two of its corners were snapped to one spot.
        For X As Integer = 0 To NewList.Count - 1
            NewList(X) = NewList(X).Distinct.ToList
        Next
        Return NewList
    End Function
    ''' <summary>
    ''' Only waits one second. Button3_Click starts it on a background thread with the test route.
    ''' </summary>
    Private Sub FollowTestThreadRun(Route As GMapRoute)
        Try
            Thread.Sleep(1000)


        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the test marker made by Button3_Click back and forth between two fixed points, and
    ''' throws if that marker has not been created.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs)
        If marker.Position = New PointLatLng(-37.855948, 144.651875) Then
            marker.Position = New PointLatLng(-37.855478, 144.651126)
        Else
            marker.Position = New PointLatLng(-37.855948, 144.651875)
        End If
    End Sub

    ''' <summary>
    ''' Wraps the bearing so the arrow keys can turn past north. Stepping right from 359 gives 360,
    ''' which becomes 0, and stepping left from 0 gives -1, which becomes 359.
    ''' </summary>
    Private Sub MapBearing_ValueChanged(sender As Object, e As EventArgs) Handles MapBearing.ValueChanged
        If MapBearing.Value = 360 Then
            MapBearing.Value = 0
        End If
        If MapBearing.Value = -1 Then
            MapBearing.Value = 359
        End If
        GMap1.Bearing = MapBearing.Value
    End Sub
    Public Sub UpdateMissedFlagList(StrIn As String)
        AddItem(StrIn)
    End Sub
    Private Delegate Sub AddItemDelagate(Str As String)
    ''' <summary>
    ''' Adds a failed-flag report to the top of the list on the UI thread. Some X2 names are shown
    ''' in shorter form, and a retry field of "5" is shown as Fail.
    ''' </summary>
    Private Sub AddItem(Str As String)
        Try
            If DroppedMsgLB.InvokeRequired Then
                DroppedMsgLB.Invoke(New AddItemDelagate(AddressOf AddItem), Str)
            Else
                ' A report with fewer than four comma-separated fields throws here and is dropped
                ' by the empty catch.
                Dim Fields As String() = Str.Split(",")
                If Fields(2) = "WarmUpLap" Then Fields(2) = "Purple"
                If Fields(2) = "ChequeredFlag" Then Fields(2) = "Finish"
                If Fields(3) = "5" Then Fields(3) = "Fail"
                DroppedMsgLB.Items.Insert(0, New ListViewItem(Fields))
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Result updates are skipped. Every other competitor notification only refreshes marker names
    ''' and numbers.
    ''' </summary>
    Private Sub NotifyCompetitor(ByVal nType As MDP_NOTIFY_TYPE, ByVal CompetitorList As List(Of Competitor))
        If nType <> MDP_NOTIFY_TYPE.ResultUpdate Then
            For A As Integer = CompetitorList.Count - 1 To 0 Step -1
                Dim TempCompetitor As Competitor = CompetitorList.Item(A)
                UpdateMarkerName(TempCompetitor)

            Next
        End If
    End Sub
    Private Sub NotifyRfTransponderSpeedInfo(ByVal rfTransponderSpeedInfoList As List(Of RfTransponderSpeedInfo))

        For A As Integer = rfTransponderSpeedInfoList.Count - 1 To 0 Step -1
            Dim Tempinfo As RfTransponderSpeedInfo = rfTransponderSpeedInfoList.Item(A)
            UpdateMarkerSpeed(Tempinfo.RfTransponderId, Tempinfo.IsSpeedValid, Tempinfo.Speed)
        Next
    End Sub
    ''' <summary>
    ''' Applies the per-transponder offset from TransponderOffsets.csv before placing each car. For
    ''' the five transponders that have their own checkbox, the offset is used only while that box
    ''' is ticked.
    ''' </summary>
    Private Sub NotifyRfTransponderGpsInfo(ByVal rfTransponderGpsInfoList As List(Of RfTransponderGpsInfo))
        For A As Integer = rfTransponderGpsInfoList.Count - 1 To 0 Step -1
            Dim Tempinfo As RfTransponderGpsInfo = rfTransponderGpsInfoList.Item(A)

            If OffsetList IsNot Nothing Then
                Dim Offset As TransponderOffsets
                Offset = OffsetList.Find(Function(p) p.TransponderID = Tempinfo.RfTransponderId)
                ' When the checkbox is ticked this branch is skipped, and the transponder falls
                ' through to the offset branch if it has an offset.
                If Tempinfo.RfTransponderId = 208776 And Offset208776.Checked = False Then
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                ElseIf Tempinfo.RfTransponderId = 208797 And Offset208797.Checked = False Then
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                ElseIf Tempinfo.RfTransponderId = 208814 And Offset208814.Checked = False Then
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                ElseIf Tempinfo.RfTransponderId = 208823 And Offset208823.Checked = False Then
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                ElseIf Tempinfo.RfTransponderId = 208775 And Offset208775.Checked = False Then
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                ElseIf Offset IsNot Nothing Then
                    ' Offset.TransponderID equals the reported id because Find matched on it. The
                    ' offsets are added in degrees to the raw fix.
                    UpdateMarker(Offset.TransponderID, Tempinfo.Latitude + Offset.LatOffset, Tempinfo.Longitude + Offset.LngOffset)
                Else
                    UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
                End If
            Else
                UpdateMarker(Tempinfo.RfTransponderId, Tempinfo.Latitude, Tempinfo.Longitude)
            End If
        Next
    End Sub
    ''' <summary>
    ''' One line of the offsets file, in the form "id,latOffset,lngOffset". A line without exactly
    ''' three fields leaves id 0 and zero offsets, and the text-to-number conversions throw on
    ''' non-numeric fields.
    ''' </summary>
    Private Class TransponderOffsets
        Public TransponderID As UInt32
        Public LatOffset As Double
        Public LngOffset As Double
        Public Sub New(Str As String)
            Dim Fields As String() = Str.Split(",")
            If Fields.Count = 3 Then
                TransponderID = Fields(0)
                LatOffset = Fields(1)
                LngOffset = Fields(2)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Polls the base unit's home GPS up to four times, one second apart, and stops at the first
    ''' fix that differs from the default location. The view is then centred on it with bearing 0
    ''' and the given zoom, or zoom 16 when -1 is passed.
    ''' </summary>
    Private Sub CenterOnBaselinkThreadRun(zoomin As Integer)
        Try
            Dim A As Integer = 4
            Do
                Dim BaseLoc As PointLatLng = X2Master.ReadHomeGPS
                A -= 1
                If BaseLoc <> Nothing Then
                    ' The map is a UI control, so this worker thread hands the update to the UI
                    ' thread through Invoke.
                    Me.Invoke(New MethodInvoker(Sub()
                                                    GMap1.Position = BaseLoc
                                                    If zoomin = -1 Then
                                                        GMap1.Zoom = 16
                                                        MapBearing.Value = 0
                                                    Else
                                                        GMap1.Zoom = zoomin
                                                        MapBearing.Value = 0
                                                    End If
                                                End Sub))
                End If
                ' A reaches 0 after the fourth read, so at most four reads and three one-second
                ' sleeps happen.
                If A <= 0 Or BaseLoc <> Nothing Then
                    Exit Do
                End If
                Thread.Sleep(1000)
            Loop


        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try
    End Sub

    ''' <summary>
    ''' One button both connects and disconnects, depending on the current state. An empty IP clears
    ''' the saved server details instead of connecting.
    ''' </summary>
    Private Sub ConnectToX2BTN_Click(sender As Object, e As EventArgs) Handles ConnectToX2BTN.Click
        If X2ServerIP.Text = "" Then
            AppSettings.ServerIP = ""
            AppSettings.ServerUsername = ""
            AppSettings.ServerPassword = ""
            AppSettings.SaveMe()
            Exit Sub
        End If
        Try
            If X2Master.IsConnected() = True Then
                X2Master.Connect("0.0.0.0", "", "")
                ClearMap_Click(Nothing, Nothing)
                X2Info(2)
            Else
                X2Info(0)
                If X2Master.Connect(X2ServerIP.Text, X2ServerUsername.Text, X2ServerPassword.Text) = True Then
                    ' X2Info is registered once, after the first successful connect, and then
                    ' reports later connection changes.
                    If X2Master.X2NotifyConnectionState.Contains(AddressOf Me.X2Info) = False Then
                        X2Master.X2NotifyConnectionState.Add(AddressOf Me.X2Info)
                    End If
                    ' With no track loaded there is no preset view, so the map is centred on the
                    ' base unit's GPS instead.
                    If CurrentMap Is Nothing Then
                        CenterOnBaselink()
                    End If
                End If

            End If
        Catch ex As Exception
            ' The connection signals a bad address only through this exact message text, which
            ' gets its own dialog and the failed status.
            If ex.Message = "Server IP is Invalid" Then
                MsgBox("Invalid IP Address!", MsgBoxStyle.Exclamation, "Error")
                X2Info(3)
            Else
                ErrorLog.WriteEx(ex)
            End If


        End Try


    End Sub
    ''' <summary>
    ''' Status codes: 0 connecting, 1 connected, 2 disconnected, 3 failed. Only 1 saves the typed
    ''' server details, so details are stored only once a connection has succeeded.
    ''' </summary>
    Public Sub X2Info(Status As Integer)
        Console.WriteLine(Status)
        Try
            ' Always goes through Invoke because connection-state callbacks may come from another
            ' thread. On the UI thread Invoke simply runs the code directly.
            Me.Invoke(New MethodInvoker(Sub()

                                            If Status = 0 Then
                                                X2Status.Text = "X2 Server is Connecting"
                                                X2SettingsAndButtons(False)
                                            ElseIf Status = 1 Then
                                                X2Status.Text = "X2 Server is Connected"
                                                X2SettingsAndButtons(False)
                                                AppSettings.ServerIP = X2ServerIP.Text
                                                AppSettings.ServerUsername = X2ServerUsername.Text
                                                AppSettings.ServerPassword = X2ServerPassword.Text
                                                AppSettings.SaveMe()
                                            ElseIf Status = 2 Then
                                                X2Status.Text = "X2 Server is Disconnected"
                                                X2SettingsAndButtons(True)
                                            ElseIf Status = 3 Then
                                                X2Status.Text = "X2 Server Failed"
                                                X2SettingsAndButtons(True)
                                            End If
                                        End Sub))
        Catch ex As Exception
            ErrorLog.WriteEx(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Disabling the server fields while connected keeps the saved details matching the live
    ''' connection.
    ''' </summary>
    Public Sub X2SettingsAndButtons(Enabled As Boolean)
        If Enabled = True Then
            X2ServerIP.Enabled = True
            X2ServerUsername.Enabled = True
            X2ServerPassword.Enabled = True
            ConnectToX2BTN.Text = "Connect to X2 Server"
        Else
            X2ServerIP.Enabled = False
            X2ServerUsername.Enabled = False
            X2ServerPassword.Enabled = False
            ConnectToX2BTN.Text = "Disconnect from X2 Server"
        End If
    End Sub

    Private Sub MapZoomToBaselink_Click(sender As Object, e As EventArgs) Handles MapZoomToBaselink.Click
        CenterOnBaselink(zoom)
    End Sub
    ''' <summary>
    ''' Runs on a background thread so the waits in CenterOnBaselinkThreadRun do not freeze the form.
    ''' IsBackground lets the process exit while the thread is still running.
    ''' </summary>
    Private Sub CenterOnBaselink(Optional zoomin As Integer = -1)
        Dim CenterThread As Thread
        CenterThread = New Thread(AddressOf CenterOnBaselinkThreadRun)
        CenterThread.IsBackground = True
        CenterThread.Start(zoomin)


    End Sub

    ''' <summary>
    ''' Applies the chosen preset's view and zones and drops all car markers, as ClearMap_Click
    ''' does. An unknown preset name only shows a message.
    ''' </summary>
    Private Sub MapPresetLoad_Click(sender As Object, e As EventArgs) Handles MapPresetLoad.Click

        Dim SelectedMap As Maps
        SelectedMap = AppSettings.TrackList.Find(Function(p) p.Name = MapPresetList.Text)
        If SelectedMap Is Nothing Then
            MsgBox("Map doesnt exist please choose from the list and try again.")
        Else
            GMap1.Position = SelectedMap.Location
            MapBearing.Value = SelectedMap.Bearing
            zoom = SelectedMap.Zoom
            GMap1.Zoom = zoom
            CurrentMap = SelectedMap

            GMap1.Overlays.Remove(CarMarkersOverlay)
            GMap1.Overlays.Remove(ZonesOverlay)
            GMap1.Overlays.Remove(TempOverlay)
            GMap1.Overlays.Remove(RoutesOverlay)

            CarMarkersOverlay = New GMapOverlay("CarMarkers")

            GMap1.Overlays.Add(ZonesOverlay)
            GMap1.Overlays.Add(CarMarkersOverlay)
            GMap1.Overlays.Add(TempOverlay)
            GMap1.Overlays.Add(RoutesOverlay)
            ' CurrentMap was already set above, and LoadZones(False) sets it again from the same
            ' combo text before rebuilding ZonesList.
            LoadZones(False)
            DriverList.Clear()
            UpdateZonesOverlay()
            GMap1.ReloadMap()
            GMap1.ReloadMap()
        End If
    End Sub

    ''' <summary>
    ''' Only adds a test row to the log window. No preset is saved.
    ''' </summary>
    Private Sub MapPresetSave_Click(sender As Object, e As EventArgs) Handles MapPresetSave.Click

        Dim Item1 As New ListViewItem("Test")
        LogWindow.ListView1.Items.Add(Item1)

    End Sub

    ''' <summary>
    ''' Shows the base unit's home GPS fix in a message box. Read errors are logged.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim BaseLoc As PointLatLng = X2Master.ReadHomeGPS

            MsgBox("Device info [Lat:" & BaseLoc.Lat & ", Lon: " & BaseLoc.Lng & "]")
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only recolours every car marker as Check; it deletes no preset. The list is walked without
    ''' DriverListLock.
    ''' </summary>
    Private Sub MapPresetDelete_Click(sender As Object, e As EventArgs) Handles MapPresetDelete.Click
        For Each A As Driver In DriverList
            A.UpdateFlag(Flag.Check)
        Next
    End Sub
    ''' <summary>
    ''' Fills the preset combo with every track name. Returns True on success and False after
    ''' logging any error, for example when settings are not loaded.
    ''' </summary>
    Public Function LoadList()
        Try
            MapPresetList.Items.Clear()
            For Each A As Maps In AppSettings.TrackList
                MapPresetList.Items.Add(A.Name)
            Next
            Return True
        Catch ex As Exception
            ErrorLog.WriteEx(ex)
            ErrorLog.WriteConsoleMessage("Try: " + ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Both file overloads return a constant and use neither the file nor the list.
    ''' </summary>
    Public Function LoadList(FileLocation As String)

        Return False
    End Function

    Public Function SaveList(FileLocation As String)
        Return True
    End Function

    Private Sub Form1_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing


    End Sub

    ''' <summary>
    ''' If Registration.DeleteIfTemp returns True, the application restarts.
    ''' </summary>
    Private Sub LicenceLabel_Click(sender As Object, e As EventArgs)
        If Registration IsNot Nothing Then
            If Registration.DeleteIfTemp Then
                Application.Restart()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Changing either map combo switches the tile provider, reloads the tiles and saves both
    ''' indexes so the next start uses them.
    ''' </summary>
    Private Sub MapOptions_SelectedIndexChanged(sender As Object, e As EventArgs)
        GMap1.MapProvider = ChangeMapProvider(MapProvider.SelectedIndex, MapType.SelectedIndex)
        GMap1.ReloadMap()
        AppSettings.MyMapProvider = MapProvider.SelectedIndex
        AppSettings.MyMapType = MapType.SelectedIndex
        AppSettings.SaveMe()
    End Sub

    Private Sub HideOptions_Click(sender As Object, e As EventArgs) Handles GoToFullscreenEscToExitToolStripMenuItem.Click
        Fullscreen(True)
    End Sub
    ''' <summary>
    ''' Spectator mode is fullscreen with the zone controls, failed-flag list and debug panel also
    ''' hidden. Leaving fullscreen shows the first two again but not the debug panel.
    ''' </summary>
    Private Sub SpectatorFullscreenEscToExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SpectatorFullscreenEscToExitToolStripMenuItem.Click
        Fullscreen(True)
        ZoneControlGroupBox.Visible = False
        DroppedMsgLB.Visible = False
        DebugMenuGB.Visible = False
    End Sub
    ''' <summary>
    ''' Map keys work only in fullscreen. Returning False lets every key go on to normal handling as
    ''' well.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If Me.WindowState = FormWindowState.Maximized And isFullscreen Then
            If keyData = Keys.Escape Then
                Fullscreen(False)
            ElseIf keyData = Keys.Left Then
                MapBearing.Value -= 1
            ElseIf keyData = Keys.Right Then
                MapBearing.Value += 1
            ElseIf keyData = Keys.Up Then
                MapZoomIn_Click(Nothing, Nothing)
            ElseIf keyData = Keys.Down Then
                MapZoomOut_Click(Nothing, Nothing)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Resizes the map by fixed amounts: 25 pixels taller and moved up, and 295 pixels wider. Calls
    ''' with True and False must alternate, because two True calls in a row would grow it twice.
    ''' </summary>
    Private Sub Fullscreen(FS As Boolean)
        isFullscreen = FS
        If FS Then
            X2GroupBox.Visible = False
            MapControlsGroupBox.Visible = False
            MenuStrip1.Visible = False

            ' Passing through Normal before Maximized makes the maximized size use the new
            ' borderless style.
            If Me.WindowState = FormWindowState.Maximized Then Me.WindowState = FormWindowState.Normal
            Me.FormBorderStyle = FormBorderStyle.None
            Me.WindowState = FormWindowState.Maximized
            GMap1.Location = New Point(GMap1.Location.X, GMap1.Location.Y - 25)
            GMap1.Height += 25
            GMap1.Width += 295
            Me.BackColor = Color.Black
            ZoneControlGroupBox.BackColor = Color.Transparent
            ZoneControlGroupBox.ForeColor = Color.White
            FullCourseBTN.ForeColor = Color.White

        Else
            ZoneControlGroupBox.BackColor = Color.FromKnownColor(KnownColor.Control)
            ZoneControlGroupBox.ForeColor = Color.Black
            FullCourseBTN.ForeColor = Color.Black
            Me.BackColor = Color.FromKnownColor(KnownColor.Control)
            GMap1.Location = New Point(GMap1.Location.X, GMap1.Location.Y + 25)
            GMap1.Height -= 25
            GMap1.Width -= 295
            X2GroupBox.Visible = True
            MapControlsGroupBox.Visible = True
            MenuStrip1.Visible = True
            ZoneControlGroupBox.Visible = True
            DroppedMsgLB.Visible = True
            Me.FormBorderStyle = FormBorderStyle.Sizable
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub


    ''' <summary>
    ''' Like ReloadZones, but only rebuilds the polygon overlay. The zone combo box is left
    ''' untouched and the map is not refreshed.
    ''' </summary>
    Private Sub UpdateZonesOverlay()
        ZonesOverlay.Polygons.Clear()
        For Z = ZonesList.Count - 1 To 0 Step -1
            ZonesOverlay.Polygons.Add(ZonesList.Item(Z).Polygon)
        Next

    End Sub


    ''' <summary>
    ''' Any colour left at its default is replaced by a random one. The fill is drawn at alpha 50 of
    ''' 255, so the map shows through.
    ''' </summary>
    Private Sub ChangeSection(SectionName As String, NewPoints As List(Of PointLatLng), Optional BorderColour As Color = Nothing, Optional FillColour As Color = Nothing)
        Dim RandomBorderColour As Color = Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255))
        Dim RandomFillColour As Color = Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255))
        If BorderColour = Nothing Then BorderColour = RandomBorderColour
        If FillColour = Nothing Then FillColour = RandomFillColour
        Dim NewPoly = New GMap.NET.WindowsForms.GMapPolygon(NewPoints, SectionName)
        NewPoly.Fill = New SolidBrush(Color.FromArgb(50, FillColour))
        NewPoly.Stroke = New Pen(BorderColour, 1)
        ChangeSection(NewPoly)
    End Sub
    ''' <summary>
    ''' Replaces every polygon that has the same name, so each section name has one polygon on the
    ''' overlay.
    ''' </summary>
    Private Sub ChangeSection(NewPoly As GMapPolygon)
        For F As Integer = ZonesOverlay.Polygons.Count - 1 To 0 Step -1
            If ZonesOverlay.Polygons.Item(F).Name = NewPoly.Name Then ZonesOverlay.Polygons.RemoveAt(F)
        Next
        ZonesOverlay.Polygons.Add(NewPoly)
        GMap1.Update()
    End Sub

    ''' <summary>
    ''' Test handler that draws one fixed five-point section with random colours through
    ''' ChangeSection.
    ''' </summary>
    Private Sub AddZoneBTN_Click(sender As Object, e As EventArgs)
        Dim TempList As New List(Of PointLatLng)
        TempList.Add(New PointLatLng(-37.85655, 144.652717))
        TempList.Add(New PointLatLng(-37.856312, 144.651219))
        TempList.Add(New PointLatLng(-37.856918, 144.651214))
        TempList.Add(New PointLatLng(-37.856977, 144.652603))
        TempList.Add(New PointLatLng(-37.857, 144.652614))
        ChangeSection("Section1", TempList)

    End Sub
    Private Sub DeleteZoneBTN_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub MovePointUpBTN_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub MovePointDownBTN_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub MergePointsBTN_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub SaveZones_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Test handler that checks which zone contains the test marker. It needs Button3_Click to have
    ''' created that marker first.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs)
        For f As Integer = ZonesOverlay.Polygons.Count - 1 To 0 Step -1
            If ZonesOverlay.Polygons.Item(f).IsInside(marker.Position) Then
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Test handler that draws a fixed route and test marker, starts the follow-test thread and
    ''' adds two fixed sections straight to the zone overlay, without adding them to ZonesList.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs)


        Dim TempList As New List(Of PointLatLng)

        TempList.Add(New PointLatLng(-37.855591, 144.651122))
        TempList.Add(New PointLatLng(-37.85568, 144.651868))
        TempList.Add(New PointLatLng(-37.853626, 144.652286))
        TempList.Add(New PointLatLng(-37.853516, 144.651497))

        Dim RouteS As New GMap.NET.WindowsForms.GMapRoute(TempList, "My route")
        RouteS.Stroke.Width = 2
        RouteS.Stroke.Color = System.Drawing.Color.SeaGreen
        RoutesOverlay.Routes.Add(RouteS)

        marker = New GMarkerGoogle(New GMap.NET.PointLatLng(-37.855591, 144.651122), RacerCircles.CreateRacerCircle("True", "Test", False))

        marker.ToolTipText = "Hello"
        marker.ToolTip.Fill = Brushes.Black
        marker.ToolTip.Foreground = Brushes.White
        marker.ToolTip.Stroke = Pens.Black
        marker.ToolTip.TextPadding = New Size(20, 20)

        marker.Tag = "Test"

        TempOverlay.Markers.Add(marker)
        GMap1.Update()


        Dim FollowTestThread As Thread
        FollowTestThread = New Thread(AddressOf FollowTestThreadRun)
        FollowTestThread.IsBackground = True
        FollowTestThread.Start(RouteS)


        Dim ZonePoints As New List(Of List(Of PointLatLng))
        Dim TempList1 As New List(Of PointLatLng)
        Dim TempList2 As New List(Of PointLatLng)

        TempList1 = New List(Of PointLatLng)
        TempList1.Add(New PointLatLng(-37.85655, 144.652717))
        TempList1.Add(New PointLatLng(-37.856312, 144.651219))
        TempList1.Add(New PointLatLng(-37.856918, 144.651214))
        TempList1.Add(New PointLatLng(-37.856977, 144.652603))
        TempList1.Add(New PointLatLng(-37.857, 144.652614))
        ZonePoints.Add(TempList1)
        TempList2.Add(New PointLatLng(-37.856442, 144.652768))
        TempList2.Add(New PointLatLng(-37.855855, 144.652867))
        TempList2.Add(New PointLatLng(-37.855675, 144.651338))
        TempList2.Add(New PointLatLng(-37.856218, 144.651243))
        ZonePoints.Add(TempList2)

        Dim NewPoly = New GMap.NET.WindowsForms.GMapPolygon(ZonePoints(0), "Section1")
        NewPoly.Fill = New SolidBrush(Color.FromArgb(50, Color.Red))
        NewPoly.Stroke = New Pen(Color.Red, 1)
        ZonesOverlay.Polygons.Add(NewPoly)

        NewPoly = New GMap.NET.WindowsForms.GMapPolygon(ZonePoints(1), "Section2")
        NewPoly.Fill = New SolidBrush(Color.FromArgb(50, Color.Orange))
        NewPoly.Stroke = New Pen(Color.Green, 1)
        ZonesOverlay.Polygons.Add(NewPoly)
        GMap1.Update()

    End Sub

    ''' <summary>
    ''' Only arms the flag. Nothing is painted or sent until the full-course button or a zone click
    ''' applies CurrentFlag.
    ''' </summary>
    Private Sub SetZoneFlag(Flag As Flag)
        CurrentFlag = Flag
    End Sub
    ''' <summary>
    ''' Paints the armed flag onto every zone. Cars get it through CheckZoneFlag on their next GPS
    ''' update.
    ''' </summary>
    Private Sub SetZoneFlag()
        For A As Integer = 0 To ZonesList.Count - 1
            ZonesList(A).ChangeFlag(CurrentFlag)
        Next
        ' Invalidating the overlay's control forces the new fills to be redrawn straight away.
        GMap1.Overlays(GMap1.Overlays.IndexOf(ZonesOverlay)).Control.Invalidate()
        GMap1.Update()
    End Sub
    ''' <summary>
    ''' Paints a flag onto every zone with this name. CheckZoneFlag uses it for safety zones and
    ''' polygon clicks use it for single sections.
    ''' </summary>
    Private Sub SetZoneFlag(Section As String, Flag As Flag)
        For A As Integer = 0 To ZonesList.Count - 1
            If ZonesList(A).Name = Section Then
                ZonesList(A).ChangeFlag(Flag)
            End If
        Next
        Try
            ' MapEditorToolStripMenuItem_Click clears all overlays, and IndexOf then returns -1.
            ' The guard and the empty catch keep repainting from throwing while the zones overlay
            ' is detached.
            If GMap1.Overlays.Count > 0 Then
                GMap1.Overlays(GMap1.Overlays.IndexOf(ZonesOverlay)).Control.Invalidate()
                GMap1.Update()
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Purple arms Unknown, which Zone paints purple because its brush falls back to purple for any
    ''' unlisted flag.
    ''' </summary>
    Private Sub PurpleFlagBTN_Click(sender As Object, e As EventArgs) Handles PurpleFlagBTN.Click
        SetZoneFlag(Flag.Unknown)
    End Sub
    Private Sub GreenFlagBTN_Click(sender As Object, e As EventArgs) Handles GreenFlagBTN.Click
        SetZoneFlag(Flag.Green)
    End Sub
    Private Sub YellowFlagBTN_Click(sender As Object, e As EventArgs) Handles YellowFlagBTN.Click
        SetZoneFlag(Flag.Yellow)
    End Sub
    Private Sub DblYellowFlagBTN_Click(sender As Object, e As EventArgs) Handles DblYellowFlagBTN.Click
        SetZoneFlag(Flag.YellowCrossed)
    End Sub

    Private Sub RedFlagBTN_Click(sender As Object, e As EventArgs) Handles RedFlagBTN.Click
        SetZoneFlag(Flag.Red)
    End Sub
    Private Sub WhiteFlagBTN_Click(sender As Object, e As EventArgs) Handles WhiteFlagBTN.Click
        SetZoneFlag(Flag.White)
    End Sub

    Private Sub CheckFlagBTN_Click(sender As Object, e As EventArgs) Handles CheckFlagBTN.Click
        SetZoneFlag(Flag.Check)
    End Sub
    Private Sub FullCourseBTN_Click(sender As Object, e As EventArgs) Handles FullCourseBTN.Click
        Console.WriteLine("Full course set to " + CurrentFlag.ToString)
        SetZoneFlag()
    End Sub

    ''' <summary>
    ''' Toggles numbers-only markers. Marker images are built only when a car first appears, so the
    ''' map is cleared to rebuild every marker in the new style.
    ''' </summary>
    Private Sub ShowOnlyNumbersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowOnlyNumbersToolStripMenuItem.Click
        If ShowOnlyRegNumbers.Checked = True Then
            ShowOnlyRegNumbers.Checked = False
            ShowOnlyNumbersToolStripMenuItem.BackColor = Color.FromKnownColor(KnownColor.Control)
        Else
            ShowOnlyRegNumbers.Checked = True
            ShowOnlyNumbersToolStripMenuItem.BackColor = Color.LightGreen
        End If
        ClearMap_Click(Nothing, Nothing)
    End Sub

    Private Sub ConnectToX2ServerToolStripMenuItem_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' A left click applies the armed flag to the clicked section only. This works because Zone
    ''' turns hit testing on for its polygon.
    ''' </summary>
    Private Sub GMap1_OnPolygonClick(item As GMapPolygon, e As MouseEventArgs) Handles GMap1.OnPolygonClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Console.WriteLine(item.Name + " set to " + CurrentFlag.ToString)
            SetZoneFlag(item.Name, CurrentFlag)
        End If
    End Sub

    ''' <summary>
    ''' Only an OK result re-applies the proxy. Any other result leaves it as it was.
    ''' </summary>
    Private Sub ProxySettingsBTN_Click(sender As Object, e As EventArgs) Handles ProxySettingsBTN.Click
        Using ProxyFrm As New ProxySettings()
            Dim result As DialogResult = ProxyFrm.ShowDialog

            If result = System.Windows.Forms.DialogResult.OK Then
                UpdateProxy()
            ElseIf result = System.Windows.Forms.DialogResult.No Then
                Exit Sub
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Reads the proxy from My.Settings, not from the proxy fields kept in AppSettings, and reloads
    ''' the tiles so the change takes effect.
    ''' </summary>
    Private Sub UpdateProxy()
        If My.Settings.ProxyEnabled Then
            GMapProvider.WebProxy = New System.Net.WebProxy(My.Settings.ProxyServer, My.Settings.ProxyPort)
            GMap1.ReloadMap()
        Else
            GMapProvider.WebProxy = Nothing
            GMap1.ReloadMap()
        End If
    End Sub

    Private Sub SystemInfoBTN_Click(sender As Object, e As EventArgs) Handles SystemInfoBTN.Click
        Using SysInfo As New SystemInfo()
            If Registration IsNot Nothing Then
                SysInfo.Username = Registration.DisplayName()
                SysInfo.Key = Registration.ReturnID()
                SysInfo.ActivationDate = Registration.LicencedDate()
                SysInfo.ExpiryDate = Registration.ExpiryDate()
            End If
            SysInfo.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Clears the map while the editor works on the shared AppSettings object. On OK the overlays,
    ''' the preset list and the default track's zones are rebuilt from the edited settings.
    ''' </summary>
    Private Sub MapEditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MapEditorToolStripMenuItem.Click
        Dim editConfig As New Configure()
        GMap1.Overlays.Clear()
        ZonesOverlay.Clear()
        CarMarkersOverlay.Clear()
        TempOverlay.Clear()
        RoutesOverlay.Clear()
        GMap1.Refresh()
        editConfig.AppSettings = AppSettings
        If editConfig.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ClearMap_Click(Nothing, Nothing)
                LoadZones(True)
                GMap1.ReloadMap()
            Catch ex As Exception

            End Try

        End If
        ' Disposed by hand here, so an exception thrown by ShowDialog would skip this Dispose.
        editConfig.Dispose()
    End Sub

    ''' <summary>
    ''' The competitor editor needs a live X2 connection. After edits all markers are dropped so
    ''' they are rebuilt with the new names and classes.
    ''' </summary>
    Private Sub CompetitorEditorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompetitorEditorToolStripMenuItem.Click
        If X2Master.IsConnected Then

            Using CompEditor As New CompetitorEditor()
                CompEditor.X2Master = X2Master
                If CompEditor.ShowDialog = Windows.Forms.DialogResult.OK Then
                    GMap1.Overlays.Remove(CarMarkersOverlay)
                    CarMarkersOverlay = New GMapOverlay("CarMarkers")
                    GMap1.Overlays.Add(CarMarkersOverlay)
                    DriverList.Clear()
                    GMap1.ReloadMap()
                End If
            End Using
        Else
            MsgBox("X2 Server needs to be connected before being able to edit competitors")
        End If
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        Process.Start(Registration._FileLocation + "\AutoUpdater.exe")
    End Sub

    ''' <summary>
    ''' Undoes Hide and Ignore for every car, so hidden markers reappear and ignored cars receive
    ''' zone flags again.
    ''' </summary>
    Private Sub ListAllRacelinksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ListAllRacelinksToolStripMenuItem.Click
        For x As Integer = DriverList.Count - 1 To 0 Step -1
            DriverList(x).IsHidden = False
            DriverList(x).IsIgnored = False
        Next
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub SettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SettingsToolStripMenuItem.Click
        Using SettingsFrm As New OtherSettings()
            SettingsFrm.X2Master = X2Master
            SettingsFrm.OrbitsMaster = OrbitsMaster
            SettingsFrm.AppSettings = AppSettings
            SettingsFrm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The leader feed is subscribed only while both Follow Leader and Orbits are ticked. Unticking
    ''' either removes it.
    ''' </summary>
    Private Sub FollowLeaderCB_CheckedChanged(sender As Object, e As EventArgs) Handles FollowLeaderCB.CheckedChanged
        If FollowLeaderCB.Checked Then
            If OrbitsMaster.LeaderNotify.Contains(AddressOf UpdateLeader) = False And EnableOrbits.Checked Then
                OrbitsMaster.LeaderNotify.Add(AddressOf UpdateLeader)
            End If
        ElseIf OrbitsMaster.LeaderNotify.Contains(AddressOf UpdateLeader) Then
            OrbitsMaster.LeaderNotify.Remove(AddressOf UpdateLeader)
        End If
    End Sub
    ''' <summary>
    ''' The followed car becomes the RF transponder of the competitor with this transponder. A
    ''' number that does not parse as a UInt32, or matches no competitor, leaves it unchanged.
    ''' </summary>
    Public Sub UpdateLeader(TransponderNo As String)
        Dim TempNum As UInt32 = &HFFFFFFFFUI
        If UInt32.TryParse(TransponderNo, TempNum) Then
            Dim RfTransponder = X2Master.GetCompetitorsRFTransponder(TempNum)
            If RfTransponder IsNot Nothing Then FollowedRacelink = RfTransponder
        End If
    End Sub


    Private Sub MessageLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MessageLogToolStripMenuItem.Click
        LogWindow.Show()
    End Sub

    Private Sub OpenClassImagesFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenClassImagesFolderToolStripMenuItem.Click
        ' The folder path is wrapped in quotes so paths with spaces reach the file browser as a
        ' single argument.
        System.Diagnostics.Process.Start("explorer.exe", """" + Registration._FileLocation + "\CarIcons""")

    End Sub

    ''' <summary>
    ''' A named map section that links its polygon to a flag and keeps the polygon's fill matching
    ''' that flag. Safety zones also name a linked section that CheckZoneFlag turns yellow.
    ''' </summary>
    Public Class Zone
        Private _Polygon As GMapPolygon
        Private _Flag As Flag
        Private _Name As String
        Private _LinkedSection As String
        Private _ZoneType As ZoneType
        Public Sub New(Poly As GMapPolygon, Flag As Flag, Name As String, ZoneType As ZoneType, LinkedSection As String)
            _Name = Name
            _Polygon = Poly
            ' Hit testing must be on for clicks on the polygon to reach GMap1_OnPolygonClick.
            _Polygon.IsHitTestVisible = True
            _Flag = Flag
            _Polygon.Fill = FlagToBrush(Flag)
            _ZoneType = ZoneType
            _LinkedSection = LinkedSection
        End Sub
        Public Sub New(Poly As List(Of PointLatLng), Flag As Flag, Name As String, ZoneType As ZoneType, LinkedSection As String)
            _Name = Name
            _Polygon = New GMapPolygon(Poly, Name)
            _Polygon.IsHitTestVisible = True
            _Flag = Flag
            _Polygon.Fill = FlagToBrush(Flag)
            _ZoneType = ZoneType
            _LinkedSection = LinkedSection
        End Sub
        ''' <summary>
        ''' Fills are drawn at alpha 50 of 255. Any flag not listed, including Unknown, stays
        ''' purple, and Finish is shown as black.
        ''' </summary>
        Private Function FlagToBrush(Flag As Flag) As Brush
            Dim tempBrush As New SolidBrush(Color.FromArgb(50, Color.Purple))
            If Flag = Flag.Green Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Green))
            End If
            If Flag = Flag.Yellow Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Yellow))
            End If
            If Flag = Flag.YellowCrossed Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.LightYellow))
            End If
            If Flag = Flag.Red Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Red))
            End If
            If Flag = Flag.White Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.White))
            End If
            If Flag = Flag.Check Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Gray))
            End If
            If Flag = Flag.Finish Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Black))
            End If
            If Flag = Flag.Blue Then
                tempBrush = New SolidBrush(Color.FromArgb(50, Color.Blue))
            End If
            Return tempBrush

        End Function
        ''' <summary>
        ''' Updates the flag and the fill together, so the drawn colour always matches the Flag
        ''' property.
        ''' </summary>
        Public Sub ChangeFlag(Flag As Flag)
            _Flag = Flag
            _Polygon.Fill = FlagToBrush(Flag)
        End Sub
        Public ReadOnly Property Polygon As GMapPolygon
            Get
                Return _Polygon
            End Get
        End Property
        Public ReadOnly Property Flag As Flag
            Get
                Return _Flag
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property
        Public ReadOnly Property LinkedSection As String
            Get
                Return _LinkedSection
            End Get
        End Property
        Public ReadOnly Property ZoneType As ZoneType
            Get
                Return _ZoneType
            End Get
        End Property
    End Class
    ''' <summary>
    ''' One tracked car: its marker, the tooltip name and speed, the last flag sent to it, and the
    ''' section it is currently in.
    ''' </summary>
    Public Class Driver
        Public Name As String = ""
        Public Number As String = ""
        Public Speed As String = ""
        Public Marker As GMarkerGoogle
        ''' <summary>
        ''' A random circle colour by default. UpdateMarker sets it to Nothing for class-icon
        ''' markers so UpdateFlag leaves their image as is.
        ''' </summary>
        Public BackColour As Color = RacerCircles.RandColour()
        Public Transponder As UInt32 = 0
        ''' <summary>
        ''' Starts as Black so the first zone check sends a flag to a new car unless its zone flag
        ''' is also Black.
        ''' </summary>
        Public CurrentFlag As Flag = Flag.Black
        Public CurrentSection As String = "None"
        Public Ignored As Boolean
        ''' <summary>
        ''' Hidden is stored only as the marker's visibility, so there is no separate field to keep
        ''' in sync.
        ''' </summary>
        Public Property IsHidden As Boolean
            Get
                Return Not Marker.IsVisible
            End Get
            Set(value As Boolean)
                Marker.IsVisible = Not (value)
            End Set
        End Property
        Private IsIgnoredValue As Boolean
        Public Property IsIgnored As Boolean
            Get
                Return IsIgnoredValue
            End Get
            Set(value As Boolean)
                IsIgnoredValue = value
            End Set
        End Property
        Public Sub New(DriverName As String, CarNumber As String, DriverMarker As GMapMarker, Optional TransponderNo As UInt32 = 0)
            Name = DriverName
            Number = CarNumber
            Marker = DriverMarker
            Transponder = TransponderNo
        End Sub
        ''' <summary>
        ''' The first zone found from the end of the shared ZonesList that contains the marker wins,
        ''' and "None" is set when no zone contains it. An empty ZonesList leaves the previous
        ''' section unchanged.
        ''' </summary>
        Public Function UpdateSection()
            For Z = Form1.ZonesList.Count - 1 To 0 Step -1
                If Form1.ZonesList.Item(Z).Polygon.IsInside(Marker.Position) Then
                    CurrentSection = Form1.ZonesList.Item(Z).Name
                    Exit For
                Else
                    CurrentSection = "None"
                End If
            Next
            Return True
        End Function

        Public Function UpdateLocation(Location As PointLatLng)

            Marker.Position = Location
            UpdateSection()

            Return True
        End Function
        Public Function UpdateLocation(Latitude, Longitude)

            Marker.Position = New GMap.NET.PointLatLng(Latitude, Longitude)
            UpdateSection()

            Return True
        End Function
        ''' <summary>
        ''' Rebuilds the tooltip with the last speed, so a name change keeps the speed line. Before
        ''' any speed arrives the line reads " Km/h".
        ''' </summary>
        Public Function UpdateName(_Name As String, Optional _Number As String = "")
            Name = _Name
            If _Number <> Number Then
                Number = _Number
            End If
            Marker.ToolTipText = Name & vbNewLine & Speed + " Km/h"
            Return True
        End Function
        ''' <summary>
        ''' Speed is stored as text for the tooltip, and UpdateName reuses it later.
        ''' </summary>
        Public Function UpdateSpeed(_Speed As Double)
            Speed = _Speed.ToString
            Marker.ToolTipText = Name & vbNewLine & _Speed.ToString & " Km/h"
            Return True
        End Function

        ''' <summary>
        ''' Redraws the circle in the acknowledged flag's colour, but only for markers with a
        ''' BackColour. Class-icon markers keep their image.
        ''' </summary>
        Public Function UpdateFlag(FlagAck As Flag)
            If BackColour <> Nothing Then
                Me.Marker.Bitmap = RacerCircles.UpdateRacerCircle(ColourFromFlag(FlagAck), Number, BackColour)
            End If
            Return True
        End Function
        ''' <summary>
        ''' Unknown is shown purple, and any flag not listed, Finish included, falls back to black.
        ''' </summary>
        Public Function ColourFromFlag(Flag As Flag) As Color
            Dim TempColour As Color = Color.Black
            If Flag = Flag.Unknown Then
                TempColour = Color.Purple
            ElseIf Flag = Flag.Green Then
                TempColour = Color.Green
            ElseIf Flag = Flag.Yellow Then
                TempColour = Color.Yellow
            ElseIf Flag = Flag.YellowCrossed Then
                TempColour = Color.LightYellow
            ElseIf Flag = Flag.Red Then
                TempColour = Color.Red
            ElseIf Flag = Flag.White Then
                TempColour = Color.White
            ElseIf Flag = Flag.Check Then
                TempColour = Color.Gray
            ElseIf Flag = Flag.Blue Then
                TempColour = Color.Blue

            End If
            Return TempColour
        End Function
    End Class
End Class
