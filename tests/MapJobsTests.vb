Imports System.Reflection
Imports FenteTia
Imports GMap.NET
Imports GMap.NET.MapProviders
Imports MylapsSDK.Objects

' Input a user gives a control that has no public way in: the control's own protected On<Event>,
' as Mono raises it for a real mouse or key action. Mono shows InputBox, MsgBox and file dialogs
' as plain forms, known by their title.
Friend Module MapDriver
    ''' <summary>
    ''' GetMethod finds the protected On&lt;Event&gt; method through the control's runtime type.
    ''' Invoking it runs the control's own handling and then its event handlers, as real input
    ''' would.
    ''' </summary>
    Sub Raise(Target As Control, EventName As String, Args As EventArgs)
        Target.GetType().GetMethod("On" & EventName, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, {Args})
    End Sub

    ' Mono's order for a left click: down, then on release Click and MouseClick, then up.
    Sub LeftClick(Target As Control, X As Integer, Y As Integer)
        ' The same arguments, with a click count of 1, go to all four calls.
        Dim Args As New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)
        Raise(Target, "MouseDown", Args)
        Raise(Target, "Click", Args)
        Raise(Target, "MouseClick", Args)
        Raise(Target, "MouseUp", Args)
    End Sub

    ' Acts on the next form titled Title once it shows, then closes it unless the act did.
    Public Failures As New List(Of Exception)
    ''' <summary>
    ''' This works like FormDriver.OnOpen but matches the dialog by title and visibility. Failures
    ''' collects what every answer throws, so several answers in one test are all reported.
    ''' </summary>
    Sub Answer(Title As String, Act As Action(Of Form))
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler Tick.Tick, Sub()
                                  Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = Title AndAlso f.Visible)
                                  If Dialog Is Nothing Then Return
                                  Tick.Stop()
                                  Try
                                      Act(Dialog)
                                  Catch ex As Exception
                                      Failures.Add(ex)
                                  End Try
                                  ' Closing a dialog the act left open ends its modal loop, so the
                                  ' blocked PerformClick returns.
                                  If Not Dialog.IsDisposed AndAlso Dialog.Visible Then Dialog.Close()
                              End Sub
        Tick.Start()
    End Sub

    ' Types Text into an InputBox and presses OK.
    Function Typing(Text As String) As Action(Of Form)
        Return Sub(Box)
                   ' Single needs exactly one TextBox in the box; otherwise it throws, and the
                   ' throw lands in Failures.
                   Box.Controls.OfType(Of TextBox).Single().Text = Text
                   Box.AcceptButton.PerformClick()
               End Sub
    End Function

    ' Types a full path as the file name in Mono's file dialog and presses its Save or Open button.
    Function Choosing(FileName As String) As Action(Of Form)
        Return Sub(Dialog)
                   ' The file name is written into the first ComboBox whose style is DropDown.
                   Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                   Dialog.AcceptButton.PerformClick()
               End Sub
    End Function

    Function Pressing(Caption As String) As Action(Of Form)
        ' Removing "&" mnemonic markers lets a caption such as "&Yes" match "Yes".
        Return Sub(Box) Box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = Caption).PerformClick()
    End Function
End Module

<Collection("Application data folder")>
Public Class MapJobsTests
    Implements IDisposable
    ''' <summary>
    ''' Field initialisers run in order, so the folder is set up before the registration is made.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Registration As RegPlug = OwnAppData.NewRegistration()

    Public Sub Dispose() Implements IDisposable.Dispose
        FormDriver.CloseAll()
        Directory.Delete(AppData, True)
    End Sub

    ' A GPS fix as X2Connection hands it on to the notify list Form1 joined.
    Private Sub Fix(Main As Form1, Transponder As UInt32, Lat As Double, Lng As Double)
        ' Each call sends a list holding one fix for one transponder.
        Dim Fixes As New List(Of RfTransponderGpsInfo) From {New RfTransponderGpsInfo With {.RfTransponderId = Transponder, .Latitude = Lat, .Longitude = Lng}}
        ' Each delegate Form1 joined to the notify list is invoked directly, so no connection is
        ' needed for a fix to reach the map.
        For Each Notify In Main.X2Master.X2NotifyRfTransponderGpsInfo
            Notify(Fixes)
        Next
    End Sub

    Private Function CarMarkers(Main As Form1) As IEnumerable(Of WindowsForms.GMapMarker)
        ' Index 1 is the CarMarkers overlay, by the overlay order asserted in the clear-map test.
        Return Main.GMap1.Overlays(1).Markers
    End Function

    <Fact>
    Public Sub ProviderAndTypeChangeTheMapAndAreKeptAcrossARestart()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' With fresh settings the map opens on Google.
        Assert.Same(GoogleMapProvider.Instance, Main.GMap1.MapProvider)
        Main.MapProvider.SelectedIndex = 1
        Main.MapType.SelectedIndex = 2
        ' Provider index 1 with type index 2 selects Bing hybrid.
        Assert.Same(BingHybridMapProvider.Instance, Main.GMap1.MapProvider)
        Main.Close()

        ' Reopening with the same registration restores both selections and the provider.
        Main = X2Jobs.OpenMain(Registration)
        Assert.Equal(1, Main.MapProvider.SelectedIndex)
        Assert.Equal(2, Main.MapType.SelectedIndex)
        Assert.Same(BingHybridMapProvider.Instance, Main.GMap1.MapProvider)
    End Sub

    <Fact>
    Public Sub ZoomButtonsAndWheelZoomTheMapAndTheBearingWraps()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        Main.MapZoomIn.PerformClick()
        ' The button raises the zoom by one, to 3.
        Assert.Equal(3, Main.GMap1.Zoom)
        ' A wheel delta of 120 is one notch and raises the zoom by one level, which the label
        ' reports as 4.
        Raise(Main.GMap1, "MouseWheel", New MouseEventArgs(MouseButtons.None, 0, Main.GMap1.Width \ 2, Main.GMap1.Height \ 2, 120))
        Assert.Equal("Zoom: 4", Main.Label1.Text)
        Main.MapZoomOut.PerformClick()
        Assert.Equal(3, Main.GMap1.Zoom)

        ' Stepping down from 0 wraps to 359, and the map bearing follows as a Single; stepping up
        ' from 359 wraps back to 0.
        Main.MapBearing.DownButton()
        Assert.Equal(359D, Main.MapBearing.Value)
        Assert.Equal(359.0F, Main.GMap1.Bearing)
        Main.MapBearing.UpButton()
        Assert.Equal(0.0F, Main.GMap1.Bearing)
    End Sub

    <Fact>
    Public Sub ALeftClickOnTheMapPrintsItsPosition()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' A known position at zoom 16 makes the centre click map back to it within four decimals.
        Main.GMap1.Position = New PointLatLng(-37.8559, 144.6519)
        Main.GMap1.Zoom = 16
        Dim Printed As New StringWriter()
        Dim Before As TextWriter = Console.Out
        ' Console output is captured only for the click and restored in Finally, even if the click
        ' throws.
        Console.SetOut(Printed)
        Try
            LeftClick(Main.GMap1, Main.GMap1.Width \ 2, Main.GMap1.Height \ 2)
        Finally
            Console.SetOut(Before)
        End Try
        ' Threads left by earlier tests may print meanwhile; the click prints the one line of two numbers.
        Dim Line As String = Printed.ToString().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Single(Function(l) Text.RegularExpressions.Regex.IsMatch(l, "^-?[\d.]+, -?[\d.]+ $"))
        ' Splitting on the comma leaves a space around each number; Double.Parse accepts that
        ' whitespace by default.
        Dim LatLng As Double() = Line.Split(","c).Select(Function(s) Double.Parse(s)).ToArray()
        Assert.Equal(-37.8559, LatLng(0), 4)
        Assert.Equal(144.6519, LatLng(1), 4)
    End Sub

    ' Esc and the arrow keys act while Mono reports the window maximised, which takes a window
    ' manager; the test display has none, so only what the two menu items show is checked here.
    <Fact>
    Public Sub FullscreenAndSpectatorHideTheControlsAroundTheMap()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' In fullscreen the map grows by 295 pixels over this width.
        Dim MapWidth As Integer = Main.GMap1.Width
        Main.GoToFullscreenEscToExitToolStripMenuItem.PerformClick()
        Assert.Equal(FormBorderStyle.None, Main.FormBorderStyle)
        Assert.False(Main.MenuStrip1.Visible)
        Assert.False(Main.X2GroupBox.Visible)
        Assert.False(Main.MapControlsGroupBox.Visible)
        Assert.True(Main.ZoneControlGroupBox.Visible)
        Assert.Equal(MapWidth + 295, Main.GMap1.Width)

        ' A second Form1 is built directly on the same registration rather than through
        ' X2Jobs.OpenMain.
        Dim Spectator As New Form1 With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}
        Spectator.Show()
        Spectator.SpectatorFullscreenEscToExitToolStripMenuItem.PerformClick()
        Assert.False(Spectator.MenuStrip1.Visible)
        Assert.False(Spectator.ZoneControlGroupBox.Visible)
        Assert.False(Spectator.DroppedMsgLB.Visible)
    End Sub

    <Fact>
    Public Sub ClearMapAndShowOnlyNumbersRebuildTheCarsFromTheirNextFix()
        ' With Track:=True the track loaded at start brings the three zones checked below.
        Dim Main As Form1 = X2Jobs.OpenMain(Registration, Track:=True)
        Fix(Main, 1001, -37.8561, 144.6522)
        Dim Car As WindowsForms.GMapMarker = CarMarkers(Main).Single()
        ' The marker's tooltip is the transponder id as text.
        Assert.Equal("1001", Car.ToolTipText)

        Main.ClearMapToolStripMenuItem1.PerformClick()
        Assert.Empty(CarMarkers(Main))
        ' The track loaded at start keeps its zones.
        Assert.Equal(3, Form1.ZonesOverlay.Polygons.Count)
        ' Clearing leaves the overlays in place and in order; CarMarkers relies on index 1.
        Assert.Equal({"ZonesOverlay", "CarMarkers", "TestOverlay", "RoutesOverlay"}, Main.GMap1.Overlays.Select(Function(o) o.Id))
        Fix(Main, 1001, -37.8561, 144.6522)
        ' The next fix builds a new marker instead of reusing the cleared one.
        Assert.NotSame(Car, CarMarkers(Main).Single())

        Main.ShowOnlyNumbersToolStripMenuItem.PerformClick()
        ' The menu item ticks ShowOnlyRegNumbers, turns itself light green and clears the markers
        ' again.
        Assert.True(Main.ShowOnlyRegNumbers.Checked)
        Assert.Equal(Color.LightGreen, Main.ShowOnlyNumbersToolStripMenuItem.BackColor)
        Assert.Empty(CarMarkers(Main))
        Fix(Main, 1001, -37.8561, 144.6522)
        Assert.Single(CarMarkers(Main))
    End Sub

    <Fact>
    Public Sub ProxySettingsReachTheMapProviders()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration, Track:=True)
        ' Armed before the click, because ProxySettings opens modally.
        FormDriver.OnOpen(Of ProxySettings)(Sub(Dialog)
                                                Dialog.EnableProxy.Checked = True
                                                Dialog.ProxyServer.Text = "127.0.0.1"
                                                Dialog.ProxyPortNumber.Value = 3128
                                                Dialog.ProxyApply.PerformClick()
                                            End Sub)
        Main.ProxySettingsBTN.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' The Uri built from the server and port carries a trailing slash, matching the proxy's
        ' Address.
        Assert.Equal(New Uri("http://127.0.0.1:3128/"), CType(GMapProvider.WebProxy, Net.WebProxy).Address)

        FormDriver.OnOpen(Of ProxySettings)(Sub(Dialog)
                                                Dialog.EnableProxy.Checked = False
                                                Dialog.ProxyApply.PerformClick()
                                            End Sub)
        Main.ProxySettingsBTN.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' Unticking and applying clears the shared proxy to Nothing.
        Assert.Null(GMapProvider.WebProxy)

        ' A proxy with no server is refused and stays off, so the map editor opens with its maps.
        FormDriver.OnOpen(Of ProxySettings)(Sub(Dialog)
                                                Dialog.EnableProxy.Checked = True
                                                ' The message box appears during ProxyApply, inside
                                                ' the settings dialog's own loop, so it is answered
                                                ' by a second timer armed within the act.
                                                Answer("SelviBex", Pressing("OK"))
                                                Dialog.ProxyApply.PerformClick()
                                            End Sub)
        Main.ProxySettingsBTN.PerformClick()
        Dim Maps As String() = Nothing
        FormDriver.OnOpen(Of Configure)(Sub(Editor) Maps = Editor.MapList.Items.Cast(Of String).ToArray())
        Main.MapEditorToolStripMenuItem.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' After the refused proxy, the editor still lists the one track loaded at start.
        Assert.Equal({"Test Track"}, Maps)
    End Sub

    <Fact>
    Public Sub PresetsLoadATrack()
        ' A track with a location, bearing 90, zoom 17 and one zone, to compare against after
        ' loading.
        Dim Track As New Maps With {.Name = "Calder", .Location = New PointLatLng(-37.8559, 144.6519), .Bearing = 90, .Zoom = 17}
        Dim Turn As New Zones("Turn 1")
        Turn.Name = "Turn 1"
        Track.ZoneList.Add(Turn)
        ' The folder has to exist before SaveObject writes into it.
        Directory.CreateDirectory(Registration._FileLocation.Replace("\", "/"))
        ' The settings are written before OpenMain, so the window starts with both tracks listed
        ' and no zones loaded.
        Objects.SaveObject(OwnAppData.DataFile(Registration, "AppSettings.dat"), New SelviBexSettings With {.Version = "1.0.0.0", .FileLocation = OwnAppData.DataFile(Registration, "AppSettings.dat"), .TrackList = New List(Of Maps) From {New Maps With {.Name = "Sandown"}, Track}})
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        Assert.Equal({"Sandown", "Calder"}, Main.MapPresetList.Items.Cast(Of String))
        Assert.Empty(Main.ZonelistCB.Items)

        Main.MapPresetList.SelectedIndex = 1
        ' Loading the selected preset applies its position, bearing, zoom and zones.
        Main.MapPresetLoad.PerformClick()
        Assert.Equal(Track.Location, Main.GMap1.Position)
        Assert.Equal(90.0F, Main.GMap1.Bearing)
        Assert.Equal(17, Main.GMap1.Zoom)
        Assert.Equal({"Turn 1"}, Main.ZonelistCB.Items.Cast(Of String))
        Assert.Equal("Turn 1", Form1.ZonesOverlay.Polygons.Single().Name)
    End Sub

    <Fact>
    Public Sub ExitClosesTheMainWindow()
        Dim Main As Form1 = X2Jobs.OpenMain(Registration)
        ' Exit closes the shown window, and closing a form shown without a modal loop disposes it.
        Main.ExitToolStripMenuItem.PerformClick()
        Assert.True(Main.IsDisposed)
    End Sub
End Class
