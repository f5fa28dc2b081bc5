' Provides a dialog for editing the saved maps in AppSettings.TrackList and the polygon zones
' inside each map on a GMap.NET control. Two group boxes share one position and are toggled by
' SwapToMaps and SwapToZones. The maps panel edits a map's centre, zoom, bearing and start flag,
' and the zones panel edits zone type, linked zone and polygon vertices. CurrentMap is set by the
' map list selection and CurrentZone by the zone list selection, and the zone handlers use both.
' Vertices live in CurrentZone.Poly.Points, are copied into ZonePointsList by UpdatePointsList
' after each edit, and are matched back to the polygon by their displayed text.
Imports System.Net
Imports System.Windows.Forms
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.ToolTips
Imports GMap.NET.WindowsForms.Markers

Public Class Configure
    Dim FileLocation As String = ""
    Public Result As DialogResult = System.Windows.Forms.DialogResult.OK
    ''' <summary>
    ''' Shared, so every instance of the form draws into the same two overlays; SwapToMaps and
    ''' Configure_Closing clear them so polygons from an earlier session do not stay drawn.
    ''' </summary>
    Public Shared ZonesOverlay As New GMapOverlay("ZonesOverlay")
    Public Shared IconOverlay As New GMapOverlay("IconOverlay")
    ''' <summary>
    ''' Zoom level kept alongside GMap2.Zoom; it is the value saved with a map, and the zoom
    ''' handlers keep it in step with the control.
    ''' </summary>
    Dim zoom As Integer = 2
    Public ZoneTypes As ZoneType
    Public AppSettings As SelviBexSettings
    Public Registration As FenteTia.RegPlug
    ''' <summary>
    ''' Set by MapsSettingsChanged when a map setting is edited, and cleared on save or when a map
    ''' is chosen from the list.
    ''' </summary>
    Dim MapsChanged As Boolean
    Dim ZonesChanged As Boolean
    Dim CurrentMap As Maps
    Dim CurrentZone As Zones
    ''' <summary>
    ''' Red marker at the point selected in ZonePointsList; FirstMarker is the green pushpin at the
    ''' first point. Both are created once and then only moved.
    ''' </summary>
    Dim SelectedMarker As GMapMarker
    Dim FirstMarker As GMapMarker
    ''' <summary>
    ''' Polygon index of the vertex being dragged with the left mouse button, or -1 when no drag is
    ''' active; set in MouseDown, used in MouseMove and reset in MouseUp.
    ''' </summary>
    Dim DraggedPoint As Integer = -1
    Dim CurrentPoly As Integer = -1

    ''' <summary>
    ''' Returns to the maps panel: drops the zone selection, empties the zone editors and markers,
    ''' and redraws every zone of CurrentMap in its non-ghost form so all of the map's zones show
    ''' together.
    ''' </summary>
    Private Sub SwapToMaps()
        SwapMapsAndZones(_Maps:=True, _Zones:=False)
        CurrentZone = Nothing
        ZonesListCB.Items.Clear()
        ZonePointsList.Items.Clear()
        ZonesOverlay.Polygons.Clear()
        IconOverlay.Markers.Clear()
        If CurrentMap IsNot Nothing Then
            For Each zone In CurrentMap.ZoneList
                If zone.Poly IsNot Nothing Then
                    ZonesOverlay.Polygons.Add(zone.GetNotGhost)
                End If
            Next
            GMap2.Refresh()
        End If
    End Sub
    Private Sub SwapToZones()
        SwapMapsAndZones(_Maps:=False, _Zones:=True)
        ReloadZoneList()
    End Sub
    Private Sub SwapMapsAndZones(_Maps As Boolean, _Zones As Boolean)
        MapsGroupBox.Visible = _Maps
        ZonesGroupBox.Visible = _Zones

    End Sub
    ''' <summary>
    ''' Lays out both panels, restores the provider choices, sets up the map control and fills the
    ''' lists; the last step, SwapToMaps, shows the maps panel.
    ''' </summary>
    Private Sub Configure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MapsGroupBox.Parent = Me
        ZonesGroupBox.Parent = Me
        ' Placing the zones panel at the maps panel's location lets the two swap in place by
        ' visibility alone.
        ZonesGroupBox.Location = New Point(MapsGroupBox.Location.X, MapsGroupBox.Location.Y)
        ' A stored provider index outside the list is reset to 0 and written back to settings; the
        ' map type is only checked for being negative.
        If My.Settings.MyMapProvider < 0 Or My.Settings.MyMapProvider > MapProvider.Items.Count - 1 Then
            My.Settings.MyMapProvider = 0
            MapProvider.SelectedIndex = 0
        Else
            MapProvider.SelectedIndex = My.Settings.MyMapProvider
        End If
        If My.Settings.MyMapType < 0 Then
            My.Settings.MyMapType = 0
            MapType.SelectedIndex = 0
        Else
            MapType.SelectedIndex = My.Settings.MyMapType
        End If
        ' Handlers are attached only after the stored indices are applied, so restoring them does
        ' not reload the map or save settings again.
        AddHandler MapProvider.SelectedIndexChanged, AddressOf MapOptions_SelectedIndexChanged
        AddHandler MapType.SelectedIndexChanged, AddressOf MapOptions_SelectedIndexChanged
        GMaps.Instance.Mode = AccessMode.ServerAndCache
        GMap2.MapProvider = ChangeMapProvider(MapProvider.SelectedIndex, MapType.SelectedIndex)
        GMap2.Position = New PointLatLng(0, 0)
        GMap2.IgnoreMarkerOnMouseWheel = True
        GMap2.ShowCenter = False
        ' The overlays are shared between instances, so the control's overlay list is emptied
        ' first to keep each overlay from being added twice.
        GMap2.Overlays.Clear()
        GMap2.Overlays.Add(ZonesOverlay)
        GMap2.Overlays.Add(IconOverlay)


        ' ZoneTypeLB holds the enum names in GetValues order; elsewhere a zone's ZoneType is
        ' stored from and restored to the list index, so list position and enum value are used
        ' interchangeably.
        For Each value In [Enum].GetValues(GetType(ZoneType))
            ZoneTypeLB.Items.Add(value.ToString())
        Next
        ' Index 0 of the linked-zone list is the None entry; ReloadZoneList rebuilds it the same
        ' way.
        LinkedZoneLB.Items.Add("None")
        LinkedZoneLB.SelectedIndex = 0
        If ZoneTypeLB.Items.Count > 0 Then ZoneTypeLB.SelectedIndex = 0

        ' With a proxy configured, map tiles are fetched through it, and the map is reloaded so
        ' tiles are requested again through the proxy.
        If My.Settings.ProxyEnabled Then
            MapProviders.GMapProvider.WebProxy = New WebProxy(My.Settings.ProxyServer, My.Settings.ProxyPort)
            GMap2.ReloadMap()
        End If
        LoadMapsList()

        ZonePointsList.Columns.Add("Lat", 110, HorizontalAlignment.Left)
        ZonePointsList.Columns.Add("Lng", 110, HorizontalAlignment.Left)
        ZonePointsList.View = View.Details
        ZonePointsList.GridLines = True
        ZonePointsList.FullRowSelect = True
        SwapToMaps()
    End Sub
    ''' <summary>
    ''' Fills the map list in TrackList order and selects the first entry, which raises
    ''' MapList_SelectedIndexChanged and loads that map; does nothing when settings or the track
    ''' list are missing.
    ''' </summary>
    Private Sub LoadMapsList()
        If (AppSettings IsNot Nothing) AndAlso (AppSettings.TrackList IsNot Nothing) Then
            For Each value In AppSettings.TrackList
                MapList.Items.Add(value.Name)
            Next
            If MapList.Items.Count > 0 Then MapList.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' At the maximum zoom the field is resynced with the control instead of increased. Example: at
    ''' zoom 5 with a maximum of 19, a click sets both field and control to 6.
    ''' </summary>
    Private Sub MapZoomIn_Click(sender As Object, e As EventArgs) Handles MapZoomIn.Click
        If zoom <> GMap2.MaxZoom Then
            zoom += 1
            GMap2.Zoom = zoom
        Else
            zoom = GMap2.Zoom
        End If
    End Sub
    ''' <summary>
    ''' Mirror of MapZoomIn_Click, bounded by GMap2.MinZoom.
    ''' </summary>
    Private Sub MapZoomOut_Click(sender As Object, e As EventArgs) Handles MapZoomOut.Click
        If zoom <> GMap2.MinZoom Then
            zoom -= 1
            GMap2.Zoom = zoom
        Else
            zoom = GMap2.Zoom
        End If
    End Sub
    ''' <summary>
    ''' Fires for mouse-wheel zoom as well as for the buttons, so the zoom field follows the
    ''' control; every zoom change marks the map settings as unsaved.
    ''' </summary>
    Private Sub Gmapdisplay_OnMapZoomChanged() Handles GMap2.OnMapZoomChanged
        ZoomLB.Text = "Zoom: " & GMap2.Zoom
        If zoom <> GMap2.Zoom Then zoom = GMap2.Zoom
        MapsSettingsChanged()
    End Sub
    ''' <summary>
    ''' Wraps the bearing spinner so stepping up from 359 shows 0 and stepping down from 0 shows
    ''' 359; assigning Value raises this handler again, and that second pass also applies the
    ''' bearing to the map.
    ''' </summary>
    Private Sub MapBearing_ValueChanged(sender As Object, e As EventArgs) Handles MapBearing.ValueChanged
        If MapBearing.Value = 360 Then MapBearing.Value = 0
        If MapBearing.Value = -1 Then MapBearing.Value = 359
        GMap2.Bearing = MapBearing.Value
    End Sub
    ''' <summary>
    ''' Runs only after Configure_Load attaches it; swaps the tile provider and saves both indices
    ''' to settings at once.
    ''' </summary>
    Private Sub MapOptions_SelectedIndexChanged(sender As Object, e As System.EventArgs)
        GMap2.MapProvider = ChangeMapProvider(MapProvider.SelectedIndex, MapType.SelectedIndex)
        GMap2.ReloadMap()

        My.Settings.MyMapProvider = MapProvider.SelectedIndex
        My.Settings.MyMapType = MapType.SelectedIndex
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Maps provider 0 to the Google family and 1 to the Bing family, and type 0, 1 and 2 to road,
    ''' satellite and hybrid. Any other combination keeps the Google road default; for example (1,
    ''' 2) gives BingHybridMapProvider and (2, 0) gives GoogleMapProvider.
    ''' </summary>
    Function ChangeMapProvider(ByVal provider As Integer, ByVal type As Integer) As GMapProvider
        Dim Tmp As GMapProvider = GoogleMapProvider.Instance
        If provider = 0 Then
            If type = 0 Then
                Tmp = GoogleMapProvider.Instance
            ElseIf type = 1 Then
                Tmp = GoogleSatelliteMapProvider.Instance
            ElseIf type = 2 Then
                Tmp = GoogleHybridMapProvider.Instance
            End If
        ElseIf provider = 1 Then
            If type = 0 Then
                Tmp = BingMapProvider.Instance
            ElseIf type = 1 Then
                Tmp = BingSatelliteMapProvider.Instance
            ElseIf type = 2 Then
                Tmp = BingHybridMapProvider.Instance
            End If
        End If
        Return Tmp
    End Function
    ''' <summary>
    ''' Any edit to bearing, centre or start flag marks the map as unsaved, and zone editing stays
    ''' disabled until the map is saved or a map is chosen from the list.
    ''' </summary>
    Private Sub MapsSettingsChanged() Handles MapBearing.ValueChanged, LoadOnStartCB.CheckedChanged, MapLngTB.TextChanged, MapLatTB.TextChanged
        MapsChanged = True
        EditZonesBTN.Enabled = False
    End Sub
    Private Sub MapSaveBTN_Click(sender As Object, e As EventArgs) Handles MapSaveBTN.Click
        If MapList.SelectedItem IsNot Nothing Then
            ' The warning does not stop the save; the conversion below still runs, and any failure
            ' is reported by the Catch.
            If MapLatTB.Text = "" Or MapLngTB.Text = "" Then
                MsgBox("Please make sure to enter valid GPS values.")
            End If
            Try
                ' The map is updated by its list name with the text box coordinates, bearing,
                ' tracked zoom field and start flag, then the whole settings object is saved.
                AppSettings.UpdateTrack(MapList.SelectedItem, New PointLatLng(CDbl(MapLatTB.Text), CDbl(MapLngTB.Text)), MapBearing.Value, zoom, LoadOnStartCB.Checked)
                MapsChanged = False
                EditZonesBTN.Enabled = True
                AppSettings.SaveMe()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            MsgBox("No Map selected to save. There must always be atleast one map present.")
        End If
    End Sub
    ''' <summary>
    ''' Opens the zones panel for CurrentMap; ReloadZoneList copes with a missing ZoneList, and an
    ''' empty list is created afterwards so added zones have a list to go into.
    ''' </summary>
    Private Sub EditZonesBTN_Click(sender As Object, e As EventArgs) Handles EditZonesBTN.Click
        If CurrentMap Is Nothing Then
            MsgBox("You need a valid map to be able to edit zones.")
            Return
        End If
        SwapToZones()
        If CurrentMap.ZoneList Is Nothing Then
            CurrentMap.ZoneList = New List(Of Zones)
        End If
    End Sub
    Private Sub ZonesDoneBTN_Click(sender As Object, e As EventArgs) Handles ZonesDoneBTN.Click
        SwapToMaps()
    End Sub
    Private Sub RemoveCurrentMapBTN_Click(sender As Object, e As EventArgs) Handles RemoveCurrentMapBTN.Click
        If CurrentMap Is Nothing Then
            MsgBox("You need a valid map to be able to remove it.")
            Return
        End If
        ' The list is rebuilt whether or not removal succeeded, which also clears CurrentMap.
        Select Case MsgBox("Are you sure you want to remove " & MapList.SelectedItem, MsgBoxStyle.YesNo, "Delete Map and Data")
            Case MsgBoxResult.Yes
                If Not AppSettings.RemoveTrack(MapList.SelectedItem) Then
                    MsgBox("Unknown Error")
                End If
                ReloadMapList()
        End Select
    End Sub
    Private Sub AddNewMapBTN_Click(sender As Object, e As EventArgs) Handles AddNewMapBTN.Click
        ' CheckTrackName is treated as true when the name is already taken; an empty entry or a
        ' cancelled box returns an empty string and changes nothing.
        Dim NewMap As String = InputBox("Please enter a unique map name", "New Map Name", "", 100, 100)
        If NewMap <> "" Then
            If AppSettings.CheckTrackName(NewMap) Then
                MsgBox("Name is not Unique, please try again", MsgBoxStyle.Exclamation, "Warning")
                Return
            Else
                ' The new map goes into TrackList in memory; nothing in this handler calls SaveMe.
                Dim mapp As New Maps
                mapp.Name = NewMap
                AppSettings.TrackList.Add(mapp)
                ReloadMapList()
            End If
        End If
    End Sub
    Private Sub RenameMapBTN_Click(sender As Object, e As EventArgs) Handles RenameMapBTN.Click
        If CurrentMap Is Nothing Then
            MsgBox("You need a valid map to be able to rename it.")
            Return
        End If
        ' The old name is offered as the default; submitting it unchanged is ignored.
        Dim NewMap As String = InputBox("Please enter a new unique map name", "New Map Name", MapList.SelectedItem, 100, 100)
        If (NewMap <> "") And (NewMap <> MapList.SelectedItem) Then
            If AppSettings.CheckTrackName(NewMap) Then
                MsgBox("Name is not Unique, please try again", MsgBoxStyle.Exclamation, "Warning")
                Return
            Else
                If AppSettings.RenameTrack(MapList.SelectedItem, NewMap) Then
                    MapsSettingsChanged()
                    ReloadMapList()
                Else
                    MsgBox("Unknown Error")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the map list in reverse TrackList order, so the last track in TrackList appears
    ''' first and is selected. With no tracks left, the map editors are reset to blank values, zoom
    ''' 2 and bearing 0.
    ''' </summary>
    Private Sub ReloadMapList()
        MapList.Items.Clear()
        CurrentMap = Nothing
        If AppSettings.TrackList IsNot Nothing Then
            If AppSettings.TrackList.Count > 0 Then
                For x = AppSettings.TrackList.Count - 1 To 0 Step -1
                    MapList.Items.Add(AppSettings.TrackList(x).Name)
                Next
                MapList.SelectedIndex = 0
            End If
        End If
        If MapList.Items.Count = 0 Then
            MapList.Text = ""
            MapLatTB.Text = ""
            MapLngTB.Text = ""
            LoadOnStartCB.Checked = False
            GMap2.Zoom = 2
            MapBearing.Value = 0
        End If
    End Sub
    ''' <summary>
    ''' Dragging the map writes its centre into the text boxes, which in turn raises
    ''' MapsSettingsChanged.
    ''' </summary>
    Private Sub GMap2_OnMapDrag() Handles GMap2.OnMapDrag
        MapLatTB.Text = GMap2.Position.Lat
        MapLngTB.Text = GMap2.Position.Lng
    End Sub
    ''' <summary>
    ''' Loads the selected map's view and zones. Setting zoom, bearing and the text boxes raises
    ''' MapsSettingsChanged, so the unsaved flag and the Edit Zones button are restored at the end,
    ''' after those assignments.
    ''' </summary>
    Private Sub MapList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MapList.SelectedIndexChanged
        CurrentMap = AppSettings.GetTrack(MapList.SelectedItem)
        If CurrentMap IsNot Nothing Then
            GMap2.Zoom = CurrentMap.Zoom
            MapBearing.Value = CurrentMap.Bearing
            MapLatTB.Text = CurrentMap.Location.Lat
            MapLngTB.Text = CurrentMap.Location.Lng
            GMap2.Position = CurrentMap.Location
            LoadOnStartCB.Checked = CurrentMap.LoadOnStart
            ZonesOverlay.Polygons.Clear()
            ' Zones are drawn from last to first; zones without a polygon are skipped.
            For x = CurrentMap.ZoneList.Count - 1 To 0 Step -1
                If CurrentMap.ZoneList(x).Poly IsNot Nothing Then ZonesOverlay.Polygons.Add(CurrentMap.ZoneList(x).GetNotGhost)
            Next
        End If
        MapsChanged = False
        EditZonesBTN.Enabled = True
        GMap2.Refresh()
    End Sub
#Region "Zones Section"
    ''' <summary>
    ''' Rebuilds the zone list and the linked-zone choices from CurrentMap in reverse order, with
    ''' None first in the linked list. Selecting index 0 raises ZonesListCB_SelectedIndexChanged,
    ''' which loads that zone; with no zones the zone editors are blanked.
    ''' </summary>
    Private Sub ReloadZoneList()
        If CurrentMap IsNot Nothing Then
            ZonesListCB.Items.Clear()
            LinkedZoneLB.Items.Clear()
            LinkedZoneLB.Items.Add("None")
            If CurrentMap.ZoneList IsNot Nothing Then
                If CurrentMap.ZoneList.Count > 0 Then
                    For x = CurrentMap.ZoneList.Count - 1 To 0 Step -1
                        ZonesListCB.Items.Add(CurrentMap.ZoneList(x).Name)
                        LinkedZoneLB.Items.Add(CurrentMap.ZoneList(x).Name)
                    Next
                    ZonesListCB.SelectedIndex = 0
                End If
            End If
            If ZonesListCB.Items.Count = 0 Then
                ZonesListCB.Text = ""
                ZoneTypeLB.Text = ""
                LinkedZoneLB.Text = ""
                BlueWhenSafeBTN.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' CheckZoneName is treated as true when the name is already used in CurrentMap.
    ''' </summary>
    Private Sub ZonesAddBtn_Click(sender As Object, e As EventArgs) Handles ZonesAddBtn.Click

        Dim NewZone As String = InputBox("Please enter a unique Zone name", "New Zone Name", "", 100, 100)
        If NewZone <> "" Then
            If CurrentMap.CheckZoneName(NewZone) Then
                MsgBox("Name is not Unique, please try again", MsgBoxStyle.Exclamation, "Warning")
                Return
            Else
                Dim AddedZone As New Zones(NewZone)
                AddedZone.Name = NewZone
                CurrentMap.ZoneList.Add(AddedZone)
                ReloadZoneList()
            End If
        End If
    End Sub
    Private Sub ZoneRenameBTN_Click(sender As Object, e As EventArgs) Handles ZoneRenameBTN.Click
        Dim NewZone As String = InputBox("Please enter a new unique Zone name", "New Zone Name", ZonesListCB.SelectedItem, 100, 100)
        If (NewZone <> "") And (NewZone <> ZonesListCB.SelectedItem) Then
            If CurrentMap.CheckZoneName(NewZone) Then
                MsgBox("Name is not Unique, please try again", MsgBoxStyle.Exclamation, "Warning")
                Return
            Else
                If CurrentMap.RenameZone(ZonesListCB.SelectedItem, NewZone) Then
                    ReloadZoneList()
                Else
                    MsgBox("Unknown Error")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The zone list is rebuilt whether or not removal succeeded.
    ''' </summary>
    Private Sub ZonesRemoveBTN_Click(sender As Object, e As EventArgs) Handles ZonesRemoveBTN.Click
        Select Case MsgBox("Are you sure you want to remove " & ZonesListCB.SelectedItem, MsgBoxStyle.YesNo, "Delete Zone and Data")
            Case MsgBoxResult.Yes
                If Not CurrentMap.RemoveZone(ZonesListCB.SelectedItem) Then
                    MsgBox("Unknown Error")
                End If
                ReloadZoneList()
        End Select
    End Sub
    ''' <summary>
    ''' Stores the selected list index as the zone type and the linked-zone text as shown, then
    ''' saves all settings; any exception is shown to the user.
    ''' </summary>
    Private Sub ZonesSaveBTN_Click(sender As Object, e As EventArgs) Handles ZonesSaveBTN.Click
        Try
            CurrentMap.GetZone(ZonesListCB.SelectedItem).ZoneType = ZoneTypeLB.SelectedIndex
            CurrentMap.GetZone(ZonesListCB.SelectedItem).LinkedZone = LinkedZoneLB.Text
            AppSettings.SaveMe()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the chosen zone into the editors, showing None when no linked zone is stored.
    ''' Exceptions are swallowed, so a failure leaves whatever the editors already showed.
    ''' </summary>
    Private Sub ZonesListCB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ZonesListCB.SelectedIndexChanged
        Try
            CurrentZone = CurrentMap.GetZone(ZonesListCB.SelectedItem)
            If CurrentZone IsNot Nothing Then
                ZoneTypeLB.SelectedIndex = CurrentZone.ZoneType
                If CurrentZone.LinkedZone Is Nothing Then
                    LinkedZoneLB.Text = "None"
                Else
                    LinkedZoneLB.Text = CurrentZone.LinkedZone
                End If
                UpdatePointsList()
            End If
            ZonesChanged = False
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Makes sure the zone has a points list and a polygon, then rebuilds ZonePointsList from the
    ''' polygon's points in order, so list row and polygon index match. Selecting the first row
    ''' raises ZonePointsList_SelectedIndexChanged to place the markers; with no points the markers
    ''' are removed. The overlay is then redrawn with the current zone solid and every other zone of
    ''' CurrentMap as a ghost.
    ''' </summary>
    Private Sub UpdatePointsList()
        If CurrentZone IsNot Nothing Then
            If CurrentZone.PointsList Is Nothing Then CurrentZone.PointsList = New List(Of PointLatLng)
            ' A new polygon is built from PointsList; all later vertex edits go through
            ' Poly.Points.
            If CurrentZone.Poly Is Nothing Then CurrentZone.Poly = New GMapPolygon(CurrentZone.PointsList, CurrentZone.Name)
            ZonePointsList.Items.Clear()
            For Each points In CurrentZone.Poly.Points
                ZonePointsList.Items.Add(New ListViewItem(New String() {points.Lat, points.Lng}))
            Next
            If ZonePointsList.Items.Count > 0 Then
                ZonePointsList.Items(0).Selected = True
            Else
                IconOverlay.Markers.Clear()
            End If
            ZonesOverlay.Polygons.Clear()
            ZonesOverlay.Polygons.Add(CurrentZone.GetNotGhost)
            For Each Zone In CurrentMap.ZoneList
                If Zone.Name <> CurrentZone.Name Then
                    ZonesOverlay.Polygons.Add(Zone.GetGhost)
                End If
            Next
            GMap2.Refresh()
        End If
    End Sub
    Private Sub AddPointBTN_Click(sender As Object, e As EventArgs) Handles AddPointBTN.Click
        AddPoint(GMap2.Position)
    End Sub
    ''' <summary>
    ''' Adds a vertex at position. With no row selected it is appended; with the last row selected
    ''' it is appended and the new last row selected; otherwise it is inserted just after the
    ''' selected vertex. Example: for A, B, C with B selected, the result is A, B, P, C with P
    ''' selected.
    ''' </summary>
    Private Sub AddPoint(position As PointLatLng)
        If CurrentZone IsNot Nothing Then
            If ZonePointsList.SelectedItems.Count > 0 Then
                If (ZonePointsList.SelectedItems.Count > 0) And (ZonePointsList.SelectedIndices(0) = ZonePointsList.Items.Count - 1) Then
                    CurrentZone.Poly.Points.Add(position)
                    UpdatePointsList()
                    ZonePointsList.Items(ZonePointsList.Items.Count - 1).Selected = True
                ElseIf (ZonePointsList.SelectedItems.Count > 0) And (ZonePointsList.SelectedIndices(0) < ZonePointsList.Items.Count - 1) Then
                    For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                        ' The selected row is matched to a vertex by comparing each coordinate's
                        ' ToString with the row text, searching from the end, so with duplicate
                        ' coordinates the later vertex is used.
                        If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                            CurrentZone.Poly.Points.Insert(x + 1, position)
                            UpdatePointsList()
                            ' Rows were rebuilt in polygon order, so x + 1 is the row of the
                            ' inserted vertex.
                            ZonePointsList.Items(x + 1).Selected = True
                            Exit For
                        End If
                    Next
                End If
            Else
                CurrentZone.Poly.Points.Add(position)
                UpdatePointsList()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the vertex shown in the selected row from both the polygon and the list, hides the
    ''' selected-point marker and redraws.
    ''' </summary>
    Private Sub RemovePointBTN_Click(sender As Object, e As EventArgs) Handles RemovePointBTN.Click
        If ZonePointsList.SelectedItems.Count > 0 Then
            For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                    CurrentZone.Poly.Points.RemoveAt(x)
                    ZonePointsList.Items.RemoveAt(ZonePointsList.SelectedIndices(0))
                    CheckSelectedMarker(False)
                    UpdatePointsList()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Places the green pushpin on the first row's point and the red marker on the selected row's
    ''' point, converting the row text back to numbers; the markers are created on first use and
    ''' afterwards only moved.
    ''' </summary>
    Private Sub ZonePointsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ZonePointsList.SelectedIndexChanged
        If ZonePointsList.SelectedItems.Count > 0 Then
            If FirstMarker IsNot Nothing Then
                FirstMarker.Position = New PointLatLng(ZonePointsList.Items(0).SubItems(0).Text, ZonePointsList.Items(0).SubItems(1).Text)
            Else
                FirstMarker = New GMarkerGoogle(New PointLatLng(ZonePointsList.Items(0).SubItems(0).Text, ZonePointsList.Items(0).SubItems(1).Text), GMarkerGoogleType.green_pushpin)
            End If
            If SelectedMarker IsNot Nothing Then
                SelectedMarker.Position = New PointLatLng(ZonePointsList.SelectedItems(0).SubItems(0).Text, ZonePointsList.SelectedItems(0).SubItems(1).Text)
            Else
                SelectedMarker = New GMarkerGoogle(New PointLatLng(ZonePointsList.SelectedItems(0).SubItems(0).Text, ZonePointsList.SelectedItems(0).SubItems(1).Text), GMarkerGoogleType.red_small)
            End If
            CheckSelectedMarker(True)
            CheckFirstMarker(True)
        End If
    End Sub
    ''' <summary>
    ''' Adds or removes the marker only when its presence differs from Display, and refreshes the
    ''' map only then, so repeated calls cause no extra refresh.
    ''' </summary>
    Private Sub CheckFirstMarker(Optional Display As Boolean = True)
        If Display Then
            If Not IconOverlay.Markers.Contains(FirstMarker) Then
                IconOverlay.Markers.Add(FirstMarker)
                GMap2.Refresh()
            End If
        Else
            If IconOverlay.Markers.Contains(FirstMarker) Then
                IconOverlay.Markers.Remove(FirstMarker)
                GMap2.Refresh()
            End If
        End If
    End Sub
    Private Sub CheckSelectedMarker(Optional Display As Boolean = True)
        If Display Then
            If Not IconOverlay.Markers.Contains(SelectedMarker) Then
                IconOverlay.Markers.Add(SelectedMarker)
                GMap2.Refresh()
            End If
        Else
            If IconOverlay.Markers.Contains(SelectedMarker) Then
                IconOverlay.Markers.Remove(SelectedMarker)
                GMap2.Refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Swaps the selected vertex with the one before it and keeps it selected. Example: A, B, C
    ''' with C selected becomes A, C, B with row 1 selected; the first row cannot move up.
    ''' </summary>
    Private Sub PointUpBTN_Click(sender As Object, e As EventArgs) Handles PointUpBTN.Click
        If (ZonePointsList.SelectedItems.Count > 0) Then
            If (ZonePointsList.SelectedItems.Count > 0) And (ZonePointsList.SelectedIndices(0) > 0) Then
                For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                    If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                        Dim MovedPoint As PointLatLng = CurrentZone.Poly.Points(x)
                        CurrentZone.Poly.Points.RemoveAt(x)
                        CurrentZone.Poly.Points.Insert(x - 1, MovedPoint)
                        UpdatePointsList()
                        ZonePointsList.Items(x - 1).Selected = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirror of PointUpBTN_Click; the last row cannot move down.
    ''' </summary>
    Private Sub PointDownBTN_Click(sender As Object, e As EventArgs) Handles PointDownBTN.Click
        If (ZonePointsList.SelectedItems.Count > 0) Then
            If (ZonePointsList.SelectedItems.Count > 0) And (ZonePointsList.SelectedIndices(0) < ZonePointsList.Items.Count - 1) Then
                For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                    If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                        Dim MovedPoint As PointLatLng = CurrentZone.Poly.Points(x)
                        CurrentZone.Poly.Points.RemoveAt(x)
                        CurrentZone.Poly.Points.Insert(x + 1, MovedPoint)
                        UpdatePointsList()
                        ZonePointsList.Items(x + 1).Selected = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Detaches both overlays and clears the shared zones overlay so the next instance starts
    ''' without these polygons; the dialog result is set to OK on every close.
    ''' </summary>
    Private Sub Configure_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        GMap2.Overlays.Clear()
        ZonesOverlay.Clear()
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Exports only when a map is both loaded and selected; MapObjects writes it to the chosen
    ''' file.
    ''' </summary>
    Private Sub ExportMapBTN_Click(sender As Object, e As EventArgs) Handles ExportMapBTN.Click
        If (CurrentMap IsNot Nothing) And (MapList.SelectedItem IsNot Nothing) Then
            Dim FileDIA As New SaveFileDialog
            FileDIA.Filter = "Data File|*.dat"
            FileDIA.Title = "Save a map to File"
            Dim result As System.Windows.Forms.DialogResult = FileDIA.ShowDialog()
            If FileDIA.FileName <> "" And result = System.Windows.Forms.DialogResult.OK Then
                MapObjects.SaveMapObject(FileDIA.FileName, CurrentMap)
            End If
        Else
            MsgBox("Please select a Map to Export")
        End If

    End Sub
    ''' <summary>
    ''' Imports a map file; on a name clash the user chooses whether to replace the stored map,
    ''' which is removed before the imported one is added.
    ''' </summary>
    Private Sub ImportMapBTN_Click(sender As Object, e As EventArgs) Handles ImportMapBTN.Click
        Dim FileDIA As New OpenFileDialog
        FileDIA.Filter = "Data File|*.dat"
        FileDIA.Title = "Load a map from File"
        Dim result As System.Windows.Forms.DialogResult = FileDIA.ShowDialog()
        If FileDIA.FileName <> "" And result = System.Windows.Forms.DialogResult.OK Then
            Dim _Map As Maps = MapObjects.LoadMapObject(FileDIA.FileName)
            If _Map IsNot Nothing Then
                If AppSettings.CheckTrackName(_Map.Name) Then
                    If MsgBox("Name is not Unique, Would you like to overwrite existing map?", MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                        If Not AppSettings.RemoveTrack(_Map.Name) Then
                            MsgBox("Unknown Error")
                            Return
                        End If
                    Else
                        MsgBox("Import Canceled")
                        Return
                    End If
                End If
                AppSettings.TrackList.Add(_Map)
                ReloadMapList()
            Else
                MsgBox("Map File was Invalid")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Left button on the map with a zone loaded: a click within PointClose tolerance of a vertex
    ''' starts dragging it. Otherwise a vertex is added at the click through AddPoint and the search
    ''' is repeated, so the new vertex becomes the dragged one.
    ''' </summary>
    Private Sub GMap2_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap2.MouseDown
        If e.Button = MouseButtons.Left Then
            Dim Lat As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lat
            Dim Lng As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lng
            Console.WriteLine(String.Format("{0}, {1} ", Lat, Lng))
            If CurrentZone IsNot Nothing Then
                If ZonePointsList.Items.Count > 0 Then
                    ' The search runs from the last vertex, so where vertices overlap the later
                    ' one is picked.
                    For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                        If PointClose(GMap2.FromLocalToLatLng(e.X, e.Y), CurrentZone.Poly.Points(x)) Then
                            DraggedPoint = x
                            Exit For
                        End If
                    Next
                End If
                If DraggedPoint = -1 Then
                    AddPoint(New PointLatLng(Lat, Lng))
                    For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                        If PointClose(GMap2.FromLocalToLatLng(e.X, e.Y), CurrentZone.Poly.Points(x)) Then
                            DraggedPoint = x
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' While dragging, the vertex follows the cursor, and the list and overlay are rebuilt on each
    ''' move.
    ''' </summary>
    Private Sub GMap2_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap2.MouseMove
        If e.Button = MouseButtons.Left And DraggedPoint <> -1 Then
            Dim Lat As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lat
            Dim Lng As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lng
            If DraggedPoint <> -1 Then
                CurrentZone.Poly.Points(DraggedPoint) = New PointLatLng(Lat, Lng)
                UpdatePointsList()
            End If
            GMap2.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Ends the drag and selects the dragged vertex's row, whose index equals its polygon index.
    ''' </summary>
    Private Sub GMap2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles GMap2.MouseUp
        If e.Button = MouseButtons.Left And DraggedPoint <> -1 Then
            UpdatePointsList()
            ZonePointsList.Items(DraggedPoint).Selected = True
            DraggedPoint = -1
        End If
    End Sub
    ''' <summary>
    ''' Moves the selected vertex to the clicked location, keeping its place in the polygon, and
    ''' reselects its row.
    ''' </summary>
    Private Sub GMap2_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim Lat As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lat
            Dim Lng As Double = GMap2.FromLocalToLatLng(e.X, e.Y).Lng
            Console.WriteLine(String.Format("{0}, {1} ", Lat, Lng))
            If ZonePointsList.SelectedItems.Count > 0 Then
                For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                    If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                        CurrentZone.Poly.Points.RemoveAt(x)
                        CurrentZone.Poly.Points.Insert(x, GMap2.FromLocalToLatLng(e.X, e.Y))
                        UpdatePointsList()
                        ZonePointsList.Items(x).Selected = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when point lies strictly inside 0.00005 degrees either side of target on both axes.
    ''' Example: target (10, 20) and point (10.00003, 19.99996) gives True; point (10.0001, 20)
    ''' gives False.
    ''' </summary>
    Private Function PointClose(ByVal point As PointLatLng, target As PointLatLng) As Boolean
        Dim Tolerance As Double = 0.00005
        If ((point.Lat > target.Lat - Tolerance) And (point.Lat < target.Lat + Tolerance)) AndAlso ((point.Lng > target.Lng - Tolerance) And (point.Lng < target.Lng + Tolerance)) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Keys on the map while the zone has points: Delete removes the selected vertex, and Up and
    ''' Down move the selection with wrap-around. Example: with 3 rows and row 0 selected, Up
    ''' selects row 2 and Down selects row 1.
    ''' </summary>
    Private Sub GMap2_KeyUp(sender As Object, e As KeyEventArgs) Handles GMap2.KeyUp
        If ZonePointsList.Items.Count > 0 Then
            If e.KeyCode = Keys.Delete Then 'delete
                If ZonePointsList.SelectedItems.Count > 0 Then
                    For x = CurrentZone.Poly.Points.Count - 1 To 0 Step -1
                        If (CurrentZone.Poly.Points(x).Lat.ToString = ZonePointsList.SelectedItems(0).SubItems(0).Text) And (CurrentZone.Poly.Points(x).Lng.ToString = ZonePointsList.SelectedItems(0).SubItems(1).Text) Then
                            CurrentZone.Poly.Points.RemoveAt(x)
                            ZonePointsList.Items.RemoveAt(ZonePointsList.SelectedIndices(0))
                            CheckSelectedMarker(False)
                            UpdatePointsList()
                            ' x is the removed vertex's index, so x - 1 is the row before it in
                            ' the rebuilt list; when the first vertex was removed, the new first
                            ' row is selected instead.
                            If ZonePointsList.Items.Count > 0 And x > 0 Then
                                ZonePointsList.Items(x - 1).Selected = True
                            ElseIf ZonePointsList.Items.Count > 0 Then
                                ZonePointsList.Items(0).Selected = True
                            End If
                            Exit For
                        End If
                    Next
                End If
            ElseIf e.KeyCode = Keys.Up And ZonePointsList.SelectedItems.Count > 0 Then
                Dim index As Integer = ZonePointsList.Items.IndexOf(ZonePointsList.SelectedItems(0))
                If index > 0 Then
                    ZonePointsList.Items(index - 1).Selected = True
                Else
                    ZonePointsList.Items(ZonePointsList.Items.Count - 1).Selected = True
                End If
            ElseIf e.KeyCode = Keys.Down And ZonePointsList.SelectedItems.Count > 0 Then
                Dim index As Integer = ZonePointsList.Items.IndexOf(ZonePointsList.SelectedItems(0))
                If index < ZonePointsList.Items.Count - 1 Then
                    ZonePointsList.Items(index + 1).Selected = True
                Else
                    ZonePointsList.Items(0).Selected = True
                End If
            End If
        End If
    End Sub
End Class
