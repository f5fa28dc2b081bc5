' Keeps one connection to the timing server on a background thread, and applies on that thread the
' work other threads queue. Connect stores the address and credentials and starts RunLoop. RunLoop
' creates the SDK and MTA, registers every Notify handler and subscription, connects, and then
' loops. Each pass handles at most one item per work queue under that queue's lock, updates the
' pit-exit outputs and the home GPS position, and lets the SDK process messages for
' 1000/RefreshRate ms. CloseX2 clears X2ThreadRunning to end the loop; the loop thread then
' disconnects and disposes the SDK.
Imports GMap.NET
Imports MylapsSDK
Imports MylapsSDK.Objects

Partial Public Class X2Connection

    ''' <summary>
    ''' App is read only when RunLoop creates the SDK, so every connection this instance makes uses
    ''' the same name.
    ''' </summary>
    Public Sub New(Optional ByVal App As String = "FenteTia")
        _AppName = App
    End Sub

    ''' <summary>
    ''' Clamps to 1..100 so the SDK wait in RunLoop, 1000/RefreshRate ms, stays between 10 ms and
    ''' 1000 ms. For example, 0 or a negative value becomes 1 (1000 ms per pass), and 250 becomes
    ''' 100 (10 ms per pass). The new rate takes effect on the loop's next pass without
    ''' reconnecting.
    ''' </summary>
    Public Sub SetRefreshRate(ByVal TimesPerSecond As Integer)
        If TimesPerSecond < 1 Then TimesPerSecond = 1
        If TimesPerSecond > 100 Then TimesPerSecond = 100
        RefreshRate = TimesPerSecond
    End Sub
    ''' <summary>
    ''' _Connected turns True as soon as Connect starts the thread, before the server has answered.
    ''' It turns False only when CloseX2 runs. So True means a run loop was started, not that data
    ''' is streaming; X2NotifyConnectionState reports the actual state.
    ''' </summary>
    Public Function IsConnected() As Boolean
        Return _Connected
    End Function

    Public Function Connect(ByVal IP As String, ByVal User As String, ByVal Pass As String) As Boolean
        Dim _IP As System.Net.IPAddress = Nothing
        If Not System.Net.IPAddress.TryParse(IP, _IP) Then Throw New ArgumentException("Server IP is Invalid")
        Try

            ' The all-zeros address is never connected to; it routes to CloseX2 instead.
            If IP = "0.0.0.0" Then
                CloseX2()
            Else
                Try
                    ' Address and credentials are replaced only when no loop is running, so
                    ' changing server or user means disconnecting first.
                    If Not _Connected Then
                        _ServerIP = IP
                        _ServerUser = User
                        _ServerPass = Pass
                        ' Set before the thread starts so the new loop's While test passes on its
                        ' first check, even if CloseX2 cleared the flag moments ago for the
                        ' previous loop.
                        X2ThreadRunning = True
                        ' A run loop still ending from a disconnect ends first, so the two never
                        ' share the MTA.
                        Dim LastX2Thread As System.Threading.Thread = X2Thread
                        ' X2Thread is replaced before Start, so from here on the previous loop
                        ' fails its identity test and leaves its While. The captured LastX2Thread
                        ' is what the new RunLoop joins.
                        X2Thread = New System.Threading.Thread(Sub() RunLoop(LastX2Thread))
                        X2Thread.IsBackground = True
                        X2Thread.Start()
                        ' Cleared again by CloseX2 when NotifyConnectionState sees a failure, a
                        ' reconnect or a user disconnect.
                        _Connected = True
                        Return True
                    End If
                Catch ex As Exception
                    SendError(ex, EventLogEntryType.Error)
                End Try
            End If
        Catch ex As Exception
            SendError(ex, EventLogEntryType.Error)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Only signals shutdown and drops some subscriptions. The loop thread itself calls Disconnect,
    ''' ClearMTA and Dispose once it sees X2ThreadRunning False. CloseX2 may run on the caller's
    ''' thread (through Connect) or on the loop thread (through NotifyConnectionState), so it
    ''' touches no work queue and takes no lock.
    ''' </summary>
    Private Sub CloseX2()
        X2ThreadRunning = False
        _Connected = False
        ' _mta stays Nothing until a RunLoop has created it, so a disconnect before any connect
        ' only clears the two flags. Otherwise two object subscriptions and four of the event
        ' streams subscribed in RunLoop are released here, before the loop thread disconnects.
        If _mta IsNot Nothing Then
            'Unsubscribe from containers.
            _mta.UnsubscribeFromObjectData(MylapsSDK.MylapsSDKLibrary.MTAOBJECTDATA.MDO_TRANSPONDER)
            _mta.UnsubscribeFromObjectData(MylapsSDK.MylapsSDKLibrary.MTAOBJECTDATA.MDO_IOTERMINAL)
            'Unsubscribe from all passing/CAN event data
            LocalEventData.UnsubscribeFromEventData(MylapsSDK.MylapsSDKLibrary.MTAEVENTDATA.MED_RFTRANSPONDER_GPSINFO)
            LocalEventData.UnsubscribeFromEventData(MylapsSDK.MylapsSDKLibrary.MTAEVENTDATA.MED_CANMESSAGE)
            LocalEventData.UnsubscribeFromEventData(MylapsSDK.MylapsSDKLibrary.MTAEVENTDATA.MED_PASSINGTRIGGER)
            LocalEventData.UnsubscribeFromEventData(MylapsSDK.MylapsSDKLibrary.MTAEVENTDATA.MED_RFTRANSPONDER_SPEEDINFO)
        End If
        X2ThreadRunning = False
    End Sub

    ''' <summary>
    ''' Body of X2Thread for one connection. Setup order matters: handlers and object subscriptions
    ''' are attached to the MTA, then LocalEventData is created and its event subscriptions and
    ''' containers attached. All of this happens before Connect, so the first notifications after
    ''' connecting already have handlers. The event subscriptions are committed once, after Connect.
    ''' Each pass of the While then applies at most one queued item per list, so a long queue is
    ''' spread over passes. Each pass ends with ProcessMessageQueue, which sets the pace. An
    ''' exception inside a pass is logged and the next pass runs.
    ''' </summary>
    Private Sub RunLoop(Optional ByVal LastX2Thread As System.Threading.Thread = Nothing)
        Dim _HasChanges As Boolean

        Try
            ' Waits until the previous loop has disconnected and disposed its SDK before creating
            ' another. Join returns at once for a thread that has already finished, and on the
            ' first connect there is no previous thread to wait for.
            If LastX2Thread IsNot Nothing Then LastX2Thread.Join()
            Using X2Sdk = MylapsSDK.Objects.SDK.CreateSDK(_AppName)
                ' _mta is a field, so the getters and competitor lookups read this same MTA from
                ' their callers' threads.
                _mta = X2Sdk.CreateMTA()
                'Set All Handlers.
                _mta.AddNotifyConnectHandlers(_mta, AddressOf NotifyConnection)
                _mta.AddNotifyConnectionStateHandlers(_mta, AddressOf NotifyConnectionState)

                'SystemSetup
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_SYSTEMSETUP)
                _mta.AddSystemSetupContainer(_mta, AddressOf NotifySystemSetup)

                'Loop
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_LOOP)
                _mta.AddLoopContainer(_mta, AddressOf NotifyLoop)

                'Competitor
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_COMPETITOR)
                _mta.AddCompetitorContainer(_mta, AddressOf NotifyCompetitor)

                'RfTransponder
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_RFTRANSPONDER)
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_DEVICE)
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_TRANSPONDER)
                _mta.AddIOTerminalContainer(_mta, AddressOf NotifyIOTerminal)

                ' Setup IO Notify.
                _mta.SubscribeToObjectData(MylapsSDKLibrary.MTAOBJECTDATA.MDO_IOTERMINAL)

                ' LocalEventData is Shared, so two X2Connection instances would both use the event
                ' data created by whichever RunLoop assigned it last.
                LocalEventData = _mta.CreateEventDataLive()

                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_RFTRANSPONDER_GPSINFO)
                _mta.AddRfTransponderGpsInfoContainer(LocalEventData, AddressOf NotifyRfTransponderGpsInfo)

                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_CANMESSAGE)
                _mta.AddCanMessageContainer(LocalEventData, AddressOf NotifyCANMessage)

                'Device
                _mta.AddDeviceContainer(_mta, AddressOf NotifyDevice)

                'Passings
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_PASSINGTRIGGER)
                _mta.AddPassingTriggerContainer(LocalEventData, AddressOf NotifyPassingTrigger)
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_LOOPTRIGGER)
                _mta.AddLoopTriggerContainer(LocalEventData, AddressOf NotifyLoopTrigger)

                'CanMessage
                _mta.AddCanMessageContainer2(LocalEventData, AddressOf NotifyMessageReceived)

                'SpeedInfo
                _mta.AddRfTransponderSpeedInfoContainer(LocalEventData, AddressOf NotifyRfTransponderSpeedInfo)

                ' Subscribe to all the events
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_PASSING)
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_RFTRANSPONDER_SPEEDINFO)
                _mta.AddPassingContainer(LocalEventData, AddressOf NotifyPassing)

                'TransponderStatus
                _mta.AddTransponderStatusContainer(LocalEventData, AddressOf NotifyTransponderStatus)

                'DriverInfo
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_GENERIC)
                _mta.AddDriverInfoContainer(LocalEventData, AddressOf NotifyDriverInfo)
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_IOEVENT, 100)
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_TRANSPONDERSTATUS)

                'IOEvent
                _mta.AddIOEventContainer(LocalEventData, AddressOf NotifyIOEvent)
                LocalEventData.SubscribeToEventData(MylapsSDKLibrary.MTAEVENTDATA.MED_IOSTATUS)

                'IOStatus
                _mta.AddIOStatusContainer(LocalEventData, AddressOf NotifyIOStatus)


                'Connect to the server.
                Console.WriteLine("Trying to connect to " & _ServerIP & " with username: " & _ServerUser)
                ' Connect comes after every handler and container is registered, so state changes
                ' and data arriving while connecting reach their handlers.
                _mta.Connect(_ServerIP, _ServerUser, _ServerPass)
                ' Commits the event-data subscriptions made above in one batch.
                LocalEventData.CommitChanges()

                _HasChanges = False

                ' A newer Connect replaces this thread in X2Thread, which ends this loop.
                While X2ThreadRunning AndAlso X2Thread Is System.Threading.Thread.CurrentThread
                    Try
                        ' Handles one competitor operation per pass, in the order removals,
                        ' inserts, updates. A pending removal holds back inserts and updates, and
                        ' a pending insert holds back updates. Each item leaves its list even when
                        ' its SDK call failed, so a failing request is logged once and not
                        ' retried.
                        SyncLock CompetitorLock

                            If RemoveCompetitorsList.Count > 0 Then
                                Try
                                    Dim REC As PRIRIMEXCompetitor = RemoveCompetitorsList.Item(0)
                                    ' Get list of competitors
                                    Dim CompList = GetCompetitors()
                                    Dim Comp As Objects.Competitor = Nothing
                                    ' Matched by GUID against a fresh snapshot; when nothing
                                    ' matches, nothing is deleted and the request is still
                                    ' dropped.
                                    For Each C As Objects.Competitor In CompList
                                        If C.GUID = REC.GUID Then
                                            Comp = C
                                            Exit For
                                        End If
                                    Next
                                    If Comp IsNot Nothing Then
                                        _mta.CompetitorContainer.Delete(Comp)
                                        _mta.CommitChanges()
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                RemoveCompetitorsList.RemoveAt(0)
                            ElseIf InsertCompetitorsList.Count > 0 Then
                                ' The competitor is inserted under a new GUID from Guid.NewGuid,
                                ' not under IC's GUID. A Nothing modifier skips the setters and
                                ' the commit, and the request is still dropped below.
                                Try
                                    ' Get the item 0.
                                    Dim IC As PRIRIMEXCompetitor = InsertCompetitorsList.Item(0)
                                    ' Create Competitor.
                                    Dim CMod As Objects.CompetitorModifier = _mta.CompetitorContainer.Insert(Guid.NewGuid.ToString)
                                    If CMod IsNot Nothing Then
                                        ' Setup the object.
                                        CMod.SetMainTransponder(IC.MainTransponder, IC.MainOwner)
                                        CMod.SetBackupTransponder(IC.BackupTransponder, IC.BackupOwner)
                                        CMod.SetRfTransponder(IC.RacelinkTransponder, IC.RacelinkOwner)
                                        CMod.SetFirstName(IC.FirstName)
                                        CMod.SetLastName(IC.LastName)
                                        CMod.SetCompetitorClass(IC.CarClass)

                                        CMod.SetNumber(IC.CarNumber)
                                        _mta.CommitChanges()
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                InsertCompetitorsList.RemoveAt(0)
                            ElseIf UpdateCompetitorsList.Count > 0 Then
                                Try
                                    ' Get the item 0.
                                    Dim UC As PRIRIMEXCompetitor = UpdateCompetitorsList.Item(0)
                                    ' Same GUID search as for removal. If no competitor matches,
                                    ' Comp stays Nothing and is handed to Update as it is; any
                                    ' exception that follows is logged by the Catch.
                                    Dim CompList = GetCompetitors()
                                    Dim Comp As Objects.Competitor = Nothing
                                    For Each C As Objects.Competitor In CompList
                                        If C.GUID = UC.GUID Then
                                            Comp = C
                                            Exit For
                                        End If
                                    Next
                                    ' Fetch the current object.
                                    Dim Cmod As Objects.CompetitorModifier = _mta.CompetitorContainer.Update(Comp)
                                    If Cmod IsNot Nothing Then
                                        ' Setup the object.
                                        Cmod.SetMainTransponder(UC.MainTransponder, UC.MainOwner)
                                        Cmod.SetBackupTransponder(UC.BackupTransponder, UC.BackupOwner)
                                        Cmod.SetRfTransponder(UC.RacelinkTransponder, UC.RacelinkOwner)
                                        Cmod.SetFirstName(UC.FirstName)
                                        Cmod.SetLastName(UC.LastName)
                                        Cmod.SetCompetitorClass(UC.CarClass)
                                        Cmod.SetNumber(UC.CarNumber)
                                        _mta.CommitChanges()
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                UpdateCompetitorsList.RemoveAt(0)
                            End If
                        End SyncLock

                        ' Orbits VB Logic.
                        SyncLock OrbitsFlagLock
                            ' OrbitsFlag is broadcast only when it differs from the last value
                            ' sent, so setting the same flag again sends nothing. The fields start
                            ' as "u" and "a", so the first pass calls SendAllFlags once. "u" is
                            ' not a recognised name, so that first call sends Purple if Purple is
                            ' enabled.
                            If OrbitsFlag <> OrbitsFlagOld Then
                                SendAllFlags(OrbitsFlag)
                                OrbitsFlagOld = OrbitsFlag
                                LocalEventData.CommitChanges()
                            End If
                            ' ForceSet is a public field read under OrbitsFlagLock. Any non-empty
                            ' value is sent once through ForceAllFlags, which ignores the enable
                            ' switches, and then cleared. A value other than the six padded names
                            ' is cleared without sending.
                            If ForceSet <> "" Then
                                ForceAllFlags(ForceSet)
                                LocalEventData.CommitChanges()
                                ForceSet = ""
                            End If
                            ' Each single-car list gives up one transponder per pass. "White "
                            ' keeps its trailing space to match ForceAFlag's six-character names.
                            If WhiteFlagList.Count > 0 Then
                                ForceAFlag("White ", WhiteFlagList.Item(0))
                                WhiteFlagList.RemoveAt(0)
                                LocalEventData.CommitChanges()
                            End If
                            If FinishFlagList.Count > 0 Then
                                ForceAFlag("Finish", FinishFlagList.Item(0))
                                FinishFlagList.RemoveAt(0)
                                LocalEventData.CommitChanges()
                            End If
                            If SingleFlagList.Count > 0 Then
                                ForceAFlag(SingleFlagList.Item(0).Flag, SingleFlagList.Item(0).Trans)
                                SingleFlagList.RemoveAt(0)
                                LocalEventData.CommitChanges()
                            End If
                            ' Yea lets resend that shit.
                            If TransponderRetryList.Count > 0 Then
                                ' Walks backwards because RemoveTransponderFromList deletes from
                                ' this same list during the walk. SyncLock is re-entrant, so
                                ' taking OrbitsFlagLock again inside those helpers does not block.
                                ' An entry is resent at most once a second and at most five times.
                                ' Its first resend comes at least a second after SendFlag created
                                ' it. When a resend lifts its count to 5, the check below removes
                                ' it and reports it to X2NotifyFailedFlags. A resend keeps the
                                ' entry because AddToTransponderRetryList ignores a repeat of the
                                ' same flag.
                                For t As Integer = TransponderRetryList.Count - 1 To 0 Step -1
                                    Dim ThisTime As Date = Now
                                    If TransponderRetryList.Item(t)._LastRun.AddSeconds(1) < ThisTime AndAlso TransponderRetryList.Item(t)._RetryCount < 5 Then
                                        ' if it has been 1 second and we have not run 5 times.. run a retry.
                                        ForceAFlag(TransponderRetryList.Item(t)._Flag, TransponderRetryList.Item(t)._Transponder)
                                        TransponderRetryList.Item(t)._RetryCount = TransponderRetryList.Item(t)._RetryCount + 1
                                        TransponderRetryList.Item(t)._LastRun = Now
                                    End If
                                    If TransponderRetryList.Item(t)._RetryCount > 4 Then
                                        RemoveTransponderFromList(TransponderRetryList.Item(t))
                                    End If
                                Next
                            End If
                        End SyncLock

                        SyncLock PitExitLock
                            ' Drives four lights, indices 0..3, matching the arrays. OutputLastSet
                            ' records the last state written, so the output call happens once per
                            ' change rather than on every pass. OutputLastSet starts True and
                            ' EndTime starts at Date.MinValue, so an enabled light is switched off
                            ' on the first pass. The flag is updated whether or not an online
                            ' terminal with that ID existed, so a change made while the terminal
                            ' was offline is not written again later.
                            For i As Integer = 0 To 3
                                ' Turn off if not online yet.
                                If PitExit(i) Then
                                    ' While EndTime is ahead, the output is switched on once; when
                                    ' EndTime passes, it is switched off once.
                                    If EndTime(i) > Now Then
                                        ' Send the Value if needed.
                                        If Not OutputLastSet(i) Then
                                            ' SendAllOutputs acts only on an online terminal whose
                                            ' ID is PitExitIO(i).
                                            SendAllOutputs(_mta, PitExitIO(i), True)
                                            LocalEventData.CommitChanges()
                                            OutputLastSet(i) = True
                                        End If
                                    Else
                                        ' Send the Value if needed.
                                        If OutputLastSet(i) Then
                                            SendAllOutputs(_mta, PitExitIO(i), False)
                                            LocalEventData.CommitChanges()
                                            OutputLastSet(i) = False
                                        End If
                                    End If
                                End If
                            Next
                        End SyncLock


                        SyncLock GPSLock
                            Try
                                ' The home position is looked up on each pass until one is found.
                                ' The first connected device with valid latitude and longitude and
                                ' the name tested below sets HomeLat, HomeLong and GPSHomeUpdated.
                                ' The flag is never cleared, so later reconnects keep that
                                ' position.
                                If Not GPSHomeUpdated Then
                                    For Each GpsDevice In _mta.DeviceContainer.All()
                                        Dim _isConnected As String = "no"
                                        If GpsDevice.IsConnected Then
                                            _isConnected = "yes"
                                        End If
                                        Dim _hasActivity As String = "no"
                                        If GpsDevice.HasActivity Then
                                            _hasActivity = "yes"
                                        End If
                                        If GpsDevice.IsLatitudeValid And GpsDevice.IsLongitudeValid And GpsDevice.IsConnected Then
                                            If GpsDevice.Name = "X2 BaseLink" Then
                                                Console.WriteLine("Device info [MAC:" & GpsDevice.MAC & ", Connected: " & _isConnected & ", Active: " & _hasActivity & "]")
                                                Console.WriteLine("Device info [Lat:" & GpsDevice.GetLatitude() & ", Lon: " & GpsDevice.GetLongitude() & ", ID: " & GpsDevice.RfBaseStationID & "]")
                                                HomeLat = GpsDevice.GetLatitude()
                                                HomeLong = GpsDevice.GetLongitude()
                                                GPSHomeUpdated = True
                                                SendInfo("Baselink Found", EventLogEntryType.Information)
                                                SendInfo("Device info [MAC:" & GpsDevice.MAC & ", Connected: " & _isConnected & ", Active: " & _hasActivity & "]", EventLogEntryType.Information)
                                                SendInfo("Device info [Lat:" & GpsDevice.GetLatitude() & ", Lon: " & GpsDevice.GetLongitude() & ", ID: " & GpsDevice.RfBaseStationID & "]", EventLogEntryType.Information)
                                                Exit For
                                            End If
                                        End If

                                    Next
                                End If
                            Catch ex As Exception
                                SendError(ex, EventLogEntryType.Error)
                            End Try
                        End SyncLock

                        SyncLock DeviceUpdateListSyncLock
                            ' One device change per pass. Which of _Loop and _IOTerminal are set
                            ' chooses the ConnectDevice overload; both Nothing means disconnect,
                            ' which is what DeviceUpdate(Device) queues.
                            If DeviceUpdateList.Count > 0 Then
                                Dim SetupDevice As SetupDevice = DeviceUpdateList.Item(0)
                                Try
                                    If SetupDevice._IOTerminal IsNot Nothing Then
                                        If SetupDevice._Loop IsNot Nothing Then
                                            _mta.DeviceContainer.ConnectDevice(SetupDevice._Device, SetupDevice._Loop, SetupDevice._IOTerminal)
                                        Else
                                            _mta.DeviceContainer.ConnectDevice(SetupDevice._Device, SetupDevice._IOTerminal)
                                        End If
                                    Else
                                        If SetupDevice._Loop IsNot Nothing Then
                                            _mta.DeviceContainer.ConnectDevice(SetupDevice._Device, SetupDevice._Loop)
                                        Else
                                            _mta.DeviceContainer.DisconnectDevice(SetupDevice._Device)
                                        End If
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                DeviceUpdateList.RemoveAt(0)
                            End If
                        End SyncLock

                        ' Per pass, at most one removal and then at most one addition. A remove
                        ' and an add queued for the same ID therefore run in that order, possibly
                        ' in the same pass.
                        SyncLock IOListSyncLock
                            ' Remove items
                            If IORemoveList.Count > 0 Then
                                Dim RemoveIO As TempIOTerminal = IORemoveList.Item(0)
                                Try
                                    ' An ID with no terminal is skipped without an error, and the
                                    ' request is dropped.
                                    Dim Found As Objects.IOTerminal = _mta.IOTerminalContainer.Find(RemoveIO.ID)
                                    If Found IsNot Nothing Then
                                        _mta.IOTerminalContainer.Delete(Found)
                                        _mta.CommitChanges()
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                IORemoveList.RemoveAt(0)
                            End If
                            'Add items.
                            If IOAddList.Count > 0 Then
                                Dim AddIO As TempIOTerminal = IOAddList.Item(0)
                                Try
                                    Dim Found As Objects.IOTerminal = Nothing
                                    ' Scans every terminal without Exit For, so with duplicate IDs
                                    ' the last match is the one updated.
                                    For Each IO As Objects.IOTerminal In _mta.IOTerminalContainer.All
                                        If IO.ID = AddIO.ID Then
                                            Found = IO
                                        End If
                                    Next
                                    ' Inserts when no terminal has the ID and updates otherwise.
                                    ' IOAdd's default ID, UInt32.MaxValue, is passed on unchanged.
                                    If Found Is Nothing Then
                                        ' Item does not exist Lets create it.
                                        Dim IOModifier As Objects.IOTerminalModifier = _mta.IOTerminalContainer.Insert(AddIO.ID)
                                        If IOModifier IsNot Nothing Then
                                            IOModifier.SetName(AddIO.Name)
                                            IOModifier.SetDescription(AddIO.Description)
                                            _mta.CommitChanges()
                                        End If
                                    Else
                                        ' Item Exists lets change it
                                        Dim IOModifier As Objects.IOTerminalModifier = _mta.IOTerminalContainer.Update(Found)
                                        If IOModifier IsNot Nothing Then
                                            IOModifier.SetName(AddIO.Name)
                                            IOModifier.SetDescription(AddIO.Description)
                                            _mta.CommitChanges()
                                        End If
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                IOAddList.RemoveAt(0)
                            End If
                        End SyncLock

                        ' Same remove-then-add handling, one of each per pass, as the IO terminal
                        ' queues.
                        SyncLock LoopListSyncLock
                            ' Remove items
                            If LoopRemoveList.Count > 0 Then
                                Dim RemoveLoop As TempLoop = LoopRemoveList.Item(0)
                                Try
                                    Dim Found As Objects.Loop = _mta.LoopContainer.Find(RemoveLoop.ID)
                                    If Found IsNot Nothing Then
                                        _mta.LoopContainer.Delete(Found)
                                        _mta.CommitChanges()
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                LoopRemoveList.RemoveAt(0)
                            End If
                            'Add items.
                            If LoopAddList.Count > 0 Then
                                Dim AddLoop As TempLoop = LoopAddList.Item(0)
                                Try
                                    Dim Found As Objects.Loop = Nothing
                                    For Each LoopItem As Objects.Loop In _mta.LoopContainer.All
                                        If LoopItem.ID = AddLoop.ID Then
                                            Found = LoopItem
                                        End If
                                    Next
                                    ' SetInPit(False) is applied on insert and on update, so
                                    ' re-adding an existing loop also clears its in-pit setting.
                                    If Found Is Nothing Then
                                        ' Item does not exist Lets create it.
                                        Dim LoopModifier As Objects.LoopModifier = _mta.LoopContainer.Insert(AddLoop.ID)
                                        If LoopModifier IsNot Nothing Then
                                            LoopModifier.SetName(AddLoop.Name)
                                            LoopModifier.SetTwoWayID(AddLoop.TwoWayID)
                                            LoopModifier.SetDescription(AddLoop.Description)
                                            LoopModifier.SetInPit(False)
                                            _mta.CommitChanges()
                                        End If
                                    Else
                                        ' Item Exists lets change it
                                        Dim LoopModifier As Objects.LoopModifier = _mta.LoopContainer.Update(Found)
                                        If LoopModifier IsNot Nothing Then
                                            LoopModifier.SetName(AddLoop.Name)
                                            LoopModifier.SetTwoWayID(AddLoop.TwoWayID)
                                            LoopModifier.SetDescription(AddLoop.Description)
                                            LoopModifier.SetInPit(False)
                                            _mta.CommitChanges()
                                        End If
                                    End If
                                Catch ex As Exception
                                    SendError(ex, EventLogEntryType.Error)
                                End Try
                                LoopAddList.RemoveAt(0)
                            End If
                        End SyncLock

                        If _HasChanges Then
                            LocalEventData.CommitChanges()
                            _HasChanges = False
                        End If
                    Catch ex As Exception
                        SendError(ex, EventLogEntryType.Error)
                        ' An error is logged, the SDK's data is still processed, and the loop
                        ' carries on; only CloseX2 ends it.
                    End Try
                    ' ProcessMessageQueue also paces the loop: RefreshRate 10 gives each pass up
                    ' to 100 ms, and 100 gives 10 ms. It runs even after a failed pass, so SDK
                    ' messages keep being processed.
                    Try
                        'Process the data from the SDK
                        X2Sdk.ProcessMessageQueue(TimeSpan.FromMilliseconds(1000 / RefreshRate))
                    Catch ex As Exception
                        SendError(ex, EventLogEntryType.Error)
                    End Try
                End While

                'Disconnect from the server
                _mta.Disconnect()
                'Clear the mta
                X2Sdk.ClearMTA(_mta)
                X2Sdk.Dispose()
                Console.WriteLine("End of X2 Connection")
                ' This reports code 2 to subscribers after the loop ends, and CloseX2 runs again
                ' through it, unless a newer connection has replaced this one.
                If X2Thread Is System.Threading.Thread.CurrentThread Then NotifyConnectionState(MylapsSDK.MylapsSDKLibrary.CONNECTIONSTATE.CS_DISCONNECTED_RECEIVING_FAILED, _mta)
            End Using
        Catch ex As DllNotFoundException
            ' Caught separately so a missing native runtime also shows a message box, besides the
            ' logged error. The box is shown from this background thread, and no connection is
            ' made.
            SendError(ex, EventLogEntryType.Error)
            MsgBox("Visual C++ 2015-2019 is missing" & vbCrLf & "Please install it or see website for help." & vbCrLf & "App is now in an unknown state and should be closed.")
        Catch ex As Exception
            SendError(ex, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the home position RunLoop found, or Nothing (the default PointLatLng) while none has
    ''' been found or on an error. The position is copied under GPSLock and logged after the lock is
    ''' released.
    ''' </summary>
    Public Function ReadHomeGPS() As PointLatLng
        Try
            Dim _PLL As PointLatLng
            SyncLock GPSLock
                If GPSHomeUpdated Then
                    _PLL = New PointLatLng(HomeLat, HomeLong)
                End If
            End SyncLock
            If _PLL <> Nothing Then
                SendInfo("Device info [Lat:" & _PLL.Lat & ", Lon: " & _PLL.Lng & "]", EventLogEntryType.Information)
                Return _PLL
            End If
        Catch ex As Exception
            SendError(ex, EventLogEntryType.Error)
            Exit Function
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Configures one of the four pit-exit lights; a LightNo outside 0..3 throws
    ''' IndexOutOfRangeException. _PitExitLoop is the loop ID whose passings start the timer in
    ''' NotifyPassing, and _PitExitDelay is the number of seconds the output stays on. _PitExitIO is
    ''' the IO terminal RunLoop switches. _PitExitManual lets IO events from that same terminal
    ''' drive the light through ManualLight. RunLoop only switches lights whose _PitExit is True.
    ''' </summary>
    Public Sub SetLight(ByVal LightNo As Integer, ByVal _PitExit As Boolean, ByVal _PitExitDelay As Integer, ByVal _PitExitLoop As Integer, ByVal _PitExitIO As Integer, ByVal _PitExitManual As Boolean)
        SyncLock PitExitLock
            PitExit(LightNo) = _PitExit
            PitExitDelay(LightNo) = _PitExitDelay
            PitExitLoop(LightNo) = _PitExitLoop
            PitExitIO(LightNo) = _PitExitIO
            PitExitManual(LightNo) = _PitExitManual
        End SyncLock
    End Sub

    ''' <summary>
    ''' Starts the timer the same way a passing over the pit-exit loop does. With a delay of 5, the
    ''' output goes on at the loop's next pass and off about 5 s later.
    ''' </summary>
    Public Sub TestLight(ByVal LightNo As Integer)
        SyncLock PitExitLock
            Console.WriteLine(LightNo)
            EndTime(LightNo) = Now.AddSeconds(PitExitDelay(LightNo))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Turns an input change from the light's terminal into an EndTime. On channel 0, a rising edge
    ''' switches the light on for 60 s and a falling edge switches it off. On channel 1, only a
    ''' rising edge acts, switching on; on channel 2, only a rising edge acts, switching off. Off is
    ''' written as 60 s in the past, so RunLoop's next pass clears the output. Other channels, and
    ''' events that are not input changes, are ignored.
    ''' </summary>
    Public Sub ManualLight(ByVal LightNo As Integer, ByVal IOE As IOEvent)
        SyncLock PitExitLock
            Console.WriteLine(LightNo)
            If IOE.IsInputChange Then
                If IOE.GetChannel = 0 Then
                    If IOE.IsEdgeRising Then
                        EndTime(LightNo) = Now.AddSeconds(60)
                    Else
                        EndTime(LightNo) = Now.AddSeconds(-60)
                    End If
                ElseIf IOE.GetChannel = 1 Then
                    If IOE.IsEdgeRising Then
                        EndTime(LightNo) = Now.AddSeconds(60)
                    End If
                ElseIf IOE.GetChannel = 2 Then
                    If IOE.IsEdgeRising Then
                        EndTime(LightNo) = Now.AddSeconds(-60)
                    End If
                End If
            End If
        End SyncLock
    End Sub

End Class
