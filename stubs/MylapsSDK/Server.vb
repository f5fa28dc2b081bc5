' Stand-in for the MYLAPS X2 SDK (MylapsSDK.Objects: SDK, MTA, EventData), which no package registry
' here serves, and for the X2 server behind it. The server is played inside the process from the
' plain-text scenario file named by the X2_SCENARIO environment variable (format: sample-scenario.txt);
' nothing leaves the process. Only a loopback address reaches it. Notifications wait in the SDK's
' queue and ProcessMessageQueue delivers them on the calling thread.
Imports System.Globalization
Imports System.Net
Imports MylapsSDK.MylapsSDKLibrary

Namespace MylapsSDK.Objects
    Public Class SDK
        Implements IDisposable

        Private ReadOnly _gate As New Object
        ''' <summary>
        ''' Work waiting for ProcessMessageQueue, in order of the time it is due.
        ''' </summary>
        Private ReadOnly _pending As New List(Of Tuple(Of Date, MTA, Action))

        Public Shared Function CreateSDK(ByVal appName As String) As SDK
            Return New SDK()
        End Function

        Public Function CreateMTA() As MTA
            Return New MTA(Me)
        End Function

        Friend Sub Post(ByVal due As Date, ByVal owner As MTA, ByVal work As Action)
            SyncLock _gate
                Dim i As Integer = _pending.Count
                While i > 0 AndAlso _pending(i - 1).Item1 > due
                    i -= 1
                End While
                _pending.Insert(i, Tuple.Create(due, owner, work))
                Threading.Monitor.PulseAll(_gate)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Waits up to timeout for work to fall due, then runs all that is due, outside the lock.
        ''' </summary>
        Public Sub ProcessMessageQueue(ByVal timeout As TimeSpan)
            Dim deadline As Date = Date.UtcNow + timeout
            Dim due As New List(Of Action)
            SyncLock _gate
                Do
                    Dim now As Date = Date.UtcNow
                    While _pending.Count > 0 AndAlso _pending(0).Item1 <= now
                        due.Add(_pending(0).Item3)
                        _pending.RemoveAt(0)
                    End While
                    If due.Count > 0 OrElse now >= deadline Then Exit Do
                    Dim wake As Date = deadline
                    If _pending.Count > 0 AndAlso _pending(0).Item1 < wake Then wake = _pending(0).Item1
                    Threading.Monitor.Wait(_gate, wake - now)
                Loop
            End SyncLock
            Dim failure As Exception = Nothing
            For Each work In due
                Try
                    work()
                Catch ex As Exception
                    If failure Is Nothing Then failure = ex
                End Try
            Next
            If failure IsNot Nothing Then Throw failure
        End Sub

        Public Sub ClearMTA(ByVal mta As MTA)
            SyncLock _gate
                _pending.RemoveAll(Function(p) p.Item2 Is mta)
            End SyncLock
            mta.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock _gate
                _pending.Clear()
            End SyncLock
        End Sub
    End Class

    Public Class EventData
        Friend ReadOnly Subs As New HashSet(Of String)
        Private ReadOnly _owner As MTA
        Public ReadOnly Property CANMessageContainer As New CANMessageContainer

        Friend Sub New(ByVal owner As MTA)
            _owner = owner
        End Sub

        ''' <summary>
        ''' The stand-in keeps no history, so count is not used.
        ''' </summary>
        Public Sub SubscribeToEventData(ByVal kind As MTAEVENTDATA, Optional ByVal count As Integer = 0)
            MTA.Subscribe(Subs, kind.ToString, True)
        End Sub

        Public Sub UnsubscribeFromEventData(ByVal kind As MTAEVENTDATA)
            MTA.Subscribe(Subs, kind.ToString, False)
        End Sub

        ''' <summary>
        ''' Sends the inserted CAN messages; see MTA.SendCan.
        ''' </summary>
        Public Sub CommitChanges()
            _owner.SendCan(CANMessageContainer.Take())
        End Sub
    End Class

    Public Class MTA
        Friend Const ScenarioVariable As String = "X2_SCENARIO"
        Private Const ReplyTime As Integer = 100
        Friend ReadOnly Subs As New HashSet(Of String)
        Friend Streaming As Boolean
        Private ReadOnly _sdk As SDK
        Private ReadOnly _handlers As New List(Of Tuple(Of String, HashSet(Of String), Action(Of MDP_NOTIFY_TYPE, Object)))
        Private ReadOnly _onConnect As New List(Of Action(Of Boolean))
        Private ReadOnly _onState As New List(Of Action(Of CONNECTIONSTATE))

        Public ReadOnly Property CompetitorContainer As New CompetitorContainer
        Public ReadOnly Property TransponderContainer As New TransponderContainer
        Public ReadOnly Property RfTransponderContainer As New RfTransponderContainer
        Public ReadOnly Property LoopContainer As New LoopContainer
        Public ReadOnly Property IOTerminalContainer As IOTerminalContainer
        Public ReadOnly Property DeviceContainer As DeviceContainer
        Public ReadOnly Property SystemSetupContainer As New SystemSetupContainer

        Friend Sub New(ByVal sdk As SDK)
            _sdk = sdk
            IOTerminalContainer = New IOTerminalContainer(Me)
            DeviceContainer = New DeviceContainer(Me)
        End Sub

#Region "Subscriptions and handlers"
        Friend Shared Sub Subscribe(ByVal subs As HashSet(Of String), ByVal kind As String, ByVal add As Boolean)
            SyncLock subs
                If add Then subs.Add(kind) Else subs.Remove(kind)
            End SyncLock
        End Sub

        Public Sub SubscribeToObjectData(ByVal kind As MTAOBJECTDATA)
            Subscribe(Subs, kind.ToString, True)
        End Sub

        Public Sub UnsubscribeFromObjectData(ByVal kind As MTAOBJECTDATA)
            Subscribe(Subs, kind.ToString, False)
        End Sub

        Private Sub Register(ByVal kind As [Enum], ByVal subs As HashSet(Of String), ByVal deliver As Action(Of MDP_NOTIFY_TYPE, Object))
            SyncLock _handlers
                _handlers.Add(Tuple.Create(kind.ToString, subs, deliver))
            End SyncLock
        End Sub

        Public Sub AddNotifyConnectHandlers(ByVal subject As MTA, ByVal handler As Action(Of Boolean, MTA))
            SyncLock _handlers
                _onConnect.Add(Sub(c) handler(c, subject))
            End SyncLock
        End Sub

        Public Sub AddNotifyConnectionStateHandlers(ByVal subject As MTA, ByVal handler As Action(Of CONNECTIONSTATE, MTA))
            SyncLock _handlers
                _onState.Add(Sub(s) handler(s, subject))
            End SyncLock
        End Sub

        Public Sub AddSystemSetupContainer(ByVal subject As MTA, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of SystemSetup), MTA))
            Register(MTAOBJECTDATA.MDO_SYSTEMSETUP, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddLoopContainer(ByVal subject As MTA, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of [Loop]), MTA))
            Register(MTAOBJECTDATA.MDO_LOOP, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddCompetitorContainer(ByVal subject As MTA, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of Competitor), MTA))
            Register(MTAOBJECTDATA.MDO_COMPETITOR, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddIOTerminalContainer(ByVal subject As MTA, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of IOTerminal), MTA))
            Register(MTAOBJECTDATA.MDO_IOTERMINAL, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddDeviceContainer(ByVal subject As MTA, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of Device), MTA))
            Register(MTAOBJECTDATA.MDO_DEVICE, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddRfTransponderGpsInfoContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of RfTransponderGpsInfo), EventData))
            Register(MTAEVENTDATA.MED_RFTRANSPONDER_GPSINFO, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddRfTransponderSpeedInfoContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of RfTransponderSpeedInfo), EventData))
            Register(MTAEVENTDATA.MED_RFTRANSPONDER_SPEEDINFO, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddCanMessageContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of CANMessage), EventData))
            Register(MTAEVENTDATA.MED_CANMESSAGE, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddCanMessageContainer2(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of CANMessage)))
            Register(MTAEVENTDATA.MED_CANMESSAGE, subject.Subs, Sub(t, x) handler(t, x))
        End Sub

        Public Sub AddPassingTriggerContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of PassingTrigger), EventData))
            Register(MTAEVENTDATA.MED_PASSINGTRIGGER, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddLoopTriggerContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, LoopTrigger, EventData))
            Register(MTAEVENTDATA.MED_LOOPTRIGGER, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddPassingContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of Passing), EventData))
            Register(MTAEVENTDATA.MED_PASSING, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddTransponderStatusContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, TransponderStatus, EventData))
            Register(MTAEVENTDATA.MED_TRANSPONDERSTATUS, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddDriverInfoContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of DriverInfo), EventData))
            Register(MTAEVENTDATA.MED_GENERIC, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddIOEventContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, List(Of IOEvent), EventData))
            Register(MTAEVENTDATA.MED_IOEVENT, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        Public Sub AddIOStatusContainer(ByVal subject As EventData, ByVal handler As Action(Of MDP_NOTIFY_TYPE, IOStatus, EventData))
            Register(MTAEVENTDATA.MED_IOSTATUS, subject.Subs, Sub(t, x) handler(t, x, subject))
        End Sub

        ''' <summary>
        ''' Runs the handlers of one kind whose subject subscribed to it, on the calling thread.
        ''' </summary>
        Friend Sub Deliver(ByVal kind As [Enum], ByVal nType As MDP_NOTIFY_TYPE, ByVal payload As Object)
            If Not Streaming Then Return
            Dim targets As New List(Of Action(Of MDP_NOTIFY_TYPE, Object))
            SyncLock _handlers
                For Each h In _handlers
                    SyncLock h.Item2
                        If h.Item1 = kind.ToString AndAlso h.Item2.Contains(h.Item1) Then targets.Add(h.Item3)
                    End SyncLock
                Next
            End SyncLock
            For Each t In targets
                t(nType, payload)
            Next
        End Sub

        ''' <summary>
        ''' Queues a notification for the next ProcessMessageQueue.
        ''' </summary>
        Friend Sub Notify(ByVal kind As [Enum], ByVal nType As MDP_NOTIFY_TYPE, ByVal payload As Object)
            _sdk.Post(Date.UtcNow, Me, Sub() Deliver(kind, nType, payload))
        End Sub

        Private Sub PostState(ByVal state As CONNECTIONSTATE, Optional ByVal delay As Integer = 0)
            _sdk.Post(Date.UtcNow.AddMilliseconds(delay), Me, Sub() RaiseState(state))
        End Sub

        Private Sub RaiseState(ByVal state As CONNECTIONSTATE)
            Dim targets As List(Of Action(Of CONNECTIONSTATE))
            SyncLock _handlers
                targets = New List(Of Action(Of CONNECTIONSTATE))(_onState)
            End SyncLock
            For Each t In targets
                t(state)
            Next
        End Sub

        Friend Sub Clear()
            Streaming = False
            SyncLock _handlers
                _handlers.Clear()
                _onConnect.Clear()
                _onState.Clear()
            End SyncLock
        End Sub
#End Region

#Region "Server"
        Public Function CreateEventDataLive() As EventData
            Return New EventData(Me)
        End Function

        ''' <summary>
        ''' A loopback address reaches the scenario's server: authenticating, then streaming when user
        ''' and password are the scenario's, else authentication failed. Any other address, or no
        ''' readable scenario, reports that connecting failed. The answers take ReplyTime ms.
        ''' </summary>
        Public Sub Connect(ByVal ip As String, ByVal user As String, ByVal password As String)
            Dim address As IPAddress = Nothing
            Dim scenario As Scenario = Nothing
            If IPAddress.TryParse(ip, address) AndAlso IPAddress.IsLoopback(address) Then
                scenario = Scenario.Read(Environment.GetEnvironmentVariable(ScenarioVariable))
            End If
            If scenario Is Nothing Then
                PostState(CONNECTIONSTATE.CS_DISCONNECTED_ERROR_CONNECTING, ReplyTime)
                Return
            End If
            PostState(CONNECTIONSTATE.CS_ESTABLISHED_AUTHENTICATING)
            If user = scenario.User AndAlso password = scenario.Password Then
                _sdk.Post(Date.UtcNow.AddMilliseconds(ReplyTime), Me, Sub() StartStreaming(scenario))
            Else
                PostState(CONNECTIONSTATE.CS_DISCONNECTED_AUTHENTICATION_FAILED, ReplyTime)
            End If
        End Sub

        Public Sub Disconnect()
            Streaming = False
        End Sub

        Private Sub StartStreaming(ByVal scenario As Scenario)
            CompetitorContainer.Store.Load(scenario.Competitors)
            TransponderContainer.Store.Load(scenario.Transponders)
            RfTransponderContainer.Store.Load(scenario.RfTransponders)
            DeviceContainer.Store.Load(scenario.Devices)
            LoopContainer.Store.Load(scenario.Loops)
            IOTerminalContainer.Store.Load(scenario.IOTerminals)
            SystemSetupContainer.CurrentSystemSetup = scenario.Setup
            Streaming = True
            RaiseState(CONNECTIONSTATE.CS_STREAMING)
            Dim targets As List(Of Action(Of Boolean))
            SyncLock _handlers
                targets = New List(Of Action(Of Boolean))(_onConnect)
            End SyncLock
            For Each t In targets
                t(True)
            Next
            Deliver(MTAOBJECTDATA.MDO_SYSTEMSETUP, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, New List(Of SystemSetup) From {scenario.Setup})
            Deliver(MTAOBJECTDATA.MDO_DEVICE, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, DeviceContainer.All())
            Deliver(MTAOBJECTDATA.MDO_LOOP, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, LoopContainer.All())
            Deliver(MTAOBJECTDATA.MDO_IOTERMINAL, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, IOTerminalContainer.All())
            Deliver(MTAOBJECTDATA.MDO_COMPETITOR, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, CompetitorContainer.All())
            Dim start As Date = Date.UtcNow
            For Each e In scenario.Events
                Dim ev As String() = e
                _sdk.Post(start.AddSeconds(Scenario.Number(ev(1))), Me, Sub() Play(ev))
            Next
        End Sub

        ''' <summary>
        ''' Delivers one scenario event: gps, speed, passing or io, or one of the kinds whose fields
        ''' no caller reads, sent empty: passingtrigger, looptrigger, driverinfo, transponderstatus, iostatus.
        ''' </summary>
        Private Sub Play(ByVal f As String())
            Dim added As MDP_NOTIFY_TYPE = MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION
            Select Case f(2)
                Case "gps"
                    Deliver(MTAEVENTDATA.MED_RFTRANSPONDER_GPSINFO, added, New List(Of RfTransponderGpsInfo) From {
                        New RfTransponderGpsInfo With {.RfTransponderId = CUInt(f(3)), .Latitude = Scenario.Number(f(4)), .Longitude = Scenario.Number(f(5))}})
                Case "speed"
                    Dim speed As Double
                    Dim valid As Boolean = Double.TryParse(f(4), NumberStyles.Float, CultureInfo.InvariantCulture, speed)
                    Deliver(MTAEVENTDATA.MED_RFTRANSPONDER_SPEEDINFO, added, New List(Of RfTransponderSpeedInfo) From {
                        New RfTransponderSpeedInfo With {.RfTransponderId = CUInt(f(3)), .IsSpeedValid = valid, .Speed = speed}})
                Case "passing"
                    Deliver(MTAEVENTDATA.MED_PASSING, added, New List(Of Passing) From {New Passing With {.LoopID = CUInt(f(3))}})
                Case "io"
                    Deliver(MTAEVENTDATA.MED_IOEVENT, added, New List(Of IOEvent) From {
                        New IOEvent With {.IOTerminalID = CUInt(f(3)), .Channel = CByte(f(4)), .IsInputChange = True, .IsEdgeRising = f(5) = "rise"}})
                Case "passingtrigger"
                    Deliver(MTAEVENTDATA.MED_PASSINGTRIGGER, added, New List(Of PassingTrigger) From {New PassingTrigger})
                Case "looptrigger"
                    Deliver(MTAEVENTDATA.MED_LOOPTRIGGER, added, New LoopTrigger)
                Case "driverinfo"
                    Deliver(MTAEVENTDATA.MED_GENERIC, added, New List(Of DriverInfo) From {New DriverInfo})
                Case "transponderstatus"
                    Deliver(MTAEVENTDATA.MED_TRANSPONDERSTATUS, added, New TransponderStatus)
                Case "iostatus"
                    Deliver(MTAEVENTDATA.MED_IOSTATUS, added, New IOStatus)
            End Select
        End Sub

        ''' <summary>
        ''' Competitor, loop and IO terminal changes staged with Insert, Update and Delete reach the
        ''' server and are reported to the handlers; without a stream they are dropped.
        ''' </summary>
        Public Sub CommitChanges()
            Publish(MTAOBJECTDATA.MDO_COMPETITOR, CompetitorContainer.Store.Commit(Streaming))
            Publish(MTAOBJECTDATA.MDO_LOOP, LoopContainer.Store.Commit(Streaming))
            Publish(MTAOBJECTDATA.MDO_IOTERMINAL, IOTerminalContainer.Store.Commit(Streaming))
        End Sub

        Private Sub Publish(Of T)(ByVal kind As MTAOBJECTDATA, ByVal changes As List(Of KeyValuePair(Of MDP_NOTIFY_TYPE, T)))
            For Each c In changes
                Notify(kind, c.Key, New List(Of T) From {c.Value})
            Next
        End Sub

        ''' <summary>
        ''' Prints each message sent and reports it on the CAN messages stream. An active RF
        ''' transponder that answers acknowledges each onboard-feed flag sent to it.
        ''' </summary>
        Friend Sub SendCan(ByVal messages As List(Of CANMessage))
            If Not Streaming OrElse messages.Count = 0 Then Return
            Dim acks As New List(Of CANMessage)
            For Each m In messages
                Console.WriteLine(m.Text())
                Dim car As RfTransponder = RfTransponderContainer.Find(m.TransponderId)
                If m.IsOnboardFeedMessage AndAlso m.Id = OnboardFeed.OnboardFeedFlag.MessageType AndAlso car IsNot Nothing AndAlso car.Status = RFTRANSPONDERSTATUS.RFTS_ACTIVE AndAlso car.Answers Then
                    acks.Add(New CANMessage With {.TransponderId = m.TransponderId, .Id = CUShort(OnboardFeed.OnboardFeedAck.FirstType + m.Data(5)), .IsOnboardFeedMessage = True})
                End If
            Next
            Notify(MTAEVENTDATA.MED_CANMESSAGE, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, messages)
            If acks.Count > 0 Then Notify(MTAEVENTDATA.MED_CANMESSAGE, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, acks)
        End Sub
#End Region
    End Class

    ''' <summary>
    ''' The X2 server's data, read from a scenario file; see sample-scenario.txt for the format.
    ''' </summary>
    Friend Class Scenario
        Friend User As String = ""
        Friend Password As String = ""
        Friend Setup As New SystemSetup
        Friend Competitors As New List(Of Competitor)
        Friend Transponders As New List(Of Transponder)
        Friend RfTransponders As New List(Of RfTransponder)
        Friend Devices As New List(Of Device)
        Friend Loops As New List(Of [Loop])
        Friend IOTerminals As New List(Of IOTerminal)
        Friend Events As New List(Of String())

        Friend Shared Function Number(ByVal text As String) As Double
            Return Double.Parse(text, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Id(ByVal text As String) As UInt32
            Return If(text = "", UInt32.MaxValue, CUInt(text))
        End Function

        ''' <summary>
        ''' Returns Nothing when there is no file at path.
        ''' </summary>
        Friend Shared Function Read(ByVal path As String) As Scenario
            If String.IsNullOrEmpty(path) OrElse Not IO.File.Exists(path) Then Return Nothing
            Dim s As New Scenario
            For Each line As String In IO.File.ReadAllLines(path)
                If line.Trim = "" OrElse line.TrimStart.StartsWith("#") Then Continue For
                Dim f As String() = line.Split(","c).Select(Function(x) x.Trim).ToArray
                Select Case f(0)
                    Case "login"
                        s.User = f(1)
                        s.Password = f(2)
                    Case "sport"
                        s.Setup.Sport = CByte(f(1))
                    Case "transponder"
                        s.Transponders.Add(New Transponder With {.ID = Id(f(1)), .Label = f(2)})
                    Case "rf"
                        s.RfTransponders.Add(New RfTransponder With {.ID = Id(f(1)), .Label = f(2), .Answers = Not f.Contains("noanswer"),
                            .Status = If(f(3) = "active", RFTRANSPONDERSTATUS.RFTS_ACTIVE, RFTRANSPONDERSTATUS.RFTS_INACTIVE)})
                    Case "competitor"
                        s.Competitors.Add(New Competitor With {.ID = CUInt(s.Competitors.Count + 1), .GUID = Guid.NewGuid.ToString, .FirstName = f(1), .LastName = f(2),
                            .Number = f(3), .CompetitorClass = f(4), .MainTransponder = Id(f(5)), .BackupTransponder = Id(f(6)), .RfTransponder = Id(f(7))})
                    Case "device"
                        Dim d As New Device With {.Name = f(1), .MAC = f(2), .RfBaseStationID = CUInt(s.Devices.Count + 1), .IsConnected = f(3) = "connected", .HasActivity = f(3) = "connected"}
                        If f.Length > 5 Then
                            d.Latitude = Number(f(4))
                            d.Longitude = Number(f(5))
                            d.IsLatitudeValid = True
                            d.IsLongitudeValid = True
                        End If
                        s.Devices.Add(d)
                    Case "loop"
                        s.Loops.Add(New [Loop] With {.ID = Id(f(1)), .Name = f(2)})
                    Case "io"
                        s.IOTerminals.Add(New IOTerminal With {.ID = Id(f(1)), .Name = f(2), .Online = f(3) = "online"})
                    Case "event"
                        s.Events.Add(f)
                End Select
            Next
            Return s
        End Function
    End Class
End Namespace
