Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports FenteTia
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports MylapsSDK.OnboardFeed

' Form1's X2 and Orbits jobs on the MylapsSDK stand-in playing Form1X2Jobs.scenario.txt.
Friend Module X2Jobs
    ' Opens Form1 behind a fresh registration, as SplashScreen does. With a track, AppSettings.dat
    ' first gets the test track as its start track, built as Configure builds it.
    Function OpenMain(Registration As RegPlug, Optional Track As Boolean = False, Optional Offsets As String = Nothing) As Form1
        ' The registration path uses backslashes; they are turned into slashes so the folder can
        ' be created on this file system.
        Dim Folder As String = Registration._FileLocation.Replace("\", "/")
        Directory.CreateDirectory(Folder)
        Dim Scenario As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the build output until a folder holds tests/Form1X2Jobs.scenario.txt.
        Do Until File.Exists(Path.Combine(Scenario, "tests", "Form1X2Jobs.scenario.txt"))
            Scenario = Path.GetDirectoryName(Scenario.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        ' Environment variables are process-wide, so every Form1 opened after this in the process
        ' sees the scenario path.
        Environment.SetEnvironmentVariable("X2_SCENARIO", Path.Combine(Scenario, "tests", "Form1X2Jobs.scenario.txt"))
        ' The offsets file is written before Form1 opens, so it is in place from the start.
        If Offsets IsNot Nothing Then File.WriteAllText(Path.Combine(Folder, "TransponderOffsets.csv"), Offsets)
        If Track Then
            ' One track with LoadOnStart set, so Form1 opens on it.
            Dim Settings As New SelviBexSettings With {.TrackList = New List(Of Maps), .FileLocation = Registration._FileLocation + "\AppSettings.dat"}
            Dim Test As New Maps With {.Name = "Test Track", .Location = New PointLatLng(-37.8562, 144.6522), .Zoom = 18, .LoadOnStart = True}
            ' NewZone takes the west edge before the north edge. Straight and Hairpin share a
            ' north edge; Pit lane is a safety zone south of Straight and is linked to it.
            Test.ZoneList.Add(NewZone("Straight", 144.651, ZoneType.Normal, -37.8555))
            Test.ZoneList.Add(NewZone("Hairpin", 144.6525, ZoneType.Normal, -37.8555))
            Test.ZoneList.Add(NewZone("Pit lane", 144.651, ZoneType.Safety, -37.857, "Straight"))
            Settings.TrackList.Add(Test)
            Settings.SaveMe()
        End If
        Dim Main As New Form1 With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}
        Main.Show()
        Return Main
    End Function

    Private Function NewZone(Name As String, West As Double, Type As ZoneType, North As Double, Optional Linked As String = "None") As Zones
        Dim Zone As New Zones(Name) With {.Name = Name, .ZoneType = Type, .LinkedZone = Linked}
        ' A square 0.001 degrees a side, going from the north-west corner east, then south.
        ' Hairpin spans latitude -37.8555 to -37.8565 and longitude 144.6525 to 144.6535.
        For Each Corner In {(0, 0), (0, 0.001), (-0.001, 0.001), (-0.001, 0)}
            Zone.Poly.Points.Add(New PointLatLng(North + Corner.Item1, West + Corner.Item2))
        Next
        Return Zone
    End Function

    ' The onboard-feed flags the X2 server reports sent, as "car:flag".
    Function WatchFlags(Main As Form1) As ConcurrentQueue(Of String)
        Dim Sent As New ConcurrentQueue(Of String)
        ' The handler may run off the UI thread, hence the ConcurrentQueue.
        Main.X2Master.X2NotifyCANMessage.Add(Sub(Messages)
                                                 For Each M As MylapsSDK.Objects.CANMessage In Messages
                                                     Dim R As New ReceivedOnboardFeedMessage(M)
                                                     ' Only onboard-feed messages of type 336 are decoded
                                                     ' as flags, giving entries such as "1001:Green".
                                                     If M.IsOnboardFeedMessage AndAlso R.Type = 336 Then Sent.Enqueue(R.TransponderId & ":" & New OnboardFeedFlag(R).Flag.ToString)
                                                 Next
                                             End Sub)
        Return Sent
    End Function

    Sub Connect(Main As Form1)
        Main.X2ServerIP.Text = "127.0.0.1"
        Main.X2ServerUsername.Text = "admin"
        Main.X2ServerPassword.Text = "x2pass"
        Main.ConnectToX2BTN.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() Main.X2Status.Text = "X2 Server is Connected", 15))
    End Sub

    ' Disconnects and waits for the run loop to end.
    Sub Disconnect(Main As Form1)
        ' Skipped when not connected, so teardown works for tests that never connected.
        If Main.X2Master.IsConnected() Then
            Dim Ended As Boolean = False
            ' Or keeps Ended true once any report of state 2 has arrived.
            Main.X2Master.X2NotifyConnectionState.Add(Sub(State) Ended = Ended Or State = 2)
            ' The same button connects and disconnects, so while connected this click disconnects.
            Main.ConnectToX2BTN.PerformClick()
            ' The result is not asserted, so teardown carries on even if the end is not seen in
            ' time.
            FormDriver.WaitFor(Function() Ended, 3)
        End If
    End Sub

    Function Marker(Main As Form1, Car As UInteger) As GMapMarker
        ' The first marker, across all overlays, whose Tag equals the car number; Nothing if there
        ' is none.
        Return Main.GMap1.Overlays.SelectMany(Function(o) o.Markers).FirstOrDefault(Function(m) m.Tag = Car)
    End Function

    ' The map pixel of a position, from the map's own conversion of two nearby pixels.
    Function PixelOf(Map As GMapControl, Position As PointLatLng) As Point
        ' The degrees per 100 pixels across and down are measured at the map centre, then scaled.
        ' If 100 pixels east is 0.0005 of longitude, a point 0.00025 east of centre lands 50
        ' pixels right. Latitude falls going down, so southern points get a larger Y.
        Dim Centre = Map.FromLocalToLatLng(Map.Width / 2, Map.Height / 2)
        Dim Across = Map.FromLocalToLatLng(Map.Width / 2 + 100, Map.Height / 2)
        Dim Down = Map.FromLocalToLatLng(Map.Width / 2, Map.Height / 2 + 100)
        Return New Point(CInt(Map.Width / 2 + (Position.Lng - Centre.Lng) / (Across.Lng - Centre.Lng) * 100), CInt(Map.Height / 2 + (Position.Lat - Centre.Lat) / (Down.Lat - Centre.Lat) * 100))
    End Function

    ' Right-clicks a car's marker and picks an item from the menu that opens (found among Mono's
    ' open tool strips, since Form1 keeps no reference to it).
    Sub MarkerMenu(Main As Form1, Car As UInteger, Item As String)
        Dim At As Point = PixelOf(Main.GMap1, Marker(Main, Car).Position)
        MapDriver.Raise(Main.GMap1, "MouseClick", New MouseEventArgs(MouseButtons.Right, 1, At.X, At.Y, 0))
        ' Mono's ToolStripManager keeps every tool strip in the private static field "toolstrips"
        ' as weak references, and it is read by reflection.
        Dim Strips = CType(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), IEnumerable(Of WeakReference))
        ' The last visible ContextMenuStrip in that list is taken as the menu the right-click just
        ' opened.
        Dim Menu As ContextMenuStrip = Strips.Select(Function(w) TryCast(w.Target, ContextMenuStrip)).Last(Function(c) c IsNot Nothing AndAlso c.Visible)
        Menu.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = Item).PerformClick()
        ' Closed, so the menu does not linger into the next call.
        Menu.Close()
    End Sub

    Function ZoneColour(Name As String) As Color
        ' Single throws unless exactly one zone polygon has this name; its fill is expected to be
        ' a SolidBrush.
        Return CType(Form1.ZonesOverlay.Polygons.Single(Function(p) p.Name = Name).Fill, SolidBrush).Color
    End Function
End Module

<Collection("Application data folder")>
Public Class Form1X2JobsTests
    Implements IDisposable
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Registration As RegPlug = OwnAppData.NewRegistration()
    Private Main As Form1

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Main stays Nothing if a test failed before opening Form1.
        If Main IsNot Nothing Then X2Jobs.Disconnect(Main)
        FormDriver.CloseAll()
        Directory.Delete(AppData, True)
    End Sub

    <Fact>
    Public Sub X2ConnectsAndDisconnectsSavesTheLoginAndCentresOnTheBaseLink()
        Main = X2Jobs.OpenMain(Registration)
        Dim Shown As New List(Of String)
        AddHandler Main.X2Status.TextChanged, Sub() Shown.Add(Main.X2Status.Text)
        X2Jobs.Connect(Main)
        ' Distinct, because the same status text may be set more than once.
        Assert.Equal({"X2 Server is Connecting", "X2 Server is Connected"}, Shown.Distinct())
        Assert.False(Main.X2ServerIP.Enabled)
        Assert.Equal("Disconnect from X2 Server", Main.ConnectToX2BTN.Text)
        ' The login is saved by connecting, without any explicit save.
        Dim Saved As SelviBexSettings = Objects.LoadObject(Registration._FileLocation + "\AppSettings.dat")
        Assert.Equal({"127.0.0.1", "admin", "x2pass"}, {Saved.ServerIP, Saved.ServerUsername, Saved.ServerPassword})
        ' With no track the map goes to the BaseLink on connecting.
        Assert.True(FormDriver.WaitFor(Function() Main.GMap1.Position = New PointLatLng(-37.8559, 144.6519)))
        ' The map is moved away first, so the button is seen to bring it back.
        Main.GMap1.Position = New PointLatLng(-37.8, 144.6)
        Main.MapZoomToBaselink.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() Main.GMap1.Position = New PointLatLng(-37.8559, 144.6519)))

        Main.ConnectToX2BTN.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() Main.X2Status.Text = "X2 Server is Disconnected"))
        Assert.True(Main.X2ServerIP.Enabled)
        Assert.Equal("Connect to X2 Server", Main.ConnectToX2BTN.Text)

        ' A server elsewhere fails to connect; a wrong IP is refused with a message.
        Shown.Clear()
        Main.X2ServerIP.Text = "192.0.2.1"
        Main.ConnectToX2BTN.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() Shown.Contains("X2 Server Failed") And Main.X2Status.Text = "X2 Server is Disconnected"))
        ' 300 is not a valid octet; the address is refused before any attempt, with a box titled
        ' "Error".
        Main.X2ServerIP.Text = "127.0.0.300"
        Dim Told As Boolean = False
        MapDriver.Answer("Error", Sub(Box) Told = True)
        Main.ConnectToX2BTN.PerformClick()
        Assert.True(Told)
        Assert.Equal("X2 Server Failed", Main.X2Status.Text)
        Assert.True(Main.X2ServerIP.Enabled)
    End Sub

    <Fact>
    Public Sub CarsAppearNamedFromTheirCompetitorsAndCanBeFollowed()
        ' The offsets file gives an offset for car 1002 only.
        Main = X2Jobs.OpenMain(Registration, Offsets:="1002,0.001,0")
        X2Jobs.Connect(Main)
        ' Waits for the map to centre on the BaseLink, near the cars.
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1005) IsNot Nothing And Main.GMap1.Position <> Nothing))
        Dim Ann = X2Jobs.Marker(Main, 1001), Bob = X2Jobs.Marker(Main, 1002)
        ' Car 1001's tooltip adds a speed line and 1002's does not; the two markers' images differ
        ' in width.
        Assert.Equal("Ann Lee" & vbNewLine & "88.5 Km/h", Ann.ToolTipText)
        Assert.Equal(80, Ann.Bitmap.Width)
        Assert.Equal("Bob Ray", Bob.ToolTipText)
        Assert.Equal(100, Bob.Bitmap.Width)
        Assert.Equal(New PointLatLng(-37.8551, 144.6518), Bob.Position)
        ' A car with no competitor is named by its transponder number.
        Assert.Equal("1005", X2Jobs.Marker(Main, 1005).ToolTipText)

        X2Jobs.MarkerMenu(Main, 1001, "Follow Racelink")
        ' Following keeps the map centred on the car's position.
        Assert.True(FormDriver.WaitFor(Function() Main.GMap1.Position = Ann.Position))

        ' The competitor changed on the X2 server, as the competitor editor changes it.
        Dim Bobs As PRIRIMEXCompetitor = Main.X2Master.CompToPRIRIMEXComp(Main.X2Master.GetCompetitors().Single(Function(c) c.LastName = "Ray"))
        Bobs.LastName = "Rae"
        Main.X2Master.AddCompetitor(Bobs)
        ' StartsWith, because a speed line may follow the name.
        Assert.True(FormDriver.WaitFor(Function() Bob.ToolTipText.StartsWith("Bob Rae")))
    End Sub

    <Fact>
    Public Sub HiddenCarsKeepTheirFlagsIgnoredOnesGetNoneUntilAllAreUnhidden()
        Main = X2Jobs.OpenMain(Registration, Track:=True)
        Dim Sent = X2Jobs.WatchFlags(Main)
        X2Jobs.Connect(Main)
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1005) IsNot Nothing))
        X2Jobs.MarkerMenu(Main, 1001, "Hide")
        ' Hide only hides the marker; Hide and Ignore also stops flags to that car.
        X2Jobs.MarkerMenu(Main, 1002, "Hide and Ignore")
        Assert.False(X2Jobs.Marker(Main, 1001).IsVisible Or X2Jobs.Marker(Main, 1002).IsVisible)
        ' At 1.5 s both cars are again in Straight, whose flag is still Unknown.
        Assert.True(FormDriver.WaitFor(Function() Sent.Contains("1001:Unknown")))
        ' The ignored car is given a short time to get a flag; it must not get one.
        Assert.False(FormDriver.WaitFor(Function() Sent.Contains("1002:Unknown"), 0.3))
        ' This menu item unhides every car and lifts the ignore.
        Main.ListAllRacelinksToolStripMenuItem.PerformClick()
        Assert.True(X2Jobs.Marker(Main, 1001).IsVisible And X2Jobs.Marker(Main, 1002).IsVisible)
        Assert.True(FormDriver.WaitFor(Function() Sent.Any(Function(f) f.StartsWith("1002:"))))
    End Sub

    <Fact>
    Public Sub ZoneFlagsReachTheCarsInsideOnceAndAnUnansweredFlagIsListedFailed()
        Main = X2Jobs.OpenMain(Registration, Track:=True)
        Dim Sent = X2Jobs.WatchFlags(Main)
        X2Jobs.Connect(Main)
        Dim Purple As Color = Color.FromArgb(50, Color.Purple), Green As Color = Color.FromArgb(50, Color.Green), Yellow As Color = Color.FromArgb(50, Color.Yellow)
        ' Choosing a flag alone does not colour any zone; Straight keeps its purple.
        Main.GreenFlagBTN.PerformClick()
        Assert.Equal(Purple, X2Jobs.ZoneColour("Straight"))
        Main.FullCourseBTN.PerformClick()
        Assert.Equal({Green, Green, Green}, {X2Jobs.ZoneColour("Straight"), X2Jobs.ZoneColour("Hairpin"), X2Jobs.ZoneColour("Pit lane")})
        Main.YellowFlagBTN.PerformClick()
        ' This point lies inside Hairpin's square, so the click gives Yellow to Hairpin only.
        Dim Hairpin As Point = X2Jobs.PixelOf(Main.GMap1, New PointLatLng(-37.856, 144.653))
        MapDriver.LeftClick(Main.GMap1, Hairpin.X, Hairpin.Y)
        Assert.Equal({Green, Yellow}, {X2Jobs.ZoneColour("Straight"), X2Jobs.ZoneColour("Hairpin")})

        ' 1.5 s: 1001 and 1002 in Straight get Green, and their next fix there sends nothing.
        ' 2 s: 1003 enters Pit lane, a safety zone: Straight turns yellow and 1003 gets Blue.
        ' 2.5 s: 1001 and 1002 get Straight's Yellow.
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1005) IsNot Nothing))
        ' Kept to check later that acknowledgements never replace this image.
        Dim Ann As Bitmap = X2Jobs.Marker(Main, 1001).Bitmap
        Assert.True(FormDriver.WaitFor(Function() Sent.Contains("1001:Yellow") And Sent.Contains("1002:Yellow")))
        Assert.Equal(Yellow, X2Jobs.ZoneColour("Straight"))
        ' Exactly these two, in this order, so the repeated fix in Straight sent nothing.
        Assert.Equal({"1001:Green", "1001:Yellow"}, Sent.Where(Function(f) f.StartsWith("1001:")))
        Assert.Equal({"1002:Green", "1002:Yellow"}, Sent.Where(Function(f) f.StartsWith("1002:")))
        Assert.Equal("1003:Blue", Sent.First(Function(f) f.StartsWith("1003:")))
        ' Acknowledgements recolour the drawn marker; a class image is left as it is.
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1002).Bitmap.GetPixel(38, 50).ToArgb = Color.Yellow.ToArgb))
        Assert.Same(Ann, X2Jobs.Marker(Main, 1001).Bitmap)
        ' 1003 never answers, so after five resends its flag is listed as failed.
        Assert.True(FormDriver.WaitFor(Function() Main.DroppedMsgLB.Items.Count > 0, 10))
        Dim Row As ListViewItem = Main.DroppedMsgLB.Items(0)
        ' The dropped row names the competitor, the flag and its result; subitem 1 is not checked.
        Assert.Equal({"Cal Fox", "Blue", "Fail"}, {Row.SubItems(0).Text, Row.SubItems(2).Text, Row.SubItems(3).Text})
    End Sub
End Class

' Enable Orbits on a feed of RMonitor lines, with Orbits connected from the Settings dialog.
<Collection("Orbits feed on 127.0.0.1:50000")>
Public Class Form1OrbitsJobsTests
    Implements IDisposable
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Registration As RegPlug = OwnAppData.NewRegistration()
    ''' <summary>
    ''' A fixed port, so the collection keeps tests that use it from running at the same time.
    ''' </summary>
    Private ReadOnly Feed As New TcpListener(IPAddress.Loopback, 50000)
    Private Client As TcpClient
    Private Main As Form1

    Public Sub New()
        ' Listening starts before any test connects Orbits.
        Feed.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Main IsNot Nothing Then
            ' Orbits is stopped before the X2 connection, and the client and listener are closed
            ' only after the forms.
            Main.OrbitsMaster.Connect("0.0.0.0")
            X2Jobs.Disconnect(Main)
        End If
        FormDriver.CloseAll()
        If Client IsNot Nothing Then Client.Close()
        Feed.Stop()
        Directory.Delete(AppData, True)
    End Sub

    ' Sets up the Settings dialog, connects Orbits from it and saves; gives the feed's end.
    Private Function ConnectOrbits(Optional Settings As Action(Of OtherSettings) = Nothing) As NetworkStream
        FormDriver.OnOpen(Of OtherSettings)(Sub(Dialog)
                                                 If Settings IsNot Nothing Then Settings(Dialog)
                                                 Dialog.OrbitsConnectBTN.PerformClick()
                                                 Dialog.SaveBTN.PerformClick()
                                             End Sub)
        Main.SettingsToolStripMenuItem.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' The listener queues the connection made from the dialog, so accepting it after the
        ' dialog has closed still finds it; at most 5000 ms are allowed.
        Dim Pending = Feed.AcceptTcpClientAsync()
        Assert.True(Pending.Wait(5000), "Orbits did not connect")
        Client = Pending.Result
        Return Client.GetStream()
    End Function

    Private Shared Sub Send(Stream As NetworkStream, ParamArray Lines As String())
        ' ASCII lines, each ending in CRLF, the last one included.
        Dim Bytes As Byte() = Encoding.ASCII.GetBytes(String.Join(vbCrLf, Lines) & vbCrLf)
        Stream.Write(Bytes, 0, Bytes.Length)
    End Sub

    <Fact>
    Public Sub OrbitsFlagAndLapsDriveTheX2Flags()
        Main = X2Jobs.OpenMain(Registration)
        Dim Sent = X2Jobs.WatchFlags(Main)
        X2Jobs.Connect(Main)
        ' Green, White and Finish enabled; Full Course left off, so white and finish go to one car.
        Dim Orbits = ConnectOrbits(Sub(Dialog)
                                       For Each Row In {1, 5, 6}
                                           Dialog.FlagGrid.Rows(Row).Cells(1).Value = True
                                       Next
                                   End Sub)
        Main.EnableOrbits.Checked = True
        ' The $A lines tie registration numbers to main transponders 5001 and 5002. The first $F
        ' field is laps to go: 5 here, 2 and 0 later.
        Send(Orbits, "$A,""A7"",""7"",5001,""Ann"",""Lee"",""AUS"",5", "$A,""B12"",""12"",5002,""Bob"",""Ray"",""AUS"",5",
             "$F,5,""00:12:45"",""13:34:23"",""00:09:47"",""Green """)
        ' Green reaches all four cars, not only the two that the feed named.
        Assert.True(FormDriver.WaitFor(Function() {"1001:Green", "1002:Green", "1003:Green", "1005:Green"}.All(AddressOf Sent.Contains)))
        ' Two laps to go: the car crossing the line gets white; at 0 laps under green, finish.
        Send(Orbits, "$F,2,""00:12:45"",""13:34:23"",""00:09:47"",""Green """, "$J,""A7"",""00:02:03.826"",""01:42:17.672""")
        Assert.True(FormDriver.WaitFor(Function() Sent.Contains("1001:White")))
        Send(Orbits, "$F,0,""00:12:45"",""13:34:23"",""00:09:47"",""Green """, "$J,""B12"",""00:02:03.826"",""01:42:17.672""")
        ' Built from the enum's name, so the expected text follows Flag.Finish.
        Dim Finish As String = "1002:" & Flag.Finish.ToString
        Assert.True(FormDriver.WaitFor(Function() Sent.Contains(Finish)))
        ' One white and one finish in all, each only to the car that crossed.
        Assert.Equal({"1001:White", Finish}, Sent.Where(Function(f) f.EndsWith(":White") Or f.EndsWith(":" & Flag.Finish.ToString)))
    End Sub

    <Fact>
    Public Sub FollowLeaderKeepsTheMapOnTheOrbitsLeadersCar()
        Main = X2Jobs.OpenMain(Registration)
        Dim Orbits = ConnectOrbits()
        Main.EnableOrbits.Checked = True
        ' Both boxes are ticked before connecting, so the first fixes are already followed.
        Main.FollowLeaderCB.Checked = True
        X2Jobs.Connect(Main)
        ' Orbits names the leader by his main transponder; his car is followed by its RF transponder.
        Send(Orbits, "$A,""B12"",""12"",5002,""Bob"",""Ray"",""AUS"",5", "$G,1,""B12"",3,""00:05:00.000""")
        ' Bob's next fix brings the map to his car.
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1002) IsNot Nothing AndAlso Main.GMap1.Position = X2Jobs.Marker(Main, 1002).Position))
    End Sub
End Class
