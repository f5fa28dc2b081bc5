Imports FenteTia
Imports GMap.NET

' The map editor (Configure) as Form1's Map Editor menu item opens it.
<Collection("Application data folder")>
Public Class MapEditorTests
    Implements IDisposable
    ''' <summary>
    ''' Field initialisers run in declaration order, so OwnAppData.Use() has run before
    ''' NewRegistration() and before Form1 is built on that registration.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Registration As RegPlug = OwnAppData.NewRegistration()
    ''' <summary>
    ''' Form1 gets this registration and its ErrorLog, and the first test reads the editor's saved
    ''' AppSettings.dat from Registration._FileLocation.
    ''' </summary>
    Private ReadOnly Main As New Form1 With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}

    Public Sub New()
        ' Each test gets a new instance, so each starts with a fresh visible main window, and Edit
        ' clicks its Map Editor menu item.
        Main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every open form is closed, including any dialog still up, before its data folder is
        ' deleted.
        FormDriver.CloseAll()
        Directory.Delete(AppData, True)
    End Sub

    ' Opens the editor from the menu, lets Act drive it, and closes it as a user would. A message
    ' box nobody answers is closed after ten seconds, and the test fails.
    Private Sub Edit(Act As Action(Of Configure))
        ' Failures is a shared module list, so anything left in it by an earlier test's Answer is
        ' cleared first.
        MapDriver.Failures.Clear()
        ' A Windows Forms timer ticks on the UI thread, so it still fires while PerformClick below
        ' is blocked inside the editor's modal loop.
        Dim Watchdog As New System.Windows.Forms.Timer With {.Interval = 10000}
        AddHandler Watchdog.Tick, Sub()
                                      MapDriver.Failures.Add(New TimeoutException("A dialog was left open"))
                                      ' Closing the last open form ends the modal loop it runs.
                                      ' The blocked click then returns, and the timeout recorded
                                      ' above fails the assertion on Failures.
                                      Application.OpenForms.Cast(Of Form).Last().Close()
                                  End Sub
        Watchdog.Start()
        ' This must be armed before the click, because PerformClick does not return until the
        ' editor has closed.
        FormDriver.OnOpen(Of Configure)(Act)
        Main.MapEditorToolStripMenuItem.PerformClick()
        ' Stopping here keeps the watchdog from closing forms once the editor is gone.
        Watchdog.Stop()
        ' An assertion that fails inside Act is caught by the timer handler and stored in Failure,
        ' so it only fails the test here.
        Assert.Null(FormDriver.Failure)
        Assert.Empty(MapDriver.Failures)
    End Sub

    ' Adds a map, drags the view with the right button from 0,0 at zoom 2 to about -37.7, 144.1,
    ' zooms in to 16 and saves it to load on start.
    Private Sub AddTrack(Editor As Configure, Name As String)
        ' Answer is armed first because the click opens the name InputBox modally and waits on it.
        Answer("New Map Name", Typing(Name))
        Editor.AddNewMapBTN.PerformClick()
        Dim Map As Control = Editor.GMap2
        ' The right-button drag moves 411 pixels left and 116 up. These deltas only land where
        ' intended at the starting zoom of 2, so the zoom changes come after the drag.
        Raise(Map, "MouseDown", New MouseEventArgs(MouseButtons.Right, 1, 800, 400, 0))
        Raise(Map, "MouseMove", New MouseEventArgs(MouseButtons.Right, 0, 389, 284, 0))
        Raise(Map, "MouseUp", New MouseEventArgs(MouseButtons.Right, 1, 389, 284, 0))
        ' Fourteen clicks, one for each Z from 3 to 16, raise the zoom from 2 to 16, the value the
        ' first test checks on Main.GMap1.
        For Z As Integer = 3 To 16
            Editor.MapZoomIn.PerformClick()
        Next
        ' Load on start is ticked before saving. The first test checks that this map is the one
        ' Main shows and that GetDefaultTrack returns it.
        Editor.LoadOnStartCB.Checked = True
        Editor.MapSaveBTN.PerformClick()
    End Sub

    ' Adds a zone and places its points with left clicks at these offsets from the map centre.
    Private Sub AddZone(Editor As Configure, Name As String, ParamArray Offsets As Point())
        Answer("New Zone Name", Typing(Name))
        Editor.ZonesAddBtn.PerformClick()
        For Each Offset As Point In Offsets
            ' Offsets are in pixels from the map's centre, found by integer division of its size.
            ' With no offsets the zone gets a name but no points.
            LeftClick(Editor.GMap2, Editor.GMap2.Width \ 2 + Offset.X, Editor.GMap2.Height \ 2 + Offset.Y)
        Next
    End Sub

    Private Function Rows(Editor As Configure) As String()
        ' Rows come out as "lat,lng" text from the first two sub-items, the same form the tests
        ' build with Lat & "," & Lng, so they compare as strings.
        Return Editor.ZonePointsList.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(0).Text & "," & r.SubItems(1).Text).ToArray()
    End Function

    <Fact>
    Public Sub ATrackWithZonesMadeInTheEditorIsLoadedByTheMainWindow()
        Dim Saved As PointLatLng
        Edit(Sub(Editor)
                 AddTrack(Editor, "Calder")
                 ' The saved position is read back from the editor's text boxes with CDbl, which
                 ' parses in the current culture.
                 Saved = New PointLatLng(CDbl(Editor.MapLatTB.Text), CDbl(Editor.MapLngTB.Text))
                 Editor.EditZonesBTN.PerformClick()
                 ' A 200 by 200 pixel square around the centre. The saved centre falls inside it,
                 ' which the IsInside check on the main map confirms.
                 AddZone(Editor, "Turn 1", New Point(-100, -100), New Point(100, -100), New Point(100, 100), New Point(-100, 100))
                 Editor.ZonesSaveBTN.PerformClick()
                 AddZone(Editor, "Pit lane", New Point(150, -100), New Point(250, -100), New Point(200, 100))
                 ' The type and linked zone are set after the points and before the second save;
                 ' the saved file is checked for both.
                 Editor.ZoneTypeLB.SelectedIndex = ZoneType.Safety
                 Editor.LinkedZoneLB.Text = "Turn 1"
                 Editor.ZonesSaveBTN.PerformClick()
                 Editor.ZonesDoneBTN.PerformClick()
                 Assert.Equal(2, Configure.ZonesOverlay.Polygons.Count)
             End Sub)
        Assert.Equal(Saved, Main.GMap1.Position)
        Assert.Equal(16, Main.GMap1.Zoom)
        Assert.Equal("Calder", Main.MapPresetList.Text)
        ' The zones come back as Pit lane then Turn 1, not in the order they were added.
        Assert.Equal({"Pit lane", "Turn 1"}, Main.ZonelistCB.Items.Cast(Of String))
        ' Polygon 1 is the four-point square, which is why the IsInside check uses index 1.
        Assert.Equal({3, 4}, Form1.ZonesOverlay.Polygons.Select(Function(p) p.Points.Count))
        Assert.True(Form1.ZonesOverlay.Polygons(1).IsInside(Saved))

        ' Backslashes become slashes so the path works as a file path under Mono.
        Dim Track As Maps = Objects.LoadObject(Path.Combine(Registration._FileLocation.Replace("\", "/"), "AppSettings.dat")).GetDefaultTrack()
        Assert.Equal("Calder", Track.Name)
        Assert.Equal(ZoneType.Safety, CType(Track.GetZone("Pit lane").ZoneType, ZoneType))
        Assert.Equal("Turn 1", Track.GetZone("Pit lane").LinkedZone)
        Assert.Equal(4, Track.GetZone("Turn 1").Poly.Points.Count)
    End Sub

    <Fact>
    Public Sub MapsAndZonesAreRenamedAndRemoved()
        Edit(Sub(Editor)
                 AddTrack(Editor, "Sandown")
                 AddTrack(Editor, "Calder")
                 Answer("New Map Name", Typing("Winton"))
                 Editor.RenameMapBTN.PerformClick()
                 ' Calder, added last and so the current map, is renamed to Winton and listed
                 ' ahead of Sandown.
                 Assert.Equal({"Winton", "Sandown"}, Editor.MapList.Items.Cast(Of String))
                 Answer("Delete Map and Data", Pressing("Yes"))
                 Editor.RemoveCurrentMapBTN.PerformClick()
                 Assert.Equal({"Sandown"}, Editor.MapList.Items.Cast(Of String))
                 Editor.LoadOnStartCB.Checked = True
                 Editor.MapSaveBTN.PerformClick()

                 Editor.EditZonesBTN.PerformClick()
                 ' These zones are added with names only and no points.
                 AddZone(Editor, "Turn 1")
                 AddZone(Editor, "Turn 2")
                 Answer("New Zone Name", Typing("Hairpin"))
                 Editor.ZoneRenameBTN.PerformClick()
                 Assert.Equal({"Hairpin", "Turn 1"}, Editor.ZonesListCB.Items.Cast(Of String))
                 Answer("Delete Zone and Data", Pressing("Yes"))
                 Editor.ZonesRemoveBTN.PerformClick()
                 Assert.Equal({"Turn 1"}, Editor.ZonesListCB.Items.Cast(Of String))
                 ' The linked-zone list offers None plus the remaining zones, so a removed zone
                 ' stops being a link target.
                 Assert.Equal({"None", "Turn 1"}, Editor.LinkedZoneLB.Items.Cast(Of String))
             End Sub)
        Assert.Equal({"Sandown"}, Main.MapPresetList.Items.Cast(Of String))
        Assert.Equal({"Turn 1"}, Main.ZonelistCB.Items.Cast(Of String))
    End Sub

    <Fact>
    Public Sub PointsAreAddedMovedDraggedAndRemovedWithButtonsMouseAndKeys()
        Edit(Sub(Editor)
                 AddTrack(Editor, "Calder")
                 Editor.EditZonesBTN.PerformClick()
                 ' A holds the three points as row strings: left of, above and right of the
                 ' centre.
                 AddZone(Editor, "Turn 1", New Point(-100, 0), New Point(0, -100), New Point(100, 0))
                 Dim A As String() = Rows(Editor)
                 ' AddPointBTN appends the map's centre as a fourth row.
                 Editor.AddPointBTN.PerformClick()
                 Dim Centre As String = Editor.GMap2.Position.Lat & "," & Editor.GMap2.Position.Lng
                 Assert.Equal(A.Append(Centre), Rows(Editor))

                 Editor.ZonePointsList.Items(1).Selected = True
                 ' Moving item 1 up swaps it with item 0, and the selection follows the moved
                 ' point.
                 Editor.PointUpBTN.PerformClick()
                 Assert.Equal({A(1), A(0), A(2), Centre}, Rows(Editor))
                 Assert.True(Editor.ZonePointsList.Items(0).Selected)
                 ' The same point moves down twice: {A1,A0,A2} becomes {A0,A1,A2}, then
                 ' {A0,A2,A1}.
                 Editor.PointDownBTN.PerformClick()
                 Editor.PointDownBTN.PerformClick()
                 Assert.Equal({A(0), A(2), A(1), Centre}, Rows(Editor))
                 Editor.RemovePointBTN.PerformClick()
                 Assert.Equal({A(0), A(2), Centre}, Rows(Editor))

                 Dim Map As Control = Editor.GMap2
                 ' The drag starts on the centre point, the last row, and drops it 50 pixels
                 ' lower; that row becomes the dropped position.
                 Raise(Map, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, Map.Width \ 2, Map.Height \ 2, 0))
                 Raise(Map, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, Map.Width \ 2, Map.Height \ 2 + 50, 0))
                 Raise(Map, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, Map.Width \ 2, Map.Height \ 2 + 50, 0))
                 ' The expected row uses the map's own pixel-to-lat/lng conversion, so it matches
                 ' exactly.
                 Dim Dropped As PointLatLng = Editor.GMap2.FromLocalToLatLng(Map.Width \ 2, Map.Height \ 2 + 50)
                 Assert.Equal({A(0), A(2), Dropped.Lat & "," & Dropped.Lng}, Rows(Editor))
                 Assert.True(Editor.ZonePointsList.Items(2).Selected)

                 ' KeyUp on the map moves the selection and wraps at both ends: Down from row 2
                 ' selects 0, Up from 0 selects 2.
                 Raise(Map, "KeyUp", New KeyEventArgs(Keys.Down))
                 Assert.True(Editor.ZonePointsList.Items(0).Selected)
                 Raise(Map, "KeyUp", New KeyEventArgs(Keys.Up))
                 Assert.True(Editor.ZonePointsList.Items(2).Selected)
                 Raise(Map, "KeyUp", New KeyEventArgs(Keys.Up))
                 ' Up moves the selection to row 1 (A2), and Delete removes it; the selection
                 ' lands on row 0.
                 Raise(Map, "KeyUp", New KeyEventArgs(Keys.Delete))
                 Assert.Equal({A(0), Dropped.Lat & "," & Dropped.Lng}, Rows(Editor))
                 Assert.True(Editor.ZonePointsList.Items(0).Selected)
                 Editor.ZonePointsList.SelectedItems.Clear()
                 ' With nothing selected, Up must not throw. Anything it throws is caught into
                 ' Failure and fails Edit.
                 Raise(Map, "KeyUp", New KeyEventArgs(Keys.Up))
                 Editor.ZonesSaveBTN.PerformClick()
             End Sub)
        ' Only the two remaining points reach the main window's polygon.
        Assert.Equal(2, Form1.ZonesOverlay.Polygons.Single().Points.Count)
    End Sub

    <Fact>
    Public Sub AnExportedMapIsImportedBack()
        ' The export goes inside AppData, so Dispose removes it.
        Dim Exported As String = Path.Combine(AppData, "Calder.dat")
        Edit(Sub(Editor)
                 AddTrack(Editor, "Calder")
                 Editor.EditZonesBTN.PerformClick()
                 AddZone(Editor, "Turn 1", New Point(-100, 0), New Point(0, -100), New Point(100, 0))
                 Editor.ZonesDoneBTN.PerformClick()
                 ' The file dialog is modal, so Answer is armed before the click. Choosing types
                 ' the full path as the file name.
                 Answer("Save a map to File", Choosing(Exported))
                 Editor.ExportMapBTN.PerformClick()
                 Assert.True(File.Exists(Exported))
                 Answer("Delete Map and Data", Pressing("Yes"))
                 Editor.RemoveCurrentMapBTN.PerformClick()
                 ' Removing the only map empties the list, so the import below has to recreate it.
                 Assert.Empty(Editor.MapList.Items)
                 Answer("Load a map from File", Choosing(Exported))
                 Editor.ImportMapBTN.PerformClick()
                 Assert.Equal({"Calder"}, Editor.MapList.Items.Cast(Of String))
             End Sub)
        Assert.Equal({"Turn 1"}, Main.ZonelistCB.Items.Cast(Of String))
        ' The import brings back the zone with all three of its points.
        Assert.Equal(3, Form1.ZonesOverlay.Polygons.Single().Points.Count)
    End Sub
End Class
