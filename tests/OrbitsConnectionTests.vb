Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports FenteTia

' OrbitsConnection always dials port 50000, so every test using it runs in this collection.
<Collection("Orbits feed on 127.0.0.1:50000")>
Public Class OrbitsConnectionTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test in the class.
    ''' </summary>
    Public Sub New()
        Application.DoEvents() ' opens the display first, as X2ConnectionTests does
    End Sub

    ''' <summary>
    ''' Polls every 50 ms until the condition holds or the deadline passes. The final evaluation is
    ''' returned, so a condition that turns true right at the deadline still counts.
    ''' </summary>
    Private Shared Function WaitFor(Condition As Func(Of Boolean), Seconds As Integer) As Boolean
        Dim Deadline As Date = Now.AddSeconds(Seconds)
        Do Until Condition() OrElse Now > Deadline
            Thread.Sleep(50)
        Loop
        Return Condition()
    End Function

    ''' <summary>
    ''' The accept is asynchronous, so a connection that never arrives fails the assertion after the
    ''' given seconds instead of blocking forever.
    ''' </summary>
    Private Shared Function Accept(Listener As TcpListener, Seconds As Integer) As TcpClient
        Dim Pending = Listener.AcceptTcpClientAsync()
        Assert.True(Pending.Wait(Seconds * 1000), "OrbitsConnection did not connect to the feed")
        Return Pending.Result
    End Function

    ''' <summary>
    ''' Each state change is recorded as "State|Laps|Run|Status|Connected", the form the assertions
    ''' compare against.
    ''' </summary>
    Private Shared Sub WatchStates(Orbits As OrbitsConnection, States As ConcurrentQueue(Of String))
        Orbits.ConnectionStateNotify.Add(Sub(State, Laps, Run, Status, Connected) States.Enqueue(String.Join("|", State, Laps, Run, Status, Connected)))
    End Sub

    <Fact>
    Public Sub FeedLinesReachTheirNotifiesAndStopEndsTheConnection()
        ' The listener must be bound to port 50000 before Connect, since that is the port the
        ' connection dials.
        Dim Listener As New TcpListener(IPAddress.Loopback, 50000)
        Listener.Start()
        Dim Orbits As New OrbitsConnection
        Dim Got As New ConcurrentQueue(Of String)
        Dim States As New ConcurrentQueue(Of String)
        ' Each notify adds its own prefix to one shared queue, so a single ordered comparison
        ' checks both the routing and the order of delivery.
        Orbits.FNotify.Add(Sub(s) Got.Enqueue("F:" & s))
        Orbits.CompetitorsNotify.Add(Sub(s) Got.Enqueue("A:" & s))
        Orbits.RaceNotify.Add(Sub(s) Got.Enqueue("G:" & s))
        Orbits.LeaderNotify.Add(Sub(s) Got.Enqueue("Leader:" & s))
        Orbits.SendWhiteFlag.Add(Sub(Laps, Trans, Flag) Got.Enqueue("White:" & Laps & "," & Trans & "," & Flag))
        Orbits.RunNameNotify.Add(Sub(s) Got.Enqueue("B:" & s))
        Orbits.SettingsNotify.Add(Sub(s) Got.Enqueue("E:" & s))
        Orbits.ClassNotify.Add(Sub(s) Got.Enqueue("C:" & s))
        Orbits.QualNotify.Add(Sub(s) Got.Enqueue("H:" & s))
        Orbits.IntNotify.Add(Sub(s) Got.Enqueue("I:" & s))
        Orbits.PassingNotify.Add(Sub(s) Got.Enqueue("J:" & s))
        WatchStates(Orbits, States)
        Try
            ' Connect is expected to return True before the listener accepts. The accept below
            ' then completes the connection.
            Assert.True(Orbits.Connect("127.0.0.1"))
            Using Client = Accept(Listener, 5)
                ' The lines are joined with CRLF and a final CRLF is added, so the last ($J) line
                ' is complete too.
                Dim Feed As String = String.Join(vbCrLf,
                    "$I,""16:36:08.000"",""12 jan 01""",
                    "$B,5,""Friday free practice""",
                    "$C,5,""Formula 300""",
                    "$A,""1234BE"",""12X"",52474,""John"",""Johnson"",""USA"",5",
                    "$E,""TRACKNAME"",""Indianapolis Motor Speedway""",
                    "$E,""TRACKLENGTH"",""2.500""",
                    "$F,14,""00:12:45"",""13:34:23"",""00:09:47"",""Green """,
                    "$G,1,""1234BE"",14,""01:12:47.872""",
                    "$H,2,""1234BE"",3,""00:02:17.872""",
                    "$J,""1234BE"",""00:02:03.826"",""01:42:17.672""") & vbCrLf
                ' Sent in two reads that split the $A line.
                Dim Bytes As Byte() = Encoding.ASCII.GetBytes(Feed)
                ' The split falls inside the $A line. With a 300 ms pause between the writes, the
                ' two halves arrive as separate reads, and the connection must hold the partial
                ' line until its CRLF arrives.
                Dim Split As Integer = Feed.IndexOf("52474")
                Client.GetStream().Write(Bytes, 0, Split)
                Thread.Sleep(300)
                Client.GetStream().Write(Bytes, Split, Bytes.Length - Split)
                ' Expected: quotes and the leading "$X," are removed and each payload ends with a
                ' comma. The $A payload drops its last field. The two $E lines merge into one
                ' value-only notify. $G at position 1 raises Leader with 52474, the number from $A
                ' for 1234BE. White comes last, with the laps and flag from $F.
                Dim Expected As String() = {
                    "I:16:36:08.000,12 jan 01,",
                    "B:5,Friday free practice,",
                    "C:5,Formula 300,",
                    "A:1234BE,12X,52474,John,Johnson,USA,",
                    "E:Indianapolis Motor Speedway,2.500,",
                    "F:14,00:12:45,13:34:23,00:09:47,Green ,",
                    "G:1,1234BE,14,01:12:47.872,",
                    "Leader:52474",
                    "H:2,1234BE,3,00:02:17.872,",
                    "J:1234BE,00:02:03.826,01:42:17.672,",
                    "White:14,52474,Green "}
                ' The test waits for the full count before comparing, because the lines are
                ' delivered on the connection's own thread.
                Assert.True(WaitFor(Function() Got.Count >= Expected.Length, 5))
                Assert.Equal(Expected, Got.ToArray())
                Assert.True(Orbits.IsConnected())
                ' The state combines the flag and laps from $F, the run name from $B, status 1 and
                ' connected.
                Assert.Contains("Green|14|Friday free practice|1|True", States)

                Orbits.Connect("0.0.0.0")
                Assert.False(Orbits.IsConnected())
                Assert.Equal("Red|0|--|2|False", States.Last())
            End Using
        Finally
            ' Disconnecting again in Finally keeps the connection from dialing port 50000 while
            ' the next test in the collection runs.
            Orbits.Connect("0.0.0.0")
            Listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub SilentFeedDropsAfterTenSecondsAndKeepAliveReconnects()
        Dim Listener As New TcpListener(IPAddress.Loopback, 50000)
        Listener.Start()
        Dim Orbits As New OrbitsConnection
        Dim States As New ConcurrentQueue(Of String)
        WatchStates(Orbits, States)
        ' Keep-alive is set before Connect, so a dropped feed is expected to be dialed again.
        Orbits.KeepConnectionAlive(True)
        Try
            Orbits.Connect("127.0.0.1")
            Using First = Accept(Listener, 5)
                Assert.True(WaitFor(Function() Orbits.IsConnected(), 5))
                ' Nothing is sent: ten seconds on the connection is dropped and made again.
                Using Second = Accept(Listener, 20)
                    ' At the drop, the run name is empty and the status is 1, unlike the "--" and
                    ' 2 seen after a deliberate disconnect.
                    Assert.Contains("Red|0||1|False", States)
                    Assert.True(WaitFor(Function() Orbits.IsConnected(), 5))
                End Using
            End Using
        Finally
            Orbits.Connect("0.0.0.0")
            Listener.Stop()
        End Try
    End Sub

End Class
