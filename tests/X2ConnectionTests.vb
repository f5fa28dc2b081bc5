Imports System.Collections.Concurrent
Imports System.Threading
Imports FenteTia
Imports MylapsSDK.MylapsSDKLibrary
Imports MylapsSDK.Objects
Imports MylapsSDK.OnboardFeed

' X2Connection on the MylapsSDK stand-in, playing stubs/MylapsSDK/sample-scenario.txt. LocalEventData
' is Shared and the scenario is named by an environment variable, so these tests run one at a time.
<Collection("X2 server")>
Public Class X2ConnectionTests

    ''' <summary>
    ''' Runs before each test, which also resets X2_SCENARIO after a test that pointed it at its own
    ''' file.
    ''' </summary>
    Public Sub New()
        ' Opens the display before any run loop starts: under Mono, a first open while X2 threads
        ' ran sometimes found no display.
        Application.DoEvents()
        ' Walks up from the base directory until the scenario file is found under stubs/MylapsSDK.
        Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(Folder, "stubs", "MylapsSDK", "sample-scenario.txt"))
            Folder = Path.GetDirectoryName(Folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Environment.SetEnvironmentVariable("X2_SCENARIO", Path.Combine(Folder, "stubs", "MylapsSDK", "sample-scenario.txt"))
    End Sub

    ''' <summary>
    ''' Polls every 20 ms until the condition holds or the deadline passes, then returns a final
    ''' evaluation.
    ''' </summary>
    Private Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 5) As Boolean
        Dim Deadline As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Deadline
            Thread.Sleep(20)
        Loop
        Return Condition()
    End Function

    ''' <summary>
    ''' Connects to the loopback server and waits for streaming; Stop ends the run loop.
    ''' </summary>
    Private Shared Function Start(X2 As X2Connection, Optional User As String = "admin", Optional Pass As String = "x2pass", Optional IP As String = "127.0.0.1") As ConcurrentQueue(Of Integer)
        ' Collects the state codes in order. In these tests, 1 appears once streaming starts and 2
        ' when the run loop ends.
        Dim States As New ConcurrentQueue(Of Integer)
        X2.X2NotifyConnectionState.Add(Sub(s) States.Enqueue(s))
        ' The refresh rate is set before Connect, so the run loop starts with it.
        X2.SetRefreshRate(100)
        Assert.True(X2.Connect(IP, User, Pass))
        ' Only the default login on loopback is expected to stream. Other calls return at once so
        ' the caller can check for the failure codes.
        If User = "admin" And Pass = "x2pass" And IP = "127.0.0.1" Then Assert.True(WaitFor(Function() States.Contains(1), 15), "no streaming")
        Return States
    End Function

    Private Shared Sub [Stop](X2 As X2Connection, States As ConcurrentQueue(Of Integer))
        X2.Connect("0.0.0.0", "", "")
        Assert.True(WaitFor(Function() States.Contains(2)), "the run loop did not end")
    End Sub

    ''' <summary>
    ''' Collects the onboard-feed flags the server reports sent, as "car:flag:brightness:timeout".
    ''' </summary>
    Private Shared Function WatchFlags(X2 As X2Connection) As ConcurrentQueue(Of String)
        ' Only onboard-feed messages of type 336 are decoded as flags. Any other message is
        ' ignored.
        Dim Sent As New ConcurrentQueue(Of String)
        X2.X2NotifyCANMessage.Add(Sub(Messages)
                                      For Each M As MylapsSDK.Objects.CANMessage In Messages
                                          Dim R As New ReceivedOnboardFeedMessage(M)
                                          If M.IsOnboardFeedMessage AndAlso R.Type = 336 Then
                                              Dim F As New OnboardFeedFlag(R)
                                              Sent.Enqueue(F.TransponderId & ":" & F.Flag.ToString & ":" & F.Brightness & ":" & F.Timeout)
                                          End If
                                      Next
                                  End Sub)
        Return Sent
    End Function

    <Fact>
    Public Sub ConnectStreamsAndDisconnectEndsTheLoop()
        Dim X2 As New X2Connection("Tests")
        Dim Connected As New ConcurrentQueue(Of Boolean)
        X2.X2NotifyConnection.Add(Sub(c) Connected.Enqueue(c))
        Dim States = Start(X2)
        Assert.True(WaitFor(Function() Connected.Count > 0))
        ' The first connection reports 0 and then 1.
        Assert.Equal({0, 1}, States.ToArray())
        Assert.Equal({True}, Connected.ToArray())
        Assert.True(X2.IsConnected())
        ' Connecting again at once: the old run loop ends first, and the new connection streams
        ' until the next disconnect.
        X2.Connect("0.0.0.0", "", "")
        ' The test waits until 1 has appeared twice, which marks the second connection streaming.
        Assert.True(X2.Connect("127.0.0.1", "admin", "x2pass"))
        Assert.True(WaitFor(Function() States.Where(Function(s) s = 1).Count = 2, 15), "no streaming after reconnecting")
        ' The pause gives any stray state time to arrive before the exact sequence is checked.
        Thread.Sleep(500)
        Assert.True(X2.IsConnected())
        [Stop](X2, States)
        Thread.Sleep(500)
        ' The disconnect before reconnecting adds no 2. Only the final Stop does.
        Assert.Equal({0, 1, 0, 1, 2}, States.ToArray())
        Assert.False(X2.IsConnected())
    End Sub

    <Fact>
    Public Sub RefusedLoginOtherAddressAndBadIPEndOrStopTheConnection()
        Dim Refused As New X2Connection("Tests")
        ' With a wrong password, the states are 0, then 4, then 2 as the loop ends.
        Dim States = Start(Refused, Pass:="wrong")
        Assert.True(WaitFor(Function() States.Contains(2)))
        Assert.Equal({0, 4, 2}, States.ToArray())
        Assert.False(Refused.IsConnected())

        Dim Elsewhere As New X2Connection("Tests")
        ' At an address where no server answers, the states are 3 and then 2; 0 never appears.
        States = Start(Elsewhere, IP:="192.0.2.1")
        Assert.True(WaitFor(Function() States.Contains(2)))
        Assert.Equal({3, 2}, States.ToArray())

        ' A bad IP is thrown to the caller, which tells the user.
        Assert.Equal("Server IP is Invalid", Assert.Throws(Of ArgumentException)(Function() Elsewhere.Connect("not an address", "admin", "x2pass")).Message)
    End Sub

    <Fact>
    Public Sub SetFlagReachesEveryActiveCarWithSwitchesBrightnessAndTimeouts()
        Dim X2 As New X2Connection("Tests")
        Dim Sent = WatchFlags(X2)
        ' With these settings the test expects Green at brightness 3 and timeout 5, Yellow at 6
        ' and 10, Red at 2 and 10, and White at 3 and 10.
        X2.SetBrightness(3, 6)
        X2.SetBrightness(New Byte() {8, 8, 8, 8, 2, 8, 8, 8})
        X2.SetTimeouts(New Byte() {31, 5, 31, 31, 31, 31, 31, 31})
        Dim States = Start(X2)
        Try
            X2.SetFlag("Green ")
            ' Cars 1001 to 1003 receive the flag. Car 1004 never does (see the check at the end),
            ' so it is not one of the active cars.
            Assert.True(WaitFor(Function() Sent.Contains("1001:Green:3:5") And Sent.Contains("1002:Green:3:5") And Sent.Contains("1003:Green:3:5")))
            X2.SetFlag("Yellow")
            Assert.True(WaitFor(Function() Sent.Contains("1001:Yellow:6:10") And Sent.Contains("1002:Yellow:6:10")))
            X2.SetFlag("Red   ")
            Assert.True(WaitFor(Function() Sent.Contains("1001:Red:2:10")))

            ' Green switched off: SetFlag sends nothing, ForceSet still sends.
            X2.SetEnabled(True, False, True, True, True, True, False)
            ' The count taken here lets the later checks look only at messages sent after Green
            ' was switched off.
            Dim Before As Integer = Sent.Count
            X2.SetFlag("Green ")
            ' Assigning ForceSet sends the flag at once, even to a flag type that SetEnabled
            ' switched off.
            X2.ForceSet = "White "
            Assert.True(WaitFor(Function() Sent.Contains("1001:White:3:10")))
            Assert.DoesNotContain("1001:Green:3:5", Sent.Skip(Before))
            X2.ForceSet = "Green "
            Assert.True(WaitFor(Function() Sent.Skip(Before).Contains("1001:Green:3:5")))
            Assert.DoesNotContain(Sent, Function(s) s.StartsWith("1004:"))
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub SendAFlagToOneCarIsAcknowledged()
        Dim X2 As New X2Connection("Tests")
        Dim Acks As New ConcurrentQueue(Of String)
        Dim Failed As New ConcurrentQueue(Of String)
        X2.X2NotifyAckFlags.Add(Sub(Id, Flag) Acks.Enqueue(Id & ":" & Flag.ToString))
        X2.X2NotifyFailedFlags.Add(Sub(s) Failed.Enqueue(s))
        Dim Sent = WatchFlags(X2)
        Dim States = Start(X2)
        Try
            ' The flag to 1004 is expected to produce no acknowledgement and no message. 1001 is
            ' acknowledged exactly once, with brightness 0 and timeout 10.
            X2.SendAFlag("1004", Flag.BlueFlag)
            X2.SendAFlag("1001", Flag.BlueFlag)
            Assert.True(WaitFor(Function() Acks.Count > 0))
            Assert.Equal({"1001:" & Flag.Blue.ToString}, Acks.ToArray())
            Assert.Equal({"1001:" & Flag.Blue.ToString & ":0:10"}, Sent.ToArray())
            Assert.Empty(Failed)
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub CarThatNeverAnswersIsResentFiveTimesThenReportedFailed()
        Dim X2 As New X2Connection("Tests")
        Dim Failed As New ConcurrentQueue(Of String)
        X2.X2NotifyFailedFlags.Add(Sub(s) Failed.Enqueue(s))
        Dim Sent = WatchFlags(X2)
        Dim States = Start(X2)
        Try
            ' Car 1003 never acknowledges. The report is comma-separated with the driver name,
            ' flag and retry count, and its second field is not checked. The initial send plus
            ' five resends makes six messages.
            X2.SendAFlag("1003", Flag.RedFlag)
            Assert.True(WaitFor(Function() Failed.Count > 0, 10))
            Dim Report As String() = Assert.Single(Failed).Split(","c)
            Assert.Equal({"Cal Fox", Flag.Red.ToString, "5"}, {Report(0), Report(2), Report(3)})
            Assert.True(WaitFor(Function() Sent.Count = 6), "sent " & Sent.Count & " times")
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub SingleCarWhiteAndFinishFlagsGoToTheCompetitorsCar()
        Dim X2 As New X2Connection("Tests")
        Dim Sent = WatchFlags(X2)
        Dim States = Start(X2)
        Try
            ' Before SetSingleCar, the queued flag sends nothing to 1001. The following send to
            ' 1002 proves messages are flowing, so the absence is not just a delay.
            X2.SingleCarFlagQueue("2", "5001", "Green ")
            X2.SendAFlag("1002", Flag.Check)
            Assert.True(WaitFor(Function() Sent.Any(Function(s) s.StartsWith("1002:Check"))))
            Assert.DoesNotContain(Sent, Function(s) s.StartsWith("1001:"))

            ' With single-car mode on, the queued Green for transponder 5001 reaches car 1001 as
            ' White. The number "9999" with "Finish" reaches 5002's car 1002 as Finish.
            X2.SetSingleCar(True, 2)
            X2.SingleCarFlagQueue("2", "5001", "Green ")
            X2.SingleCarFlagQueue("9999", "5002", "Finish")
            Assert.True(WaitFor(Function() Sent.Contains("1001:White:0:10") And Sent.Contains("1002:" & Flag.Finish.ToString & ":0:10")))
            ' Queuing "0" for 5001 is expected to send Finish to car 1001.
            X2.SingleCarFlagQueue("0", "5001", "Green ")
            Assert.True(WaitFor(Function() Sent.Contains("1001:" & Flag.Finish.ToString & ":0:10")))
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub InsertCANMessageSendsAndPrintsTheRawMessage()
        Dim X2 As New X2Connection("Tests")
        Dim Seen As New ConcurrentQueue(Of String)
        X2.X2NotifyCANMessage.Add(Sub(Messages)
                                      For Each M As MylapsSDK.Objects.CANMessage In Messages
                                          Dim R As New ReceivedOnboardFeedMessage(M)
                                          Seen.Enqueue(R.TransponderId & ":" & R.Type & ":" & M.IsOnboardFeedMessage)
                                      Next
                                  End Sub)
        Dim States = Start(X2)
        ' Console is swapped for a synchronized writer, since the connection may write to it from
        ' its run-loop thread. The original writer is restored in Finally.
        Dim Out As New StringWriter
        Dim Original As TextWriter = Console.Out
        Try
            Console.SetOut(TextWriter.Synchronized(Out))
            ' The printed line adds priority 2, which is not passed here, and shows the data as
            ' hex bytes.
            Assert.True(X2.InsertCANMessage(1002, True, 291, New Byte() {1, 2, 3, 4, 5, 6, 7, &HFF}, 120))
            Assert.True(WaitFor(Function() Seen.Contains("1002:291:False")))
        Finally
            Console.SetOut(Original)
            [Stop](X2, States)
        End Try
        ' The output is checked after Stop and after Console is restored, so the whole printed
        ' line is present.
        Assert.Contains("CAN 291 to 1002: rtr True, data 01 02 03 04 05 06 07 FF, expires 120, priority 2", Out.ToString)
    End Sub

    <Fact>
    Public Sub CompetitorsAreInsertedUpdatedRemovedAndLookedUp()
        Dim X2 As New X2Connection("Tests")
        Dim Notified As New ConcurrentQueue(Of String)
        X2.X2NotifyCompetitor.Add(Sub(T, List) Notified.Enqueue(T.ToString & ":" & List(0).LastName))
        Dim States = Start(X2)
        Try
            ' Lookups are served from the scenario's competitors. An unknown number returns
            ' Nothing.
            Assert.Equal("Ann Lee", X2.GetCompetitorsName(5001))
            Assert.Equal("12", X2.GetCompetitorsNumber(5002))
            Assert.Equal("GT", X2.GetCompetitorsClass(1003))
            Assert.Equal(1002UI, X2.GetCompetitorsRFTransponder(5002))
            Assert.Null(X2.GetCompetitorsName(4242))

            ' 5009 has no transponder in the server, so the lookup falls back to the raw number.
            X2.AddCompetitor(New PRIRIMEXCompetitor With {.FirstName = "Dee", .LastName = "Ash", .CarNumber = "3", .CarClass = "GT", .GUID = "", .MainTransponder = 5009})
            ' The added competitor shows up asynchronously, so the test waits for it.
            Assert.True(WaitFor(Function() X2.GetCompetitorsName(5009) = "Dee Ash"))
            Dim Dee As Competitor = X2.GetCompetitors().Single(Function(c) c.LastName = "Ash")
            Dim Changed As PRIRIMEXCompetitor = X2.CompToPRIRIMEXComp(Dee)
            Changed.CarNumber = "33"
            ' Adding a changed copy of a competitor the server already has updates it, so the
            ' count stays at 4.
            X2.AddCompetitor(Changed)
            Assert.True(WaitFor(Function() X2.GetCompetitorsNumber(5009) = "33"))
            Assert.Equal(4, X2.GetCompetitors().Count)
            X2.RemoveCompetitor(Dee)
            Assert.True(WaitFor(Function() X2.GetCompetitors().Count = 3))
            Assert.Null(X2.GetCompetitorsName(5009))
            Assert.True(WaitFor(Function() Notified.Contains("Notify_OnDriverDeleted:Ash")))
            ' The competitor's notifications arrive as addition, then update, then deletion.
            Assert.Equal({"MDP_NOTIFY_ADDITION:Ash", "MDP_NOTIFY_UPDATE:Ash", "Notify_OnDriverDeleted:Ash"}, Notified.Where(Function(s) s.EndsWith(":Ash")).ToArray())
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub DevicesLoopsAndIOTerminalsAreChanged()
        Dim X2 As New X2Connection("Tests")
        Dim States = Start(X2)
        Try
            ' Decoder 1 starts disconnected. DeviceUpdate with a loop and an IO terminal connects
            ' it, and DeviceUpdate without them disconnects it again.
            Dim Decoder As Device = X2.GetDeviceList().Single(Function(d) d.Name = "Decoder 1")
            Assert.False(Decoder.IsConnected)
            X2.DeviceUpdate(Decoder, X2.GetLoopList().First(), X2.GetIOList().First())
            Assert.True(WaitFor(Function() X2.GetDeviceList().Single(Function(d) d.Name = "Decoder 1").IsConnected))
            X2.DeviceUpdate(Decoder)
            Assert.True(WaitFor(Function() Not X2.GetDeviceList().Single(Function(d) d.Name = "Decoder 1").IsConnected))

            ' The new terminal gets ID 9 and the new loop gets ID 3.
            X2.IOAdd("Gate", "Paddock gate", 9)
            X2.LoopAdd("Sector 1", "")
            Assert.True(WaitFor(Function() X2.GetIOList().Count = 3 And X2.GetLoopList().Count = 3))
            Assert.Contains(3UI, X2.GetLoopList().Select(Function(l) l.ID))
            ' Adding the same ID 9 again renames the terminal instead of adding one. Removing 7
            ' and loop 3 leaves terminals 8 and 9.
            X2.IOAdd("Gate", "Renamed", 9)
            X2.IORemove(7)
            X2.LoopRemove(3)
            Assert.True(WaitFor(Function() X2.GetIOList().Count = 2 And X2.GetLoopList().Count = 2))
            Assert.Equal({8UI, 9UI}, X2.GetIOList().Select(Function(t) t.ID).OrderBy(Function(i) i).ToArray())
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub PitExitLightsFollowPassingsTestLightAndIOEdges()
        Dim X2 As New X2Connection("Tests")
        Dim Outputs As New ConcurrentQueue(Of String)
        X2.X2NotifyIOEvent.Add(Sub(Events)
                                   For Each E As IOEvent In Events
                                       ' Only output changes are recorded. Input changes are
                                       ' filtered out.
                                       If Not E.IsInputChange Then Outputs.Enqueue(E.IOTerminalID & If(E.IsEdgeRising, " on", " off"))
                                   Next
                               End Sub)
        ' Light 0 on terminal 7 for 1 s after a passing on loop 2; light 1 on terminal 8 by hand.
        X2.SetLight(0, True, 1, 2, 7, False)
        ' Both lights are expected to switch on and then off during the scenario, before TestLight
        ' is called.
        X2.SetLight(1, True, 60, 0, 8, True)
        Dim States = Start(X2)
        Try
            Assert.True(WaitFor(Function() Outputs.Where(Function(s) s.StartsWith("8 ")).Count = 2 And Outputs.Where(Function(s) s.StartsWith("7 ")).Count = 2))
            Assert.Equal({"7 on", "7 off"}, Outputs.Where(Function(s) s.StartsWith("7 ")).ToArray())
            Assert.Equal({"8 on", "8 off"}, Outputs.Where(Function(s) s.StartsWith("8 ")).ToArray())
            ' TestLight(0) pulses terminal 7 once more, adding an on and an off.
            X2.TestLight(0)
            Assert.True(WaitFor(Function() Outputs.Where(Function(s) s.StartsWith("7 ")).Count = 4))
            Assert.Equal({"7 on", "7 off"}, Outputs.Where(Function(s) s.StartsWith("7 ")).Skip(2).ToArray())
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub ReadHomeGPSGivesTheBaseLinkPosition()
        Dim X2 As New X2Connection("Tests")
        Dim Info As New ConcurrentQueue(Of String)
        X2.X2LogInfo.Add(Sub(s, Level) Info.Enqueue(s))
        Dim States = Start(X2)
        Try
            ' ReadHomeGPS stays Nothing until the base link is found, so the test waits for it.
            Assert.True(WaitFor(Function() X2.ReadHomeGPS() <> Nothing))
            Assert.Equal(New GMap.NET.PointLatLng(-37.8559, 144.6519), X2.ReadHomeGPS())
            Assert.Contains("Baselink Found", Info)
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub SportComesFromTheServersSetup()
        Dim X2 As New X2Connection("Tests")
        Using Box As New ComboBox
            ' The sports list needs no connection: 10 items with "Car Racing" selected. GetSport
            ' is 0 before connecting and 3 once the server's setup arrives.
            X2.AddSportsToComboBox(Box)
            Assert.Equal(10, Box.Items.Count)
            Assert.Equal("Car Racing", Box.SelectedItem)
        End Using
        Assert.Equal(0, X2.GetSport())
        Dim States = Start(X2)
        Try
            Assert.Equal(3, X2.GetSport())
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub NotificationsAreForwardedAndAFailingSubscriberIsLogged()
        Dim X2 As New X2Connection("Tests")
        Dim Got As New ConcurrentQueue(Of String)
        Dim Errors As New ConcurrentQueue(Of Exception)
        X2.X2LogErrors.Add(Sub(Ex, Level) Errors.Enqueue(Ex))
        X2.X2NotifyRfTransponderGpsInfo.Add(Sub(L) Got.Enqueue("gps " & L(0).RfTransponderId & " " & L(0).Latitude))
        X2.X2NotifyRfTransponderSpeedInfo.Add(Sub(L) Got.Enqueue("speed " & L(0).RfTransponderId & " " & L(0).IsSpeedValid))
        X2.X2NotifyPassing.Add(Sub(L) Got.Enqueue("passing " & L(0).LoopID))
        ' This second subscriber throws. The error is expected in X2LogErrors, while the first
        ' subscriber and later notifications still run.
        X2.X2NotifyPassing.Add(Sub(L) Throw New InvalidOperationException("subscriber failed"))
        X2.X2NotifyIOEvent.Add(Sub(L) Got.Enqueue("io " & L(0).IOTerminalID & " " & L(0).GetChannel() & " " & L(0).IsInputChange))
        X2.X2NotifyLoop.Add(Sub(T, L) Got.Enqueue("loops " & L.Count))
        X2.X2NotifyDevice.Add(Sub(L) Got.Enqueue("devices " & L.Count))
        X2.X2NotifyIOTerminal.Add(Sub(L) Got.Enqueue("terminals " & L.Count))
        X2.X2NotifySystem.Add(Sub(L) Got.Enqueue("setup " & L(0).GetSport()))
        X2.X2NotifyMessageReceived.Add(Sub(L) Got.Enqueue("message " & New ReceivedOnboardFeedMessage(L(0)).TransponderId))
        Dim States = Start(X2)
        Try
            ' The test waits for the scenario's last event, so the inserted message arrives after
            ' everything else.
            Assert.True(WaitFor(Function() Got.Contains("io 8 2 True")))
            Assert.True(X2.InsertCANMessage(1002, False, 291, New Byte() {1}, 120))
            Assert.True(WaitFor(Function() Got.Contains("message 1002")))
            ' The exact order of forwarded notifications, from setup through the inserted message.
            Assert.Equal({"setup 3", "devices 2", "loops 2", "terminals 2", "gps 1001 -37.8561", "speed 1001 True", "gps 1002 -37.8557", "speed 1002 False", "passing 2", "io 8 1 True", "io 8 2 True", "message 1002"}, Got.ToArray())
            Assert.Equal("subscriber failed", Assert.Single(Errors).Message)
        Finally
            [Stop](X2, States)
        End Try
    End Sub

    <Fact>
    Public Sub TriggerDriverAndStatusNotificationsAreForwarded()
        ' A private scenario: a login line, then five events 0.1 apart. The constructor restores
        ' the shared scenario for the next test.
        Dim Scenario As String = Path.GetTempFileName()
        File.WriteAllLines(Scenario, {"login,admin,x2pass", "event,0.1,passingtrigger", "event,0.1,looptrigger", "event,0.1,driverinfo", "event,0.1,transponderstatus", "event,0.1,iostatus"})
        Environment.SetEnvironmentVariable("X2_SCENARIO", Scenario)
        Dim X2 As New X2Connection("Tests")
        Dim Got As New ConcurrentQueue(Of String)
        X2.X2NotifyPassingTrigger.Add(Sub(L) Got.Enqueue("passing trigger " & L.Count))
        X2.X2NotifyLoopTrigger.Add(Sub(T) Got.Enqueue("loop trigger"))
        X2.X2NotifyDriverInfo.Add(Sub(T, L) Got.Enqueue("driver info " & T.ToString))
        X2.X2NotifyTransponderStatus.Add(Sub(S) Got.Enqueue("transponder status"))
        X2.X2NotifyIOStatus.Add(Sub(S) Got.Enqueue("io status"))
        Dim States = Start(X2)
        Try
            Assert.True(WaitFor(Function() Got.Contains("io status")))
            Assert.Equal({"passing trigger 1", "loop trigger", "driver info MDP_NOTIFY_ADDITION", "transponder status", "io status"}, Got.ToArray())
        Finally
            [Stop](X2, States)
            ' The temporary scenario file is deleted only after the run loop has stopped.
            File.Delete(Scenario)
        End Try
    End Sub
End Class
