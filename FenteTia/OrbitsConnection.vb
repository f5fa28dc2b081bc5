' Keeps a TCP connection to a timing server on port 50000, reads CRLF-terminated text lines and
' turns each line that starts with "$" into comma-joined callbacks to the subscriber lists.
' Connect starts one background thread running Run, which connects through Orbits_Connect and then
' calls ProcessStream in a loop until a deadline passes or ThreadRun is cleared. ProcessStream
' sends each line to MessageManager, which picks a handler by the character after "$". The
' handlers share the Competitors dictionary, the current flag and the lap count. Status changes go
' to ConnectionStateNotify through OrbitsStatus.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports System.Text

Public Class OrbitsConnection

    Private _ServerIP As IPAddress
    ''' <summary>
    ''' Deadline for the read loop. Each dispatched message pushes it 10 seconds ahead. Once Now
    ''' passes it, Run either reconnects (keep-alive) or ends.
    ''' </summary>
    Private _DisconnectTimer As Date = Now
    ''' <summary>
    ''' Holds the unterminated tail of the last read. Orbits_Connect empties it for each new socket
    ''' so old text is not joined to a new stream.
    ''' </summary>
    Private Property StrIn As String = ""
    ''' <summary>
    ''' Every caught exception goes to these handlers. With none registered, errors are dropped
    ''' without trace.
    ''' </summary>
    Public Property LogErrors As New List(Of Action(Of Exception, EventLogEntryType))
    Public Function IsConnected() As Boolean
        Return _Connected
    End Function
    ''' <summary>
    ''' All handlers are invoked synchronously on the reader thread, and each receives fields with
    ''' the quotes removed, joined by commas with a trailing comma.
    ''' </summary>
    Public Property FNotify As New List(Of Action(Of String))
    Public Property CompetitorsNotify As New List(Of Action(Of String))
    Public Property RunNameNotify As New List(Of Action(Of String))
    Public Property ClassNotify As New List(Of Action(Of String))
    Public Property SettingsNotify As New List(Of Action(Of String))
    Public Property RaceNotify As New List(Of Action(Of String))
    Public Property QualNotify As New List(Of Action(Of String))
    Public Property IntNotify As New List(Of Action(Of String))
    Public Property PassingNotify As New List(Of Action(Of String))
    ''' <summary>
    ''' Arguments are state colour, lap count, run name, CONNECTIONSTATE as Integer and connected
    ''' flag, in the order OrbitsStatus passes them.
    ''' </summary>
    Public Property ConnectionStateNotify As New List(Of Action(Of String, Integer, String, Integer, Boolean))

    ''' <summary>
    ''' Invoked with the Integer lap count, which Visual Basic converts implicitly to the first
    ''' String argument.
    ''' </summary>
    Public Property SendWhiteFlag As New List(Of Action(Of String, String, String))
    Public Property LeaderNotify As New List(Of Action(Of String))

    Private TrackLength As String = ""
    Private TrackName As String = ""
    Private _Flag As String = ""
    Private _State As String = ""
    Private _Laps As Integer = 0
    Private _Run As String = ""
    Private _Status As Integer = 0
    Private _Connected As Boolean = False
    ''' <summary>
    ''' Field set by Connect. Run declares a local of the same name, so inside Run only Me.Running
    ''' reaches this field.
    ''' </summary>
    Private Running As Boolean = True

    ''' <summary>
    ''' Maps field 1 of an A message to field 3. J and G messages look values up by their own field.
    ''' </summary>
    Private Competitors As New Dictionary(Of String, String)
    Private _KeepAlive As Boolean = False
    Private OThread As Thread

    Private ThreadRun As Boolean = False
    Private DisplayThreadRun As Boolean = False

    Private ONetworkStream As Sockets.NetworkStream
    ' Network Stream objects used for reading and writing
    Private OtcpClient As New System.Net.Sockets.TcpClient()
    ' The socket used to send/receive messages.
    Private StatusConnections As Integer = 0
    ''' <summary>
    ''' Stored in _Status as Integer: osTryingConnection=0, osConnected=1, osConnectionFailed=2,
    ''' osConnectionDropped=3.
    ''' </summary>
    Public Enum CONNECTIONSTATE
        osTryingConnection
        osConnected
        osConnectionFailed
        osConnectionDropped
    End Enum
    ''' <summary>
    ''' An upper bound of 5000 gives 5001 bytes, and each Read may fill all of them.
    ''' </summary>
    Private bytes(5000) As Byte
    Private data As String = Nothing
    ''' <summary>
    ''' With keep-alive on, Run closes and reopens the socket at the deadline instead of ending the
    ''' thread.
    ''' </summary>
    Public Sub KeepConnectionAlive(KeepAlive As Boolean)
        _KeepAlive = KeepAlive
    End Sub

    Private Sub UpdateStatusState(State As String, Connected As Boolean)
        _State = State
        _Connected = Connected
        OrbitsStatus()
    End Sub
    Private Sub UpdateStatusLaps(Laps As Integer)
        _Laps = Laps
        OrbitsStatus()
    End Sub
    Private Sub UpdateStatusRun(Run As String)
        _Run = Run
        OrbitsStatus()
    End Sub
    ''' <summary>
    ''' Does not broadcast, unlike the other UpdateStatus methods, so callers follow it with
    ''' UpdateStatusState to publish the new status.
    ''' </summary>
    Private Sub UpdateStatusStatus(Status As Integer)
        _Status = Status
    End Sub
    ''' <summary>
    ''' Sends the full current state to every subscriber. Run also calls it when the subscriber
    ''' count changes, so late subscribers get the state.
    ''' </summary>
    Private Sub OrbitsStatus()
        ' State As String, Laps As Integer, Run As String, Status As Integer, Connected As Boolean
        For Each A In ConnectionStateNotify
            A.Invoke(_State, _Laps, _Run, _Status, _Connected)
        Next
    End Sub

    ''' <summary>
    ''' Returns True once a thread is running or the stop request is made, and False only when an
    ''' exception is caught. An unparsable address throws before the Try.
    ''' </summary>
    Public Function Connect(ServerIp As String) As Boolean
        If Not IPAddress.TryParse(ServerIp, _ServerIP) Then Throw New ArgumentException("Server IP is Invalid")
        If ServerIp = "0.0.0.0" Then
            Running = False
        Else
            Running = True
            _DisconnectTimer = Now.AddSeconds(10) 'Disconnect studdenly while running, for testing purposes only
        End If

        Try
            If Running Then

                ' A second Connect while the thread is alive starts no new thread. It only sets
                ' Running and refreshes the deadline.
                If OThread Is Nothing Then
                    ThreadRun = True
                    OThread = New Thread(AddressOf Run)
                    OThread.IsBackground = True
                    OThread.Start()
                Else
                    If Not OThread.IsAlive Then
                        ThreadRun = True
                        OThread = New Thread(AddressOf Run)
                        OThread.IsBackground = True
                        OThread.Start()
                    End If
                End If

            Else
                OtcpClient.Close()
                ONetworkStream = Nothing
                ThreadRun = False
                _Laps = 0
                _Run = "--"
                _Connected = False
                _Status = CONNECTIONSTATE.osConnectionFailed
                UpdateStatusState("Red", False)
            End If
        Catch ex As Exception
            SendError(ex, EventLogEntryType.Error)
            Return False
        End Try

        Return True
    End Function
    '' Called as new thread started
    Private Sub Run()
        ' Local loop flag that shadows the field; Me.Running is the field.
        Dim Running As Boolean = True
        Do While Running
            Try
                If ONetworkStream IsNot Nothing Then
                    'CONNECTED, READY TO PASS DATA
                    If StatusConnections <> ConnectionStateNotify.Count Then 'When connections are updated a new count will be issued
                        OrbitsStatus()
                        StatusConnections = ConnectionStateNotify.Count
                    End If

                    ProcessStream()

                    '' End the loop after few seconds and close the connection for testing purpose
                    If Now > _DisconnectTimer Then
                        ' Keep-alive drops the socket so the next iteration takes the connect
                        ' branch again; otherwise the loop ends and the code after it reports a
                        ' drop.
                        If _KeepAlive Then
                            UpdateStatusState("Red", False)
                            OtcpClient.Close()
                            ONetworkStream = Nothing
                        Else
                            Running = False
                        End If
                    End If
                ElseIf Running Then
                    ''NOT CONNECTED, TRY CONNECTION UNTIL CONNECTION MADE, ONE TIME MECANISM THEN REMAINS IN CONNECTION LOOP
                    UpdateStatusStatus(CONNECTIONSTATE.osTryingConnection)
                    UpdateStatusState("Red", False)
                    ' The port is fixed. A failed attempt returns False after logging, and the
                    ' loop tries again on its next pass.
                    If Orbits_Connect(_ServerIP.ToString(), 50000) Then
                        UpdateStatusStatus(CONNECTIONSTATE.osConnected)
                        UpdateStatusState("Green", True)
                    Else
                        ' Retries stop only when keep-alive is off and the Running field is False.
                        ' Otherwise a refused connection is retried without delay.
                        If Not _KeepAlive And Not Me.Running Then Running = False
                    End If
                End If
            Catch ex As Exception
                SendError(ex, EventLogEntryType.Error)
            End Try

            ' A stop request from Connect resets laps and run name and publishes
            ' osConnectionFailed, then leaves the loop.
            If Me.ThreadRun = False Then ' Signal to end thread
                _Laps = 0
                _Run = "--"
                _Connected = False
                UpdateStatusStatus(CONNECTIONSTATE.osConnectionFailed)
                UpdateStatusState("Red", False)
                OtcpClient.Close()
                ONetworkStream = Nothing
                Me.ThreadRun = False
                Running = False
                Me.Running = False
            End If
        Loop
        ' Reached with ThreadRun still True only when the deadline ended the loop, so the state
        ' published is osConnectionDropped rather than failed.
        If Me.ThreadRun = True Then
            _Laps = 0
            _Run = "--"
            _Connected = False
            UpdateStatusStatus(CONNECTIONSTATE.osConnectionDropped)
            UpdateStatusState("Red", False)
            OtcpClient.Close()
            ONetworkStream = Nothing
            Me.ThreadRun = False
            Running = False
            Me.Running = False
        End If
    End Sub
    ''' <summary>
    ''' Reads one chunk, joins it to the held-back tail and dispatches complete lines. Read timeouts
    ''' and other IOExceptions are logged here. Exceptions from the message handlers reach Run's
    ''' catch, and the rest of that chunk's lines are lost.
    ''' </summary>
    Private Sub ProcessStream()
        Try
            Dim ResultLines() As String = Nothing
            data = Nothing
            ONetworkStream.ReadTimeout = 5000
            Dim bytesRead As Integer = 0
            If ONetworkStream IsNot Nothing Then
                ' Blocks for up to 5 seconds. A timeout raises IOException, which is caught below,
                ' so Run regains control at least that often.
                bytesRead = ONetworkStream.Read(bytes, 0, bytes.Length)
            Else
                Exit Sub
            End If
            If bytesRead > 0 Then
                data = StrIn & System.Text.Encoding.ASCII.GetString(bytes, 0, bytesRead)
                ' Example: StrIn "$B,1" plus chunk ",\"R1\"\r\n$F,3" gives lines "$B,1,\"R1\"" and
                ' "$F,3". The first is dispatched, and "$F,3" waits in StrIn.
                ResultLines = Split(data, vbCrLf)
                ' The text after the last CRLF waits in StrIn for the next chunk, so a line that
                ' spans two reads is dispatched whole.
                StrIn = ResultLines(ResultLines.Length - 1)
                ResultLines(ResultLines.Length - 1) = ""

                ' When the chunk's first line is empty, for example when data begins with CRLF, no
                ' line of the chunk is dispatched.
                If ResultLines(0).Length > 0 Then
                    For Each ReturnLine In ResultLines
                        ' InStr is 1-based, so only lines whose first character is "$" are
                        ' dispatched.
                        If InStr(ReturnLine, "$") = 1 Then
                            MessageManager(ReturnLine)
                            _DisconnectTimer = Now.AddSeconds(10) 'Wait for another stream of messages before disconnect for testing purposes
                        End If
                    Next
                    ResultLines = Nothing
                End If
            Else
                ' A read of 0 bytes means the server closed the connection, so it drops at once.
                _DisconnectTimer = Now
            End If
        Catch ex As System.Threading.ThreadAbortException
            SendError(ex, EventLogEntryType.Error)
        Catch ex As System.IO.IOException
            SendError(ex, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves ONetworkStream set only on success. Exceptions other than SocketException propagate
    ''' to Run's catch.
    ''' </summary>
    Private Function Orbits_Connect(IP As String, Port As Integer) As Boolean
        'This method does not have an internal loop, it is implemented on the run who does
        Try
            StrIn = ""
            OtcpClient = New System.Net.Sockets.TcpClient()
            OtcpClient.Connect(IP, Port)

            ONetworkStream = OtcpClient.GetStream()
            ' Both directions are required. Otherwise the socket is closed and Run retries.
            If Not (ONetworkStream.CanWrite And ONetworkStream.CanRead) Then
                '' Stream contains an error , reset connection
                OtcpClient.Close()
                ONetworkStream = Nothing
                Return False
            End If
        Catch ex As Sockets.SocketException
            'Refused connection, or service not running
            SendError(ex, EventLogEntryType.Error)
            OtcpClient.Close()
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Maps a CONNECTIONSTATE to a fixed console message. Values outside the enum print an empty
    ''' line.
    ''' </summary>
    Private Sub NotifyConnectionState(connectionState As CONNECTIONSTATE)
        Dim msg As String = ""
        Select Case connectionState
            Case CONNECTIONSTATE.osTryingConnection
                msg = "Trying to connect to the server"
            Case CONNECTIONSTATE.osConnected
                msg = "The connection is opened"
            Case CONNECTIONSTATE.osConnectionFailed
                msg = "Failed to connect"
            Case CONNECTIONSTATE.osConnectionDropped
                msg = "The client stopped receiving streaming data"
        End Select
        Console.WriteLine(msg)
    End Sub
    ''' <summary>
    ''' Any message containing "COMP" anywhere is ignored. Otherwise the character after "$" selects
    ''' one handler, and other letters are ignored. The function always returns True.
    ''' </summary>
    Private Function MessageManager(Message As String)
        If Not Message.Contains("COMP") Then
            ' InStr returns the first occurrence, so a result of 2 means that letter is the second
            ' character.
            If InStr(Message, "F") = 2 Then
                FStringMessageManager(Message)
            ElseIf InStr(Message, "H") = 2 Then
                HStringMessageManager(Message)
            ElseIf InStr(Message, "J") = 2 Then
                JStringMessageManager(Message)
            ElseIf InStr(Message, "B") = 2 Then
                BStringMessageManager(Message)
            ElseIf InStr(Message, "E") = 2 Then
                EStringMessageManager(Message)
            ElseIf InStr(Message, "G") = 2 Then
                GStringMessageManager(Message)
            ElseIf InStr(Message, "C") = 2 Then
                CStringMessageManager(Message)
            ElseIf InStr(Message, "A") = 2 Then
                AStringMessageManager(Message)
            ElseIf InStr(Message, "I") = 2 Then
                IStringMessageManager(Message)
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Fields 1 to 6 go to CompetitorsNotify, and the dictionary is then updated.
    ''' </summary>
    Private Sub AStringMessageManager(AMessage As String)
        ' A Message contains competitors information, received at run start or without race class change(NO NEW CLASS RACING INFORMATION PROVIDED)
        ' It is usualy necessary to flip tower antena because info is sent during short time
        'Comp Transponder and Reg # Sent during qualification
        Dim MessageSplit() As String = Split(AMessage, ",")
        For Idx = 0 To MessageSplit.Count - 1
            MessageSplit(Idx) = MessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim CompetitorsPerClass As String = ""
        ' A message with fewer than seven comma fields throws IndexOutOfRangeException here, which
        ' Run logs.
        CompetitorsPerClass = MessageSplit(1) & "," & MessageSplit(2) & "," & MessageSplit(3) & "," & MessageSplit(4) & "," & MessageSplit(5) & "," & MessageSplit(6) & ","

        For Each A In CompetitorsNotify
            A.Invoke(CompetitorsPerClass)
        Next
        ' Field 3 becomes the value and field 1 the key, so a later A message with the same field
        ' 1 overwrites it.
        UpdateCompetitors(MessageSplit(3), MessageSplit(1))
    End Sub
    Private Sub JStringMessageManager(JMessage As String) 'J Message contains Transponder of passing car, used to update Flag Status
        ' Splitting on the quote character puts quoted values at odd indices. For
        ' `$J,"12","1:02.3","5:00.0"` indices 1, 3 and 5 are 12, 1:02.3 and 5:00.0.
        Dim J_Message() As String = Split(JMessage, Chr(34))

        Dim FormatedMessage As String = ""
        For e = 0 To J_Message.Count - 1
            J_Message(e) = J_Message(e).Replace(Chr(34), "")
        Next
        FormatedMessage = J_Message(1) & "," & J_Message(3) & "," & J_Message(5) & ","

        For Each A In PassingNotify
            A.Invoke(FormatedMessage)
        Next

        Dim RegNum As String = ""
        ' White-flag callbacks fire only for a known key with a non-empty value, and they carry
        ' the flag stored by the last F message.
        If Competitors.TryGetValue(J_Message(1), RegNum) Then
            For Each A In SendWhiteFlag
                If RegNum <> "" Then A.Invoke(_Laps, RegNum, _Flag)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Quote-stripped fields 1 to 4 go to QualNotify.
    ''' </summary>
    Private Sub HStringMessageManager(HMessage As String) ' H Message contains qualification results
        Dim HMessageSplit() As String = Split(HMessage, ",")
        For Idx = 0 To HMessageSplit.Count - 1
            HMessageSplit(Idx) = HMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim QualPerClass As String = ""
        QualPerClass = HMessageSplit(1) & "," & HMessageSplit(2) & "," & HMessageSplit(3) & "," & HMessageSplit(4) & ","

        For Each A In QualNotify
            A.Invoke(QualPerClass)
        Next
    End Sub
    ''' <summary>
    ''' Fields 1 to 4 go to RaceNotify. A first field of "1" also reports the dictionary value for
    ''' field 2 as leader.
    ''' </summary>
    Private Sub GStringMessageManager(GMessage As String)
        Dim GMessageSplit() As String = Split(GMessage, ",")
        For Idx = 0 To GMessageSplit.Count - 1
            GMessageSplit(Idx) = GMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim RacePerClass As String = ""
        RacePerClass = GMessageSplit(1) & "," & GMessageSplit(2) & "," & GMessageSplit(3) & "," & GMessageSplit(4) & ","

        For Each A In RaceNotify
            A.Invoke(RacePerClass)
        Next

        ' An unknown key or an empty value sends no LeaderNotify.
        If GMessageSplit(1) = "1" Then 'In Progress Race Leader information
            Dim Leader As String = ""
            If Competitors.TryGetValue(GMessageSplit(2), Leader) Then
                If Leader = "" Then Exit Sub
                For Each A In LeaderNotify
                    A.Invoke(Leader)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fields 1 and 2 go to ClassNotify.
    ''' </summary>
    Private Sub CStringMessageManager(CMessage As String)
        Dim CMessageSplit() As String = Split(CMessage, ",")
        For Idx = 0 To CMessageSplit.Count - 1
            CMessageSplit(Idx) = CMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim ClassP As String = ""
        ClassP = CMessageSplit(1) & "," & CMessageSplit(2) & ","

        For Each A In ClassNotify
            A.Invoke(ClassP)
        Next
    End Sub
    Private Sub IStringMessageManager(IMessage As String)
        Dim IMessageSplit() As String = Split(IMessage, ",")
        For Idx = 0 To IMessageSplit.Count - 1
            IMessageSplit(Idx) = IMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim IntP As String = ""
        IntP = IMessageSplit(1) & "," & IMessageSplit(2) & ","

        For Each A In IntNotify
            A.Invoke(IntP)
        Next
        'Incomplete Track Setup
        TrackName = ""
        ' Clearing both track values means SettingsNotify stays silent until new TRACKNAME and
        ' TRACKLENGTH E messages have both arrived.
        TrackLength = ""
    End Sub
    ''' <summary>
    ''' A changed field 2 is stored as the run name and broadcast to status subscribers before
    ''' RunNameNotify gets fields 1 and 2.
    ''' </summary>
    Private Sub BStringMessageManager(BMessage As String)
        Dim BMessageSplit() As String = Split(BMessage, ",")
        For Idx = 0 To BMessageSplit.Count - 1
            BMessageSplit(Idx) = BMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim RunName As String = ""
        If _Run <> BMessageSplit(2) Then UpdateStatusRun(BMessageSplit(2))
        RunName = BMessageSplit(1) & "," & BMessageSplit(2) & ","

        For Each A In RunNameNotify
            A.Invoke(RunName)
        Next
    End Sub

    ''' <summary>
    ''' Quoted parts sit at odd indices: index 1 is the setting name and index 3 its value. Names
    ''' other than the two tracked ones are ignored.
    ''' </summary>
    Private Sub EStringMessageManager(EMessage As String)
        Dim MessageParts() As String = Split(EMessage, Chr(34))

        If MessageParts(1) = "TRACKNAME" Then
            TrackName = MessageParts(3)

        ElseIf MessageParts(1) = "TRACKLENGTH" Then
            TrackLength = MessageParts(3)
        End If
        ' Once both values are known, every further E message re-sends them, including one for an
        ' unrelated setting.
        If TrackName <> "" And TrackLength <> "" Then
            For Each A In SettingsNotify
                A.Invoke(TrackName & "," & TrackLength & ",")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Updates the lap count and the current flag, then sends fields 1 to 5 to FNotify.
    ''' </summary>
    Private Sub FStringMessageManager(FMessage As String)
        Dim FMessageSplit() As String = Split(FMessage, ",")
        For Idx = 0 To FMessageSplit.Count - 1
            FMessageSplit(Idx) = FMessageSplit(Idx).Replace(Chr(34), "")
        Next

        Dim MessageReformated As String = ""

        Dim Laps As Integer = _Laps
        ' A non-numeric field 1 leaves the lap count unchanged. A changed count is broadcast to
        ' status subscribers.
        If Integer.TryParse(FMessageSplit(1), Laps) Then
            If _Laps <> Laps Then
                UpdateStatusLaps(Laps)
            End If
        End If

        ' Kept for JStringMessageManager, which sends it with each white-flag callback.
        _Flag = FMessageSplit(5)

        MessageReformated = FMessageSplit(1) & "," & FMessageSplit(2) & "," & FMessageSplit(3) & "," & FMessageSplit(4) & "," & FMessageSplit(5) & ","

        For Each A In FNotify
            A.Invoke(MessageReformated)
        Next
    End Sub
    ''' <summary>
    ''' Adds the key or overwrites its value, so duplicate keys keep the latest value.
    ''' </summary>
    Private Sub UpdateCompetitors(Transponder As String, RegNumber As String)
        Dim Result As String = ""
        If Competitors.TryGetValue(RegNumber, Result) Then
            Competitors(RegNumber) = Transponder
        Else
            Competitors.Add(RegNumber, Transponder)
        End If
    End Sub
    ''' <summary>
    ''' Every registered handler receives the exception and its severity in registration order, on
    ''' the calling thread.
    ''' </summary>
    Private Sub SendError(Ex As Exception, State As EventLogEntryType)
        For Each A In LogErrors
            A.Invoke(Ex, State)
        Next
    End Sub
End Class
