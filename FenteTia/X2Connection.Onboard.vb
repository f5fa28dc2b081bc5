' Builds flag and CAN messages for transponders, relays SDK notifications to subscriber lists, and
' queues setup changes for RunLoop. SendFlag puts an onboard-feed flag into LocalEventData's CAN
' container. With ResendFlags on, it also records a TransponderSet that RunLoop resends until
' NotifyMessageReceived sees an ack or five resends pass. The Notify handlers are the callbacks
' RunLoop registers; most drop ResultUpdate notifications and hand the rest to each registered
' Action. The setup methods only append to lock-guarded lists that RunLoop drains, while the
' competitor lookups read the MTA directly.
Imports GMap.NET
Imports MylapsSDK
Imports MylapsSDK.Objects
Imports MylapsSDK.OnboardFeed

Partial Public Class X2Connection
#Region "OnboardFeed"

    ''' <summary>
    ''' Keeps one entry per transponder ID. A repeat of the same flag leaves the existing entry,
    ''' with its count and time, untouched, which is why a resend from RunLoop does not restart its
    ''' five tries. A different flag replaces the entry with a new one at count 0. Nothing is added
    ''' when the list or Info is Nothing.
    ''' </summary>
    Private Sub AddToTransponderRetryList(ByVal Info As TransponderSet)
        SyncLock OrbitsFlagLock
            If TransponderRetryList IsNot Nothing AndAlso Info IsNot Nothing Then
                For t As Integer = TransponderRetryList.Count - 1 To 0 Step -1
                    If TransponderRetryList.Item(t)._Transponder.ID = Info._Transponder.ID Then
                        If TransponderRetryList.Item(t)._Flag = Info._Flag Then
                            Exit Sub
                        End If
                        TransponderRetryList.RemoveAt(t)
                        Exit For
                    End If
                Next t
                TransponderRetryList.Add(Info)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removes the first entry with TS's transponder ID. When that entry was resent at least once,
    ''' X2NotifyFailedFlags first gets a "name,time,flag,count" string built from TS. For a
    ''' transponder no competitor uses, the string looks like "1234,&lt;short time&gt;,Yellow,5".
    ''' </summary>
    Private Sub RemoveTransponderFromList(ByVal TS As TransponderSet)
        SyncLock OrbitsFlagLock
            If TransponderRetryList IsNot Nothing AndAlso TS IsNot Nothing Then
                For t As Integer = TransponderRetryList.Count - 1 To 0 Step -1
                    If TransponderRetryList.Item(t)._Transponder.ID = TS._Transponder.ID Then
                        If TransponderRetryList.Item(t)._RetryCount > 0 Then
                            ' GetCompetitorsName returns Nothing when no competitor uses the ID,
                            ' and the numeric ID is used instead.
                            Dim NAME As Object = GetCompetitorsName(TS._Transponder.ID)
                            If NAME Is Nothing Then
                                NAME = TS._Transponder.ID
                            End If
                            For Each act As Action(Of String) In X2NotifyFailedFlags
                                act.Invoke(NAME & "," & TS._LastRun.ToShortTimeString & "," & TS._Flag.ToString & "," & TS._RetryCount)
                            Next
                        End If

                        TransponderRetryList.RemoveAt(t)
                        Exit Sub
                    End If
                Next t
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' A zero ID is ignored. With Ack True, each X2NotifyAckFlags subscriber gets the ID and the
    ''' flag still pending for it. The entry is then removed through the TransponderSet overload,
    ''' and walking backwards keeps the indexes valid after that removal.
    ''' </summary>
    Private Sub RemoveTransponderFromList(ByVal TSID As UInt32, Optional Ack As Boolean = False)
        SyncLock OrbitsFlagLock
            If TransponderRetryList IsNot Nothing AndAlso TSID <> 0 Then
                For t As Integer = TransponderRetryList.Count - 1 To 0 Step -1
                    If TransponderRetryList.Item(t)._Transponder.ID = TSID Then

                        If Ack Then
                            ' Action For Retry List
                            For Each act As Action(Of UInt32, OnboardFeed.Flag) In X2NotifyAckFlags
                                act.Invoke(TransponderRetryList.Item(t)._Transponder.ID, TransponderRetryList.Item(t)._Flag)
                            Next
                        End If

                        RemoveTransponderFromList(TransponderRetryList.Item(t))

                    End If
                Next t
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Matches the decimal text of each transponder ID, so "1234" matches ID 1234 but "01234" does
    ''' not. Only active transponders are queued, and RunLoop sends one SingleFlagList entry per
    ''' pass.
    ''' </summary>
    Public Sub SendAFlag(ByVal TransponderNumber As String, ByVal Flag As OnboardFeed.Flag)
        For Each Item In _mta.RfTransponderContainer.All
            If Item.ID.ToString = TransponderNumber And Item.GetStatus() = RFTRANSPONDERSTATUS.RFTS_ACTIVE Then
                SingleFlagList.Add(New SingleFlag(Item, Flag))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the base brightness for SendFlag: Hazard applies to Yellow and Red, Normal to every
    ''' other flag. A per-colour Brightness entry other than 8 overrides either.
    ''' </summary>
    Public Sub SetBrightness(Normal As Integer, Hazard As Integer)
        BrightnessNormal = Normal
        BrightnessHazard = Hazard
    End Sub

    ''' <summary>
    ''' Slot order, shared with GetTimeout and SetEnabled(Boolean()): Purple 0, Green 1, Yellow 2,
    ''' DoubleYellow 3, Red 4, White 5, Finish 6, Blue 7. A slot holding 8, the default, means no
    ''' override, and CurrentBrightness comes back. For example, Brightness(2) = 3 makes every
    ''' Yellow flag use 3 whatever BrightnessHazard is. A slot holding 9 comes back as 9 and is then
    ''' capped to 7 in SendFlag. A flag outside these eight keeps CurrentBrightness.
    ''' </summary>
    Private Function GetIndividualBrightness(ByVal CurrentBrightness As Byte, ByVal flag As OnboardFeed.Flag) As Byte
        Dim _R As Byte
        Dim _Bri As Byte = 8
        If flag = OnboardFeed.Flag.Purple Then
            _Bri = Brightness(0)
        End If
        If flag = OnboardFeed.Flag.Green Then
            _Bri = Brightness(1)
        End If
        If flag = OnboardFeed.Flag.Yellow Then
            _Bri = Brightness(2)
        End If
        If flag = OnboardFeed.Flag.DoubleYellow Then
            _Bri = Brightness(3)
        End If
        If flag = OnboardFeed.Flag.Red Then
            _Bri = Brightness(4)
        End If
        If flag = OnboardFeed.Flag.White Then
            _Bri = Brightness(5)
        End If
        If flag = OnboardFeed.Flag.Finish Then
            _Bri = Brightness(6)
        End If
        If flag = OnboardFeed.Flag.Blue Then
            _Bri = Brightness(7)
        End If

        If _Bri = 8 Then
            _R = CurrentBrightness
        Else
            _R = _Bri
        End If

        Return _R
    End Function

    ''' <summary>
    ''' Same slot order, with a default of 10. A slot above 30 gives 10, which is how the initial
    ''' 31s act as "use the default". For example, Timeouts(4) = 20 gives Red 20, 31 gives 10, and
    ''' 30 gives 30.
    ''' </summary>
    Private Function GetTimeout(ByVal flag As OnboardFeed.Flag) As Byte
        Dim _R As Byte
        Dim _To As Byte = 10
        If flag = OnboardFeed.Flag.Purple Then
            _To = Timeouts(0)
        End If
        If flag = OnboardFeed.Flag.Green Then
            _To = Timeouts(1)
        End If
        If flag = OnboardFeed.Flag.Yellow Then
            _To = Timeouts(2)
        End If
        If flag = OnboardFeed.Flag.DoubleYellow Then
            _To = Timeouts(3)
        End If
        If flag = OnboardFeed.Flag.Red Then
            _To = Timeouts(4)
        End If
        If flag = OnboardFeed.Flag.White Then
            _To = Timeouts(5)
        End If
        If flag = OnboardFeed.Flag.Finish Then
            _To = Timeouts(6)
        End If
        If flag = OnboardFeed.Flag.Blue Then
            _To = Timeouts(7)
        End If

        If _To > 30 Then
            _R = 10
        Else
            _R = _To
        End If
        Return _R
    End Function

    'Set What Flags are used.
    Public Sub SetEnabled(_Purple As Boolean, _Green As Boolean, _Yellow As Boolean, _Red As Boolean, _White As Boolean, _Finish As Boolean, _Blue As Boolean)
        PurpleCK = _Purple
        GreenCK = _Green
        YellowCK = _Yellow
        RedCK = _Red
        WhiteCK = _White
        FinishCK = _Finish
        BlueCK = _Blue
    End Sub
    ''' <summary>
    ''' Takes the same eight-slot order, so index 3 (DoubleYellow) is skipped, the array must have
    ''' at least 8 elements, and Blue comes from index 7.
    ''' </summary>
    Public Sub SetEnabled(Enabled As Boolean())
        PurpleCK = Enabled(0)
        GreenCK = Enabled(1)
        YellowCK = Enabled(2)
        RedCK = Enabled(4)
        WhiteCK = Enabled(5)
        FinishCK = Enabled(6)
        BlueCK = Enabled(7)
    End Sub

    ''' <summary>
    ''' Copies exactly 8 bytes. A shorter array makes Array.Copy throw ArgumentException, and bytes
    ''' past the eighth are ignored.
    ''' </summary>
    Public Sub SetTimeouts(ByVal Timeout As Byte())
        Array.Copy(Timeout, Timeouts, 8)
    End Sub

    ''' <summary>
    ''' Same 8-byte copy as SetTimeouts; 8 in a slot means no per-colour override.
    ''' </summary>
    Public Sub SetBrightness(ByVal Bright As Byte())
        Array.Copy(Bright, Brightness, 8)
    End Sub


    ''' <summary>
    ''' RunLoop sends this value only when it differs from the last one sent. Recognised names are
    ''' six characters with padding, such as "Green " and "Red   "; other text is sent as Purple.
    ''' </summary>
    Public Sub SetFlag(ByVal FlagIn As String)
        SyncLock OrbitsFlagLock
            OrbitsFlag = FlagIn
        End SyncLock
    End Sub

    ''' <summary>
    ''' WhiteFlagLaps is later compared as text with the laps string given to SingleCarFlagQueue, so
    ''' 2 matches "2" but not "02".
    ''' </summary>
    Public Sub SetSingleCar(ByVal Enabled As Boolean, ByVal Laps As Integer)
        SyncLock OrbitsFlagLock
            OTLBSingleCar = Enabled
            WhiteFlagLaps = Laps
        End SyncLock
    End Sub

    Public Sub SetLaps(ByVal LapsIn As String)
        SyncLock OrbitsFlagLock
            OrbitsLaps = LapsIn
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends the race flag to every active transponder with sector 0, and only when that colour's
    ''' switch is on. It knows Purple, "Green ", Yellow, "Red   " and Finish. Any other text,
    ''' including "White ", is sent as Purple, and then nothing is sent when Purple is switched off.
    ''' The caller commits the inserted messages.
    ''' </summary>
    Private Sub SendAllFlags(ByVal FlagOut As String)
        ' X2ThreadRunning is False after CloseX2, so nothing is queued after a disconnect request.
        If X2ThreadRunning Then
            Dim FlagToBeUsed As OnboardFeed.Flag = OnboardFeed.Flag.Purple
            If FlagOut = "Purple" Then
                If PurpleCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Purple
            ElseIf FlagOut = "Green " Then
                If GreenCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Green
            ElseIf FlagOut = "Yellow" Then
                If YellowCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Yellow
            ElseIf FlagOut = "Red   " Then
                If RedCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Red
            ElseIf FlagOut = "Finish" Then
                If FinishCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Finish
            Else
                If PurpleCK = False Then
                    Exit Sub
                End If
                FlagToBeUsed = OnboardFeed.Flag.Purple
            End If

            Try
                Dim Count As Integer = 0
                Dim SendCount As Integer = 0
                ' Each SendFlag also records a retry entry when ResendFlags is on. A broadcast to
                ' N active transponders can therefore leave up to N entries for RunLoop to resend
                ' until acked.
                For Each transponder As RfTransponder In _mta.RfTransponderContainer.All
                    If (transponder.ID = UInt32.MaxValue Or True) And transponder.GetStatus = RFTRANSPONDERSTATUS.RFTS_ACTIVE Then
                        SendFlag(LocalEventData, transponder, FlagToBeUsed)
                        SendCount += 1
                    End If
                    Count += 1
                Next
            Catch ex As Exception
                SendError(ex, EventLogEntryType.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Like SendAllFlags, but it ignores the enable switches, also knows "White ", and sends
    ''' nothing for an unknown name instead of falling back to Purple.
    ''' </summary>
    Private Sub ForceAllFlags(ByVal FlagOut As String)
        If X2ThreadRunning Then
            Dim FlagToBeUsed As OnboardFeed.Flag = OnboardFeed.Flag.Purple
            If FlagOut = "Purple" Then
                FlagToBeUsed = OnboardFeed.Flag.Purple
            ElseIf FlagOut = "Green " Then
                FlagToBeUsed = OnboardFeed.Flag.Green
            ElseIf FlagOut = "Yellow" Then
                FlagToBeUsed = OnboardFeed.Flag.Yellow
            ElseIf FlagOut = "Red   " Then
                FlagToBeUsed = OnboardFeed.Flag.Red
            ElseIf FlagOut = "Finish" Then
                FlagToBeUsed = OnboardFeed.Flag.Finish
            ElseIf FlagOut = "White " Then
                FlagToBeUsed = OnboardFeed.Flag.White
            Else
                Exit Sub
            End If

            Try
                Dim Count As Integer = 0
                Dim SendCount As Integer = 0
                For Each transponder As RfTransponder In _mta.RfTransponderContainer.All
                    If transponder.GetStatus = RFTRANSPONDERSTATUS.RFTS_ACTIVE Then
                        SendFlag(LocalEventData, transponder, FlagToBeUsed)
                        SendCount += 1
                    End If
                    Count += 1
                Next
            Catch ex As Exception
                SendError(ex, EventLogEntryType.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sends to one transponder with sector 1 and commits at once. RunLoop uses it for
    ''' SingleFlagList items and for resends from the retry list.
    ''' </summary>
    Private Sub ForceAFlag(ByVal FlagOut As OnboardFeed.Flag, ByVal Trans As RfTransponder)
        If X2ThreadRunning Then
            Try
                SendFlag(LocalEventData, Trans, FlagOut, 1)
                LocalEventData.CommitChanges()
            Catch ex As Exception
                SendError(ex, EventLogEntryType.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Accepts the same six padded names as ForceAllFlags; any other text sends nothing. RunLoop
    ''' uses it for the White and Finish single-car lists.
    ''' </summary>
    Private Sub ForceAFlag(ByVal FlagOut As String, ByVal Trans As RfTransponder)
        If X2ThreadRunning Then
            Dim FlagToBeUsed As OnboardFeed.Flag = OnboardFeed.Flag.Purple
            If FlagOut = "Purple" Then
                FlagToBeUsed = OnboardFeed.Flag.Purple
            ElseIf FlagOut = "Green " Then
                FlagToBeUsed = OnboardFeed.Flag.Green
            ElseIf FlagOut = "Yellow" Then
                FlagToBeUsed = OnboardFeed.Flag.Yellow
            ElseIf FlagOut = "Red   " Then
                FlagToBeUsed = OnboardFeed.Flag.Red
            ElseIf FlagOut = "Finish" Then
                FlagToBeUsed = OnboardFeed.Flag.Finish
            ElseIf FlagOut = "White " Then
                FlagToBeUsed = OnboardFeed.Flag.White
            Else
                Exit Sub
            End If

            Try
                SendFlag(LocalEventData, Trans, FlagToBeUsed, 1)
                LocalEventData.CommitChanges()
            Catch ex As Exception
                SendError(ex, EventLogEntryType.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds one OnboardFeedFlag and inserts it into eventData's CAN container under MTALock;
    ''' committing is left to the caller. Brightness starts at BrightnessHazard for Yellow and Red
    ''' or BrightnessNormal otherwise. It is then replaced by any per-colour override and capped at
    ''' 7. For example, Normal 5 with Brightness(1) = 8 sends Green at 5. Blue is marked personal;
    ''' the others are not. Returns a description of the message, or "" when transponder is Nothing,
    ''' in which case no retry entry is recorded either.
    ''' </summary>
    Public Function SendFlag(ByVal eventData As EventData, ByVal transponder As RfTransponder, ByVal flag As OnboardFeed.Flag, Optional Sector As Integer = 0) As String
        If transponder IsNot Nothing Then
            ' The retry entry is recorded before the message is built, with _LastRun set to now.
            If ResendFlags Then
                AddToTransponderRetryList(New TransponderSet(transponder, flag))
            End If

            Dim _Feed As New OnboardFeed.OnboardFeedFlag()
            Dim Bri As Integer = BrightnessNormal
            If flag = OnboardFeed.Flag.Yellow Or flag = OnboardFeed.Flag.Red Then
                Bri = BrightnessHazard
            End If

            Bri = GetIndividualBrightness(Bri, flag)

            If Bri > 7 Then
                Bri = 7
            End If

            If Bri < 0 Then
                Bri = 0
            End If

            _Feed.TransponderId = transponder.ID
            _Feed.Flag = flag

            'sequence number
            _Feed.MessageSequenceNumber = _messageSequenceNumber

            If flag = OnboardFeed.Flag.Blue Then
                _Feed.Personal = 1
            Else
                _Feed.Personal = 0
            End If

            _Feed.Sector = CByte(Sector)
            _Feed.Brightness = CByte(Bri)
            _Feed.Timeout = GetTimeout(flag)
            ' The counter is shared by all outgoing flags and cycles 0..7. The message after
            ' number 7 gets 0, whichever transponder it goes to.
            _messageSequenceNumber += 1
            If _messageSequenceNumber > 7 Then
                _messageSequenceNumber = 0
            End If

            _currentFlag = flag

            Console.WriteLine("Sent {0} flag to {1} (seqnr: {2})", flag, transponder.ID, _Feed.MessageSequenceNumber)
            ' MTALock serialises this insert with InsertCANMessage and the list getters.
            SyncLock MTALock
                eventData.CANMessageContainer.Insert(_Feed)
            End SyncLock

            Return "Sent " & flag & " flag to " & transponder.ID & " (seqnr: " & _Feed.MessageSequenceNumber & ")"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Queues a per-car White or Finish flag in single-car mode. Trans goes through CUInt, so text
    ''' that is not a number throws. The competitor's RF transponder is looked up and then matched
    ''' as text against active transponders; with no matching competitor, nothing is queued. White
    ''' is queued when the lap text equals WhiteFlagLaps, for example "2". Finish is queued when
    ''' laps is "0" with flag "Green ", or laps is "9999" with flag "Finish". White wins when both
    ''' would apply.
    ''' </summary>
    Sub SingleCarFlagQueue(ByVal _Laps As String, ByVal Trans As String, ByVal flag As String)
        Dim CID As Object = GetCompetitorsRFTransponder(CUInt(Trans))
        If OTLBSingleCar = True And WhiteCK = True And _Laps = WhiteFlagLaps.ToString Then
            ' May be an issue that we do not have a transponder id for the single car usages.
            ' Send Flag to the correct transponder.
            For Each transponder As RfTransponder In _mta.RfTransponderContainer.All
                If transponder.GetStatus = RFTRANSPONDERSTATUS.RFTS_ACTIVE And transponder.ID.ToString = CID Then
                    WhiteFlagList.Add(transponder)
                End If
            Next
        ElseIf OTLBSingleCar = True And FinishCK = True And (_Laps = "0" And flag = "Green " Or _Laps = "9999" And flag = "Finish") Then
            ' May be an issue that we do not have a transponder id for the single car usages.
            ' Send Flag to the correct transponder.
            For Each transponder As RfTransponder In _mta.RfTransponderContainer.All
                If transponder.GetStatus = RFTRANSPONDERSTATUS.RFTS_ACTIVE And transponder.ID.ToString = CID Then
                    FinishFlagList.Add(transponder)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Inserts and commits one raw CAN message with priority fixed at 2. Any exception, including
    ''' LocalEventData being Nothing before the first connect, returns False instead of propagating.
    ''' </summary>
    Public Function InsertCANMessage(ByVal Transponder As UInt32, ByVal RTR As Boolean, ByVal ID As UInt16, ByVal Data As Byte(), ByVal Timeout As UInt16) As Boolean
        Try
            SyncLock MTALock
                Dim CAN As CANMessageModifier = LocalEventData.CANMessageContainer.Insert()
                CAN.SetTransponderID(Transponder)
                CAN.SetTimeToExpire(Timeout)
                CAN.SetPriority(2)
                CAN.SetCANData(ID, RTR, Data)
                LocalEventData.CommitChanges()
            End SyncLock
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Read Lap"
    Private Sub NotifySystemSetup(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, systemSetups As List(Of SystemSetup), subject As MTA)
        ' ResultUpdate notifications are not forwarded, here and in the other handlers that test for it.
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of SystemSetup)) In X2NotifySystem
                act.Invoke(systemSetups)
            Next
        End If
    End Sub

    Private Sub NotifyDevice(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, device As List(Of Device), mta As MTA)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of Device)) In X2NotifyDevice
                act.Invoke(device)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The ack scan runs before the ResultUpdate filter, so acks are acted on in every notification
    ''' type. Type 336 is parsed into an OnboardFeedFlag. Types 496 to 511 clear the sender's retry
    ''' entry through the ack overload of RemoveTransponderFromList, which tells X2NotifyAckFlags
    ''' subscribers. Other types are only written to the console.
    ''' </summary>
    Private Sub NotifyMessageReceived(notificationType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, messages As List(Of CANMessage))
        For Each message In messages
            If message.IsOnboardFeedMessage Then

                Dim onboardFeedMessage As New OnboardFeed.ReceivedOnboardFeedMessage(message)
                If onboardFeedMessage.Type = 336 Then
                    Dim Flag As New OnboardFeed.OnboardFeedFlag(onboardFeedMessage)
                ElseIf onboardFeedMessage.Type >= 496 AndAlso onboardFeedMessage.Type <= 511 Then
                    ' general ack
                    Dim ack = New OnboardFeed.OnboardFeedAck(onboardFeedMessage)
                    Console.WriteLine("Transponder {0} ack OnboadFeed message {1}", onboardFeedMessage.TransponderId, onboardFeedMessage.Type.ToString)
                    RemoveTransponderFromList(onboardFeedMessage.TransponderId, True)
                Else
                    Console.WriteLine("OnboardFeed message {0} received", onboardFeedMessage.Type)
                End If
            End If
        Next

        If notificationType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of CANMessage)) In X2NotifyMessageReceived
                act.Invoke(messages)
            Next
        End If

    End Sub

    Private Sub NotifyPassingTrigger(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, passingTriggerList As List(Of PassingTrigger), subject As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of PassingTrigger)) In X2NotifyPassingTrigger
                act.Invoke(passingTriggerList)
            Next
        End If
    End Sub

    Private Sub NotifyCANMessage(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, canMessageList As List(Of CANMessage), subject As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of CANMessage)) In X2NotifyCANMessage
                act.Invoke(canMessageList)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Forwards only MDP_NOTIFY_ADDITION notifications, a narrower filter than the ResultUpdate
    ''' test most handlers use.
    ''' </summary>
    Private Sub NotifyRfTransponderSpeedInfo(ByVal nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ByVal rfTransponderSpeedInfoList As List(Of RfTransponderSpeedInfo), ByVal eventData As EventData)
        If nType = MylapsSDKLibrary.MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION Then
            For Each act As Action(Of List(Of RfTransponderSpeedInfo)) In X2NotifyRfTransponderSpeedInfo
                act.Invoke(rfTransponderSpeedInfoList)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same addition-only filter as NotifyRfTransponderSpeedInfo.
    ''' </summary>
    Private Sub NotifyRfTransponderGpsInfo(ByVal nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ByVal rfTransponderGpsInfoList As List(Of RfTransponderGpsInfo), ByVal eventData As EventData)
        If nType = MylapsSDKLibrary.MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION Then
            For Each act As Action(Of List(Of RfTransponderGpsInfo)) In X2NotifyRfTransponderGpsInfo
                act.Invoke(rfTransponderGpsInfoList)
            Next
        End If
    End Sub

    Private Sub NotifyLoopTrigger(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, loopTrigger As LoopTrigger, subject As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of LoopTrigger) In X2NotifyLoopTrigger
                act.Invoke(loopTrigger)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Every notification type is passed through together with nType, leaving any filtering to the
    ''' subscribers.
    ''' </summary>
    Private Sub NotifyDriverInfo(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, driverInfoList As List(Of DriverInfo), eventData As EventData)
        For Each act As Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of DriverInfo)) In X2NotifyDriverInfo
            act.Invoke(nType, driverInfoList)
        Next
    End Sub

    Private Sub NotifyTransponderStatus(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, transponderStatus As TransponderStatus, eventData As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of TransponderStatus) In X2NotifyTransponderStatus
                act.Invoke(transponderStatus)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Like NotifyDriverInfo, every notification type reaches the subscribers together with nType.
    ''' </summary>
    Private Sub NotifyCompetitor(ByVal nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ByVal competitorList As List(Of Competitor), ByVal mta As MTA)
        For Each act As Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of Competitor)) In X2NotifyCompetitor
            act.Invoke(nType, competitorList)
        Next
    End Sub


    ''' <summary>
    ''' ResultUpdate notifications are written to the console here instead of reaching subscribers.
    ''' </summary>
    Private Sub NotifyLoop(ByVal nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ByVal loopList As List(Of [Loop]), ByVal subject As MTA)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of [Loop])) In X2NotifyLoop
                act.Invoke(nType, loopList)
            Next
        Else
            Console.WriteLine("NotifyLoop [" & nType & "]")
        End If

    End Sub

    Private Sub NotifyIOTerminal(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ioterminalList As List(Of IOTerminal), MTA As MTA)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of IOTerminal)) In X2NotifyIOTerminal
                act.Invoke(ioterminalList)
            Next
        End If
    End Sub

    ''' <summary>
    ''' After the subscribers run, each event is checked against the four lights. A light marked
    ''' manual whose PitExitIO equals the event's terminal ID is driven by ManualLight, so one
    ''' terminal serves as both the light's output and its manual input.
    ''' </summary>
    Private Sub NotifyIOEvent(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ioEventList As List(Of IOEvent), eventData As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of List(Of IOEvent)) In X2NotifyIOEvent
                act.Invoke(ioEventList)
            Next
            ' Trigger Manual Light.
            For Each ioEventItem In ioEventList
                For i As Integer = 0 To 3
                    If PitExitManual(i) And PitExitIO(i) = ioEventItem.IOTerminalID Then
                        ManualLight(i, ioEventItem)
                    End If
                Next
            Next
        End If
    End Sub

    Private Sub NotifyIOStatus(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, ioStatus As IOStatus, eventData As EventData)
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            For Each act As Action(Of IOStatus) In X2NotifyIOStatus
                act.Invoke(ioStatus)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies to every online terminal with the given ID; an offline or absent terminal is skipped
    ''' without error. 255 is passed as the output argument for both states.
    ''' </summary>
    Private Sub SendAllOutputs(ByVal mta As MTA, ByVal ID As Integer, ByVal TurnOn As Boolean)
        Dim Output As Byte = 255
        For Each terminal In mta.IOTerminalContainer.All
            If terminal.IsOnline() And terminal.ID = ID Then
                If TurnOn Then
                    mta.IOTerminalContainer.SetIOTerminalOutputState(terminal, Output, MylapsSDK.Objects.IO_OUTPUT_STATE.IOS_ON)
                Else
                    mta.IOTerminalContainer.SetIOTerminalOutputState(terminal, Output, MylapsSDK.Objects.IO_OUTPUT_STATE.IOS_OFF)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Subscribers get every passing list, but only passings not sent as ResultUpdate restart the pit
    ''' exit timers.
    ''' </summary>
    Private Sub NotifyPassing(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, passingList As List(Of Passing), subject As EventData)
        For Each act As Action(Of List(Of Passing)) In X2NotifyPassing
            act.Invoke(passingList)
        Next
        If nType <> MylapsSDKLibrary.MDP_NOTIFY_TYPE.ResultUpdate Then
            ' Each passing over PitExitLoop(i) restarts that light's timer even when PitExit(i) is
            ' off, though RunLoop only drives enabled lights. With a delay of 10, passings at 0 s
            ' and 4 s keep the light on until about 14 s.
            For Each PassingItem In passingList
                SyncLock PitExitLock
                    For i As Integer = 0 To 3
                        If PassingItem.LoopID = PitExitLoop(i) Then
                            EndTime(i) = Now.AddSeconds(PitExitDelay(i))
                        End If
                    Next
                End SyncLock

            Next
        End If
    End Sub

    Private Sub NotifyConnection(isConnected As Boolean, subject As Objects.MTA)
        For Each act As Action(Of Boolean) In X2NotifyConnection
            act.Invoke(isConnected)
        Next
        If isConnected Then
            Console.WriteLine("Stream is connected")
        Else
            Console.WriteLine("Stream is disconnected")
        End If
    End Sub

    ''' <summary>
    ''' Maps the SDK state to the code X2NotifyConnectionState subscribers get: 0 authenticating, 1
    ''' streaming, 2 receiving failed or reconnecting, 3 connect failure or user disconnect, 4
    ''' authentication failure. Any other state gives 0 with an empty message. Every state handled
    ''' here except authenticating and streaming calls CloseX2 before subscribers hear of it. So an
    ''' SDK reconnect attempt also ends the run loop and clears _Connected.
    ''' </summary>
    Private Sub NotifyConnectionState(state As MylapsSDKLibrary.CONNECTIONSTATE, subject As Objects.MTA)
        ' Updates the form accordingly.
        Dim StateCode As Integer = 0
        Dim Message As String = ""
        Select Case state
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_ERROR_CONNECTING_FAILED ' Connection Trouble.
                Message = "Failed to connect to the server"
                StateCode = 3
                CloseX2()
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_ERROR_CONNECTING ' Connection Error.
                Message = "The connection failed to establish (end-point)"
                StateCode = 3
                CloseX2()
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_ESTABLISHED_AUTHENTICATING ' Sign in to X2 is happening.
                Message = "The connection is opened, trying to authenticate the user"
                StateCode = 0
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_AUTHENTICATION_FAILED ' Login problem.
                Message = "Failed to authenticate the user"
                StateCode = 4
                CloseX2()
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_STREAMING ' Running.
                Message = "The client receives streaming data"
                StateCode = 1
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_RECEIVING_FAILED ' Reconnecting is obscured.
                Message = "The client stopped receiving streaming data"
                StateCode = 2
                CloseX2()
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_RECONNECTING ' May be reconnecting.
                Message = "Trying to reconnect to the server"
                StateCode = 2
                CloseX2()
            Case MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_BY_USER ' Disconnect button hit on X2.
                Message = "The user explicitly killed the connection"
                ' The message box blocks the calling thread until it is dismissed.
                MsgBox(Message)
                StateCode = 3
                CloseX2()
            Case Else
                ' not currently handled state
        End Select
        For Each act As Action(Of Integer) In X2NotifyConnectionState
            act.Invoke(StateCode)
        Next
        Console.WriteLine(Message)
    End Sub

#End Region

#Region "Onboard Setup"
    ''' <summary>
    ''' Only records the value and always returns True; GetSport reads the sport from the MTA's
    ''' current system setup, not from this field.
    ''' </summary>
    Public Function SetSport(ByVal SportNumber As Byte) As Boolean
        SyncLock SetSportNumberSyncLock
            SetSportNumber = SportNumber
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' The four overloads differ only in which of Loop and IOTerminal are Nothing, and RunLoop
    ''' chooses ConnectDevice or DisconnectDevice from that. Each returns False, as an Object since
    ''' no return type is declared, before the change is applied.
    ''' </summary>
    Public Function DeviceUpdate(ByVal _D As Device, ByVal _L As [Loop], ByVal _I As IOTerminal)
        Dim DU As New SetupDevice(_D, _L, _I)
        SyncLock DeviceUpdateListSyncLock
            DeviceUpdateList.Add(DU)
        End SyncLock
        Return False
    End Function

    Public Function DeviceUpdate(ByVal _D As Device, ByVal _L As [Loop])
        Dim DU As New SetupDevice(_D, _L, Nothing)
        SyncLock DeviceUpdateListSyncLock
            DeviceUpdateList.Add(DU)
        End SyncLock
        Return False
    End Function

    Public Function DeviceUpdate(ByVal _D As Device, ByVal _I As IOTerminal)
        Dim DU As New SetupDevice(_D, Nothing, _I)
        SyncLock DeviceUpdateListSyncLock
            DeviceUpdateList.Add(DU)
        End SyncLock
        Return False
    End Function
    Public Function DeviceUpdate(ByVal _D As Device)
        Dim DU As New SetupDevice(_D, Nothing, Nothing)
        SyncLock DeviceUpdateListSyncLock
            DeviceUpdateList.Add(DU)
        End SyncLock
        Return False
    End Function
    ''' <summary>
    ''' Queues an insert-or-update by ID for RunLoop; without an ID, UInt32.MaxValue is used. True
    ''' only means the request was queued, and later failures are logged through SendError.
    ''' </summary>
    Public Function IOAdd(ByVal Name As String, ByVal Description As String, Optional ID As UInt32 = UInt32.MaxValue) As Boolean
        SyncLock IOListSyncLock
            Dim IOT As New TempIOTerminal() With {
            .ID = ID,
            .Name = Name,
            .Description = Description
        }
            IOAddList.Add(IOT)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Queues a removal by ID; RunLoop skips an ID that has no terminal.
    ''' </summary>
    Public Function IORemove(ByVal ID As UInt32) As Boolean
        SyncLock IOListSyncLock
            Dim IOT As New TempIOTerminal() With {
            .ID = ID
        }
            IORemoveList.Add(IOT)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Queues an insert-or-update by ID, using UInt32.MaxValue for an omitted ID or TwoWayID.
    ''' RunLoop also sets InPit to False.
    ''' </summary>
    Public Function LoopAdd(ByVal Name As String, ByVal Description As String, Optional ID As UInt32 = UInt32.MaxValue, Optional TwoWayID As UInt32 = UInt32.MaxValue) As Boolean
        SyncLock LoopListSyncLock
            Dim L As New TempLoop() With {
            .ID = ID,
            .Name = Name,
            .Description = Description,
            .TwoWayID = TwoWayID
        }
            LoopAddList.Add(L)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Queues a removal by ID; RunLoop skips an ID that has no loop.
    ''' </summary>
    Public Function LoopRemove(ByVal ID As UInt32) As Boolean
        SyncLock LoopListSyncLock
            Dim L As New TempLoop() With {
            .ID = ID
        }
            LoopRemoveList.Add(L)
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Copies the device container into a new list under MTALock. Returns Nothing, not an empty
    ''' list, when there are no devices or on any exception, such as _mta being Nothing before the
    ''' first connect.
    ''' </summary>
    Public Function GetDeviceList() As List(Of Device)
        Try
            Dim _L As New List(Of Device)
            SyncLock (MTALock)
                For Each _D As Device In (_mta.DeviceContainer.All)
                    _L.Add(_D)
                Next
            End SyncLock
            If _L.Count > 0 Then
                Return _L
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same copy-and-Nothing rules as GetDeviceList, for loops.
    ''' </summary>
    Public Function GetLoopList() As List(Of [Loop])
        Try
            Dim _L As New List(Of [Loop])
            SyncLock (MTALock)
                For Each _Lo As [Loop] In (_mta.LoopContainer.All)
                    _L.Add(_Lo)
                Next
            End SyncLock
            If _L.Count > 0 Then
                Return _L
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same copy-and-Nothing rules as GetDeviceList, for IO terminals.
    ''' </summary>
    Public Function GetIOList() As List(Of IOTerminal)
        Try
            Dim _L As New List(Of IOTerminal)
            SyncLock (MTALock)
                For Each _IO As IOTerminal In (_mta.IOTerminalContainer.All)
                    _L.Add(_IO)
                Next
            End SyncLock
            If _L.Count > 0 Then
                Return _L
            Else
                Return Nothing
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ' Get the competitors name based on transponder.
    Public Function GetCompetitorsName(ByVal Tno As UInt32)
        ' Finds the first competitor using Tno as main, backup or RF transponder. Transponders
        ' that resolve in the containers are matched by their IDs. Only a competitor with none of
        ' the three resolved is matched on the raw IDs stored on it. _TR only feeds the console
        ' line. Returns "First Last", or Nothing when none matches or on an exception.
        Dim ShortName As String = ""
        Try
            ' Search for competitor, based on transponder number.
            SyncLock (MTALock)
                For Each competitor As Competitor In _mta.CompetitorContainer.All()
                    ' Find Transponder
                    Dim MainTrans As Transponder = _mta.TransponderContainer.Find(competitor.MainTransponder)
                    'Find Backup
                    Dim BackupTrans As Transponder = _mta.TransponderContainer.Find(competitor.BackupTransponder)
                    'Find RFTRANS
                    Dim RfTrans As RfTransponder = _mta.RfTransponderContainer.Find(competitor.RfTransponder)


                    Dim _TR As String = String.Empty
                    If MainTrans IsNot Nothing Then
                        _TR = " uses main transponder: " & MainTrans.ID & " label: " & MainTrans.Label
                    End If
                    If BackupTrans IsNot Nothing Then
                        _TR = _TR & " uses backup transponder: " & BackupTrans.ID & " label: " & BackupTrans.Label
                    End If
                    If RfTrans IsNot Nothing Then
                        _TR = _TR & " uses rf transponder: " & RfTrans.ID & " label: " & RfTrans.Label
                    End If

                    If (MainTrans IsNot Nothing AndAlso MainTrans.ID = Tno) Or (BackupTrans IsNot Nothing AndAlso BackupTrans.ID = Tno) Or (RfTrans IsNot Nothing AndAlso RfTrans.ID = Tno) Then
                        Console.WriteLine("related Competitor info [ID: " & competitor.ID & ", Main Transponder: " & competitor.MainTransponder & ", FirstName: " & competitor.FirstName & ", LastName: " & competitor.LastName & ", Number: " & competitor.Number & "]" & _TR)
                        ShortName = competitor.FirstName & " " & competitor.LastName
                        Exit For
                    ElseIf MainTrans Is Nothing And BackupTrans Is Nothing And RfTrans Is Nothing AndAlso ((competitor.MainTransponder = Tno) Or (competitor.BackupTransponder = Tno) Or (competitor.RfTransponder = Tno)) Then
                        ShortName = competitor.FirstName & " " & competitor.LastName
                        Exit For
                    End If
                Next competitor
            End SyncLock
            ' A match always yields at least " ", so an empty ShortName means no competitor
            ' matched.
            If ShortName <> "" Then
                Return ShortName
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ' Get the competitors number based on transponder.
    Public Function GetCompetitorsNumber(ByVal Tno As UInt32)
        ' Same matching as GetCompetitorsName but without MTALock; returns the competitor's
        ' Number, or Nothing.
        Try
            ' Search for competitor, based on transponder number.
            For Each competitor As Competitor In _mta.CompetitorContainer.All()
                ' Find Transponder
                Dim MainTrans As Transponder = _mta.TransponderContainer.Find(competitor.MainTransponder)
                'Find Backup
                Dim BackupTrans As Transponder = _mta.TransponderContainer.Find(competitor.BackupTransponder)
                'Find RFTRANS
                Dim RfTrans As RfTransponder = _mta.RfTransponderContainer.Find(competitor.RfTransponder)


                Dim _TR As String = String.Empty
                If MainTrans IsNot Nothing Then
                    _TR = " uses main transponder: " & MainTrans.ID & " label: " & MainTrans.Label
                End If
                If BackupTrans IsNot Nothing Then
                    _TR = _TR & " uses backup transponder: " & BackupTrans.ID & " label: " & BackupTrans.Label
                End If
                If RfTrans IsNot Nothing Then
                    _TR = _TR & " uses rf transponder: " & RfTrans.ID & " label: " & RfTrans.Label
                End If

                If (MainTrans IsNot Nothing AndAlso MainTrans.ID = Tno) Or (BackupTrans IsNot Nothing AndAlso BackupTrans.ID = Tno) Or (RfTrans IsNot Nothing AndAlso RfTrans.ID = Tno) Then
                    Console.WriteLine("related Competitor info [ID: " & competitor.ID & ", Main Transponder: " & competitor.MainTransponder & ", FirstName: " & competitor.FirstName & ", LastName: " & competitor.LastName & ", Number: " & competitor.Number & "]" & _TR)
                    Return competitor.Number
                ElseIf MainTrans Is Nothing And BackupTrans Is Nothing And RfTrans Is Nothing AndAlso ((competitor.MainTransponder = Tno) Or (competitor.BackupTransponder = Tno) Or (competitor.RfTransponder = Tno)) Then
                    Return competitor.Number
                End If
            Next competitor
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ' Get the competitors class based on transponder.
    Public Function GetCompetitorsClass(ByVal Tno As UInt32)
        ' Same matching again; returns CompetitorClass, or Nothing.
        Try
            ' Search for competitor, based on transponder number.
            For Each competitor As Competitor In _mta.CompetitorContainer.All()
                ' Find Transponder
                Dim MainTrans As Transponder = _mta.TransponderContainer.Find(competitor.MainTransponder)
                'Find Backup
                Dim BackupTrans As Transponder = _mta.TransponderContainer.Find(competitor.BackupTransponder)
                'Find RFTRANS
                Dim RfTrans As RfTransponder = _mta.RfTransponderContainer.Find(competitor.RfTransponder)


                Dim _TR As String = String.Empty
                If MainTrans IsNot Nothing Then
                    _TR = " uses main transponder: " & MainTrans.ID & " label: " & MainTrans.Label
                End If
                If BackupTrans IsNot Nothing Then
                    _TR = _TR & " uses backup transponder: " & BackupTrans.ID & " label: " & BackupTrans.Label
                End If
                If RfTrans IsNot Nothing Then
                    _TR = _TR & " uses rf transponder: " & RfTrans.ID & " label: " & RfTrans.Label
                End If

                If (MainTrans IsNot Nothing AndAlso MainTrans.ID = Tno) Or (BackupTrans IsNot Nothing AndAlso BackupTrans.ID = Tno) Or (RfTrans IsNot Nothing AndAlso RfTrans.ID = Tno) Then
                    Console.WriteLine("related Competitor info [ID: " & competitor.ID & ", Main Transponder: " & competitor.MainTransponder & ", FirstName: " & competitor.FirstName & ", LastName: " & competitor.LastName & ", Number: " & competitor.Number & "]" & _TR)
                    Return competitor.CompetitorClass
                ElseIf MainTrans Is Nothing And BackupTrans Is Nothing And RfTrans Is Nothing AndAlso ((competitor.MainTransponder = Tno) Or (competitor.BackupTransponder = Tno) Or (competitor.RfTransponder = Tno)) Then
                    Return competitor.CompetitorClass
                End If
            Next competitor
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ' Get the competitors rf transponder based on transponder.
    Public Function GetCompetitorsRFTransponder(ByVal Tno As UInt32)
        ' Matches only through transponders that resolve in the containers, with no fallback on
        ' raw IDs. Returns the competitor's RfTransponder, which SingleCarFlagQueue compares as
        ' text with active transponder IDs.
        Try
            ' Search for competitor, based on transponder number.
            For Each competitor As Competitor In _mta.CompetitorContainer.All()
                ' Find Transponder
                Dim MainTrans As Transponder = _mta.TransponderContainer.Find(competitor.MainTransponder)
                'Find Backup
                Dim BackupTrans As Transponder = _mta.TransponderContainer.Find(competitor.BackupTransponder)
                'Find RFTRANS
                Dim RfTrans As RfTransponder = _mta.RfTransponderContainer.Find(competitor.RfTransponder)


                Dim _TR As String = String.Empty
                If MainTrans IsNot Nothing Then
                    _TR = " uses main transponder: " & MainTrans.ID & " label: " & MainTrans.Label
                End If
                If BackupTrans IsNot Nothing Then
                    _TR = _TR & " uses backup transponder: " & BackupTrans.ID & " label: " & BackupTrans.Label
                End If
                If RfTrans IsNot Nothing Then
                    _TR = _TR & " uses rf transponder: " & RfTrans.ID & " label: " & RfTrans.Label
                End If

                If (MainTrans IsNot Nothing AndAlso MainTrans.ID = Tno) Or (BackupTrans IsNot Nothing AndAlso BackupTrans.ID = Tno) Or (RfTrans IsNot Nothing AndAlso RfTrans.ID = Tno) Then
                    Console.WriteLine("related Competitor info [ID: " & competitor.ID & ", Main Transponder: " & competitor.MainTransponder & ", FirstName: " & competitor.FirstName & ", LastName: " & competitor.LastName & ", Number: " & competitor.Number & "]" & _TR)
                    Return competitor.RfTransponder
                End If
            Next competitor
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a snapshot of the competitor container; with no competitors the result is an empty
    ''' list. With _mta Nothing, the NullReferenceException reaches the caller. RunLoop,
    ''' AddCompetitor and RemoveCompetitor all call it, the last two on their callers' threads.
    ''' </summary>
    Public Function GetCompetitors() As List(Of Competitor)
        Dim _c As New List(Of Competitor)
        For Each competitor As Competitor In _mta.CompetitorContainer.All()
            _c.Add(competitor)
        Next
        If _c IsNot Nothing Then
            Return _c
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Decides insert or update by GUID against the container at call time, outside CompetitorLock;
    ''' RunLoop applies the request on a later pass. Two calls for the same new GUID before the
    ''' first is applied both queue inserts, and RunLoop gives each a fresh GUID.
    ''' </summary>
    Public Sub AddCompetitor(ByVal competitor As PRIRIMEXCompetitor)
        Dim _C As List(Of Competitor) = GetCompetitors()
        Dim Found As PRIRIMEXCompetitor = Nothing
        For Each Existing As Competitor In _C
            If Existing.GUID = competitor.GUID Then
                Found = CompToPRIRIMEXComp(Existing)
                Exit For
            End If
        Next
        SyncLock CompetitorLock
            If Found Is Nothing Then
                InsertCompetitorsList.Add(competitor)
            Else
                UpdateCompetitorsList.Add(competitor)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Converts and delegates, so the removal is matched by GUID.
    ''' </summary>
    Public Sub RemoveCompetitor(ByVal competitor As Objects.Competitor)
        RemoveCompetitor(CompToPRIRIMEXComp(competitor))
    End Sub
    ''' <summary>
    ''' Queues the removal only when a competitor with that GUID exists now; unknown GUIDs are
    ''' ignored. RunLoop looks the GUID up again before deleting.
    ''' </summary>
    Public Sub RemoveCompetitor(ByVal competitor As PRIRIMEXCompetitor)
        Dim _C As List(Of Competitor) = GetCompetitors()
        Dim Found As PRIRIMEXCompetitor = Nothing
        For Each Existing As Competitor In _C
            If Existing.GUID = competitor.GUID Then
                Found = CompToPRIRIMEXComp(Existing)
                Exit For
            End If
        Next
        SyncLock CompetitorLock
            If Not Found Is Nothing Then
                RemoveCompetitorsList.Add(competitor)
            End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Field-for-field copy: Number becomes CarNumber, CompetitorClass becomes CarClass, and
    ''' RfTransponder becomes RacelinkTransponder. These are the same fields RunLoop writes back
    ''' with SetNumber, SetCompetitorClass and SetRfTransponder.
    ''' </summary>
    Public Function CompToPRIRIMEXComp(ByVal Comp As Objects.Competitor) As PRIRIMEXCompetitor
        Return (New PRIRIMEXCompetitor() With {
        .FirstName = Comp.FirstName,
        .LastName = Comp.LastName,
        .CarNumber = Comp.Number,
        .CarClass = Comp.CompetitorClass,
        .GUID = Comp.GUID,
        .MainTransponder = Comp.MainTransponder,
        .MainOwner = Comp.IsMainTransponderOwner,
        .BackupTransponder = Comp.BackupTransponder,
        .BackupOwner = Comp.IsBackupTransponderOwner,
        .RacelinkTransponder = Comp.RfTransponder,
        .RacelinkOwner = Comp.IsRfTransponderOwner()
        })
    End Function


    ''' <summary>
    ''' Errors passed here reach only X2LogErrors subscribers; with none registered, they are
    ''' dropped.
    ''' </summary>
    Private Sub SendError(ByVal Ex As Exception, ByVal State As EventLogEntryType)
        For Each act As Action(Of Exception, EventLogEntryType) In X2LogErrors
            act.Invoke(Ex, State)
        Next
    End Sub

    ''' <summary>
    ''' Same as SendError, for information messages and X2LogInfo.
    ''' </summary>
    Private Sub SendInfo(ByVal Message As String, ByVal State As EventLogEntryType)
        For Each act As Action(Of String, EventLogEntryType) In X2LogInfo
            act.Invoke(Message, State)
        Next
    End Sub

    ' Set Sport to box.
    Public Sub AddSportsToComboBox(ByRef CB As System.Windows.Forms.ComboBox)
        ' Appends to any items already in the box, then selects index 0, whichever item that is.
        Dim SportsNames() As String = {"Car Racing", "Bike Racing", "Competition Karting", "Rental Karting", "Motorcross", "Stock Car Racing", "Ice Skating", "Inline Skating", "Cycling", "Running"}
        For Each SportName As String In SportsNames
            CB.Items.Add(SportName)
        Next
        CB.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Returns 0 when there is no current system setup or on any exception, such as before the
    ''' first connect.
    ''' </summary>
    Public Function GetSport() As Byte
        Dim Si As Byte = 0
        SyncLock SetSportNumberSyncLock
            Try
                If _mta.SystemSetupContainer.CurrentSystemSetup IsNot Nothing Then
                    Si = _mta.SystemSetupContainer.CurrentSystemSetup.GetSport()
                End If
            Catch ex As Exception
                Si = 0
            End Try
        End SyncLock
        Return Si
    End Function

#End Region

End Class
