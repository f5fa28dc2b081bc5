Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading.Tasks
Imports MelroRia

Public Class MelroRiaTests
    ''' <summary>
    ''' Creates a folder with a GUID in its name under the system temp path. Each caller deletes it
    ''' in a Finally block, so a failed assertion still cleans up.
    ''' </summary>
    Private Shared Function NewTempDir() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "melroria_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub KillProcessEndsAProcessByName()
        ' The process name is "mr" plus the first 10 hex characters of a GUID, 12 characters in
        ' all. Because the name is unique, KillProcess, which works by name, can only reach the
        ' copy started here.
        Dim dir As String = NewTempDir()
        Dim name As String = "mr" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Dim exe As String = Path.Combine(dir, name)
        ' A copy of /bin/sleep runs under the copy's file name, which gives the test a harmless
        ' process with a name it controls.
        File.Copy("/bin/sleep", exe)
        ' The copied file needs execute permission before it can start. The test waits up to 5
        ' seconds for chmod to finish.
        Process.Start("chmod", "+x " & exe).WaitForExit(5000)
        ' The argument 30 keeps the process alive well past the 5-second wait below, so only
        ' KillProcess can make that wait succeed.
        Dim p As Process = Process.Start(exe, "30")
        Try
            ' KillProcess looks the process up by name. If it were called before the process
            ' appears in the process list, it would find nothing, so the test waits for the
            ' listing first.
            Assert.True(FormDriver.WaitFor(Function() Process.GetProcessesByName(name).Length > 0))
            KillProcess(name)
            Assert.True(p.WaitForExit(5000))
        Finally
            ' If KillProcess failed, the process is killed here so it does not outlive the test.
            ' The folder is then deleted with its copied binary.
            If Not p.HasExited Then p.Kill()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ResizerRescalesChildBoundsAndFont()
        ' The parent starts at 200x100 and is later set to 400x200, so both axes scale by a factor
        ' of 2.
        Dim parent As New Panel With {.Name = "parent", .Size = New Size(200, 100)}
        Dim child As New Panel With {.Name = "child", .Bounds = New Rectangle(50, 25, 100, 50), .Font = New Font(FontFamily.GenericSansSerif, 10)}
        Dim grandChild As New Label With {.Name = "grandChild", .Bounds = New Rectangle(10, 10, 50, 20)}
        child.Controls.Add(grandChild)
        parent.Controls.Add(child)
        Dim r As New CommonUses.Resizer()
        ' FindAllControls is called while the parent is still 200x100, before the resize.
        ' ResizeAllControls is expected to scale from the sizes seen at that point.
        r.FindAllControls(parent)
        parent.Size = New Size(400, 200)
        r.ResizeAllControls(parent)
        ' Worked example: the child's bounds (50,25,100,50) doubled give (100,50,200,100). Its
        ' font of 10 points is expected to become 20, checked to 2 decimal places.
        Assert.Equal(New Rectangle(100, 50, 200, 100), child.Bounds)
        Assert.Equal(20.0, child.Font.Size, 2)
        ' The grandchild is nested one level deeper and is expected to scale by the same ratio:
        ' (10,10,50,20) becomes (20,20,100,40).
        Assert.Equal(New Rectangle(20, 20, 100, 40), grandChild.Bounds)
    End Sub

    <Fact>
    Public Sub ReturnDigitsAndFunctionNumberToBool()
        ' Only the digits are kept, in order, so "AB-1x23" gives "123". Nothing gives an empty
        ' string rather than an exception.
        Assert.Equal("123", ReturnDigits("AB-1x23"))
        Assert.Equal("", ReturnDigits(Nothing))
        ' The input sets bits 0, 2, 15 and 16. The expected array has 17 entries and is True only
        ' at indexes 0, 2 and 15.
        Dim bits As Boolean() = FunctionNumberToBool(1 + 4 + 32768 + 65536)
        Assert.Equal(17, bits.Length)
        For i As Integer = 0 To 16
            Assert.Equal(i = 0 Or i = 2 Or i = 15, bits(i))
        Next
    End Sub

    ' A minimal SMTP sink: answers one client, offers AUTH LOGIN, and returns every line it received.
    Private Shared Function RunSmtpSink(listener As TcpListener) As Task(Of String)
        ' The sink runs on a pool thread so it can block in AcceptTcpClient while the test thread
        ' drives the client. The listener must already be started when this is called.
        Return Task.Run(Function()
                            Dim log As New StringBuilder
                            Using client As TcpClient = listener.AcceptTcpClient(), s As NetworkStream = client.GetStream()
                                ' With a read timeout, a client that stops talking makes ReadLine
                                ' throw and ends the task, instead of hanging the test.
                                s.ReadTimeout = 5000
                                Dim rd As New StreamReader(s, Encoding.ASCII)
                                ' AutoFlush sends each reply line as soon as it is written. CRLF
                                ' line endings are what SMTP clients expect.
                                Dim wr As New StreamWriter(s, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                                ' SMTP clients wait for this greeting before they send EHLO.
                                wr.WriteLine("220 sink")
                                ' inData is set between DATA and the lone "." that ends the body;
                                ' body lines are logged but not answered. authLeft counts the AUTH
                                ' LOGIN replies still expected from the client.
                                Dim inData As Boolean = False, authLeft As Integer = 0
                                Do
                                    Dim line As String = rd.ReadLine()
                                    If line Is Nothing Then Exit Do
                                    log.AppendLine(line)
                                    If inData Then
                                        ' Only a line holding just "." ends the body, and only
                                        ' then is the message acknowledged.
                                        If line = "." Then inData = False : wr.WriteLine("250 queued")
                                    ElseIf authLeft > 0 Then
                                        authLeft -= 1
                                        ' Each credential line lowers the count. While more are
                                        ' expected, another 334 challenge goes out; after the last
                                        ' one, 235 completes authentication.
                                        wr.WriteLine(If(authLeft > 0, "334 UGFzc3dvcmQ6", "235 ok"))
                                    ElseIf line.StartsWith("EHLO") Then
                                        ' A "250-" line continues a multi-line reply and a "250 "
                                        ' line ends it. The final line advertises AUTH LOGIN,
                                        ' which prompts the client to authenticate.
                                        wr.WriteLine("250-sink") : wr.WriteLine("250 AUTH LOGIN")
                                    ElseIf line.StartsWith("AUTH LOGIN") Then
                                        ' "AUTH LOGIN" is exactly 10 characters. A longer line
                                        ' carries the first credential inline, so only 1 reply is
                                        ' still to come; otherwise 2 are.
                                        authLeft = If(line.Length > 10, 1, 2)
                                        wr.WriteLine(If(authLeft > 1, "334 VXNlcm5hbWU6", "334 UGFzc3dvcmQ6"))
                                    ElseIf line = "DATA" Then
                                        inData = True : wr.WriteLine("354 go")
                                    ElseIf line = "QUIT" Then
                                        ' QUIT leaves the loop, and the Using block then closes
                                        ' the stream and the client.
                                        wr.WriteLine("221 bye") : Exit Do
                                    Else
                                        ' Every other command, such as MAIL FROM or RCPT TO, gets
                                        ' a plain 250 so the client carries on.
                                        wr.WriteLine("250 ok")
                                    End If
                                Loop
                            End Using
                            ' The log holds every received line, including credentials and body
                            ' lines, for the test to search.
                            Return log.ToString()
                        End Function)
    End Function

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SendEmailDeliversToLocalSink(storeEncrypted As Boolean)
        ' Port 0 lets the system choose a free port. The chosen port is read back from
        ' LocalEndpoint once the listener has started.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Try
            ' The sink is started before the connector dials, so an accept is already pending when
            ' the client connects.
            Dim sink As Task(Of String) = RunSmtpSink(listener)
            Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            ' The theory runs once with the stored password encrypted and once in plain text. Both
            ' runs must deliver the same credential to the sink.
            Dim stored As String = If(storeEncrypted, Encryption.Encrypt("pit-pass"), "pit-pass")
            Dim mail As New EmailConnector("race@example.com", "racer", stored, port, "127.0.0.1", False, False)
            Assert.Equal("Sent", mail.SendEmail("crew@example.com", "Flag report", "Yellow in zone 2"))
            ' The sink task ends only after QUIT, so waiting here guarantees the full conversation
            ' is in Result before it is searched.
            Assert.True(sink.Wait(5000))
            ' AUTH LOGIN sends credentials base64-encoded, so the plain password can only appear
            ' in the log in that form.
            Assert.Contains(Convert.ToBase64String(Encoding.UTF8.GetBytes("pit-pass")), sink.Result)
            Assert.Contains("RCPT TO:<crew@example.com>", sink.Result)
            Assert.Contains("Subject: Flag report", sink.Result)
            Assert.Contains("Yellow in zone 2", sink.Result)
        Finally
            ' Stopping in Finally releases the port even if the sink never accepted a client.
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub EncryptionRoundTripsAndWrongAlterationThrows()
        ' The text includes a non-ASCII dash, so the round trip also covers characters outside
        ' ASCII.
        Dim text As String = "Safety car in – lap 12, sector 3"
        ' The one-argument Encrypt and Decrypt form a pair. The ciphertext must differ from the
        ' text and decrypt back to it exactly.
        Dim plainKey As String = Encryption.Encrypt(text)
        Assert.NotEqual(text, plainKey)
        Assert.Equal(text, Encryption.Decrypt(plainKey))
        ' The text is encrypted with "AB-CD" and decrypted with "ABCD", so the hyphen is expected
        ' not to count as part of the alteration.
        Dim altered As String = Encryption.Encrypt(text, "AB-CD")
        Assert.Equal(text, Encryption.Decrypt(altered, "ABCD"))
        ' A different alteration must make Decrypt throw rather than return altered text.
        ' ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() Encryption.Decrypt(altered, "WXYZ"))
    End Sub

    <Fact>
    Public Sub DisplayCentresTheForm()
        ' Manual start position keeps the Location set here until Display_CenterForm moves the
        ' form.
        Using frm As New Form With {.StartPosition = FormStartPosition.Manual, .Size = New Size(300, 200), .Location = New Point(0, 0)}
            ' The working area is read from the screen holding the form's starting point, before
            ' centring.
            Dim area As Rectangle = Screen.FromPoint(frm.Location).WorkingArea
            Display_CenterForm(frm)
            ' Worked example: on a 1920x1040 working area at (0,0), the form goes to
            ' ((1920-300)\2, (1040-200)\2), which is (810,420). Integer division drops any odd
            ' pixel.
            Assert.Equal(New Point(area.Left + (area.Width - 300) \ 2, area.Top + (area.Height - 200) \ 2), frm.Location)
        End Using
    End Sub

    <Fact>
    Public Sub FileSystemSavesAppendsAndLoadsLines()
        Dim dir As String = NewTempDir()
        Try
            Dim f As String = Path.Combine(dir, "laps.txt")
            ' Without the third argument SaveArrayToFile overwrites; with True it appends. Trace:
            ' "a","b" are written, "c" is appended to give a,b,c, then "d" replaces everything.
            Assert.True(SaveArrayToFile(New List(Of String) From {"a", "b"}, f))
            Assert.True(SaveArrayToFile(New List(Of String) From {"c"}, f, True))
            Assert.Equal({"a", "b", "c"}, LoadArrayFromFile(f))
            Assert.True(SaveArrayToFile(New List(Of String) From {"d"}, f))
            Assert.Equal({"d"}, LoadArrayFromFile(f))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub FileSystemListsAndRenamesFolder()
        Dim dir As String = NewTempDir()
        Try
            File.WriteAllText(Path.Combine(dir, "one.txt"), "")
            File.WriteAllText(Path.Combine(dir, "two.csv"), "")
            ' With True the names keep their extensions. Splitting on CRLF yields one empty entry,
            ' so the returned string has a separator with nothing on one side of it.
            Dim asString As String() = FileSystem_GetFileListAsString(dir, True).Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal({"", "one.txt", "two.csv"}, asString.OrderBy(Function(x) x))
            ' By default names come back without extensions. With True and ".txt", only the
            ' matching file is listed, with its extension.
            Assert.Equal({"one", "two"}, FileSystem_GetFileListAsArray(dir).OrderBy(Function(x) x))
            Assert.Equal({"one.txt"}, FileSystem_GetFileListAsArray(dir, True, ".txt"))
            ' The prefix goes before the name and the suffix before the extension, so one.txt
            ' becomes x_one_1.txt.
            Assert.True(FileSystem_RenameFilesInFolder(dir, "x_", "_1"))
            Assert.Equal({"x_one_1.txt", "x_two_1.csv"}, Directory.GetFiles(dir).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(x) x))
            ' With empty prefix and suffix and False, only the extensions are dropped: x_one_1.txt
            ' becomes x_one_1.
            Assert.True(FileSystem_RenameFilesInFolder(dir, "", "", False))
            Assert.Equal({"x_one_1", "x_two_1"}, Directory.GetFiles(dir).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(x) x))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub CheckDirectoryCreatesOrReports()
        ' The folder is not created here, unlike NewTempDir, because the test checks that
        ' CheckDirectory creates it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "melroria_" & Guid.NewGuid().ToString("N"))
        Try
            ' With False, CheckDirectory only reports: it returns False and creates nothing. The
            ' default call creates the folder and returns True, after which the report-only call
            ' also returns True.
            Assert.False(CheckDirectory(dir, False))
            Assert.False(Directory.Exists(dir))
            Assert.True(CheckDirectory(dir))
            Assert.True(Directory.Exists(dir))
            Assert.True(CheckDirectory(dir, False))
        Finally
            ' The guard is needed because the folder exists only if the creating call ran.
            If Directory.Exists(dir) Then Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub RacerCirclesDrawMarkers()
        ' With empty text, the centre pixel (50,50) takes the first colour and the point 20 pixels
        ' left of centre takes the second. The corner (2,2) stays fully transparent.
        Dim updated As Bitmap = UpdateRacerCircle(Color.Blue, "", Color.Yellow)
        Assert.Equal(Color.Blue.ToArgb(), updated.GetPixel(50, 50).ToArgb())
        Assert.Equal(Color.Yellow.ToArgb(), updated.GetPixel(30, 50).ToArgb())
        Assert.Equal(0, updated.GetPixel(2, 2).A)
        ' The state is passed as a string: "True" fills the centre green and "False" fills it red.
        Dim created As Bitmap = CreateRacerCircle("True", "")
        Assert.Equal(Color.Green.ToArgb(), created.GetPixel(50, 50).ToArgb())
        ' Only opacity is checked at (30,50) here, not its colour.
        Assert.Equal(255, created.GetPixel(30, 50).A)
        Assert.Equal(0, created.GetPixel(2, 2).A)
        Assert.Equal(Color.Red.ToArgb(), CreateRacerCircle("False", "").GetPixel(50, 50).ToArgb())
        Dim white As New Bitmap(40, 40)
        Graphics.FromImage(white).Clear(Color.White)
        ' The overload that takes an image and a label is expected to return 80x80, whatever the
        ' size of the source.
        Dim classMarker As Bitmap = CreateRacerCircle(white, "A7")
        Assert.Equal(New Size(80, 80), classMarker.Size)
        ' All 6400 pixels (80x80) are scanned, with index i mapped to (i Mod 80, i \ 80). One
        ' pixel with red below 128 is enough to show something darker than the white source was
        ' drawn.
        Assert.Contains(Enumerable.Range(0, 6400), Function(i) classMarker.GetPixel(i Mod 80, i \ 80).R < 128)
    End Sub

    <Fact>
    Public Sub MyIPv4IsAnIPv4AddressOfThisMachine()
        ' The result must be IPv4, and either loopback or one of the addresses DNS lists for this
        ' host.
        Dim Address As IPAddress = PRIRIMEXNetwork.Network_MyIPv4()
        Assert.Equal(AddressFamily.InterNetwork, Address.AddressFamily)
        Assert.True(IPAddress.IsLoopback(Address) OrElse Dns.GetHostAddresses(Dns.GetHostName()).Contains(Address))
    End Sub
End Class
