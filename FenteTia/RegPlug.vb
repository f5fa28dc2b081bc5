Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class RegPlug

    'Create Struct
    Public Structure RegistrationKey
        ''' <summary>
        ''' One licence record; every field except EnabledOptions and Features holds the decrypted
        ''' text of one licence-file line or one '*'-separated field of a server reply, in the order
        ''' Username through DisplayName.
        ''' </summary>
        Public Username As String
        Public SoftwareName As String
        Public PCKey As String
        Public Keycode As String
        Public Expiry As String
        Public DaysTill As String
        Public Licenced As String
        Public DisplayName As String
        ''' <summary>
        ''' Sixteen flags derived from Features once the key code validates; records built from a
        ''' server reply leave it Nothing.
        ''' </summary>
        Public EnabledOptions() As Boolean
        Public Features As Long
    End Structure

    '*******************************************
    '******* Global Variables
    '*******************************************
    Dim _Key As String = ""
    ''' <summary>
    ''' Stream of the current server connection; ServerRun treats a non-Nothing value as connected
    ''' and ready to exchange, and clears it after processing.
    ''' </summary>
    Dim _ServerNetworkStream As NetworkStream
    Dim _ServerConnected As Boolean = False
    ''' <summary>
    ''' Replaced with a fresh TcpClient on each connection attempt, so a client closed by an earlier
    ''' attempt is not reused.
    ''' </summary>
    Dim _ServertcpClient As New TcpClient
    ''' <summary>
    ''' Server_Connect tries these in order 1, 2, 3, and the first one giving a readable and
    ''' writable stream is used.
    ''' </summary>
    Dim _ServerAddress1 As String = "activation1.licensing.example"
    Dim _ServerAddress2 As String = "activation2.licensing.example"
    Dim _ServerAddress3 As String = "activation3.licensing.example"
    ''' <summary>
    ''' Held as text but converted implicitly to the Integer port when passed to Server_Connect.
    ''' </summary>
    Dim _ServerPort As String = 8000
    ''' <summary>
    ''' _LoadedRegKey is the licence validated from disk, _RecievedRegKey the one last returned by
    ''' the server, and _ReadRegKey a licence inspected with a caller-supplied key; the date and
    ''' name accessors read only _LoadedRegKey.
    ''' </summary>
    Public _LoadedRegKey, _RecievedRegKey, _ReadRegKey As RegistrationKey
    Public _FileLocation As String
    ''' <summary>
    ''' Full path of this machine's licence file; the constructor builds it from the hardware key,
    ''' so the file name differs per machine.
    ''' </summary>
    Dim _LicenceLocation As String
    Public _SoftwareName As String
    Dim _Username As String
    ''' <summary>
    ''' Stays empty until GetLicence sets it, and it decides whether ServerProcessStream sends query
    ''' type 1 or type 2.
    ''' </summary>
    Dim _Password As String
    Public _DisplayName As String
    ''' <summary>
    ''' Compared with Date.UtcNow during licence checks; a clock earlier than this value makes a
    ''' licence count as expired.
    ''' </summary>
    Public LastStart As DateTime
    ''' <summary>
    ''' This class never assigns it; callers set it before calling methods whose error paths log
    ''' through it.
    ''' </summary>
    Public ErrorLog As LogWriter
    Private ServerThread As New Threading.Thread(Sub() ServerRun())

    'Public Functions
    Public Function IsTemporaryLicence() As Boolean
        ' See if the licence is temporary
        Return If(_LoadedRegKey.Licenced <> _LoadedRegKey.Expiry, True, False)
    End Function

    ''' <summary>
    ''' A licence is temporary when its Licenced and Expiry texts differ; the expiry text is parsed
    ''' day-before-month with the en-AU culture and shown in the current culture's short date
    ''' format.
    ''' </summary>
    Public Function GetExpiry() As String
        ' Return licence expiry date. If not a temp licence, return "Fully licenced"
        Return If(_LoadedRegKey.Licenced <> _LoadedRegKey.Expiry, "Licence will expire on: " & Date.Parse(_LoadedRegKey.Expiry, New System.Globalization.CultureInfo("en-AU")).ToShortDateString.ToString, "Fully Licenced.")
    End Function

    ''' <summary>
    ''' Same temporary test as GetExpiry, but it returns the bare date for callers that add their
    ''' own wording.
    ''' </summary>
    Public Function ExpiryDate() As String
        ' Returns expiry date. If not a temp licence, return "Fully licenced"
        Return If(_LoadedRegKey.Licenced <> _LoadedRegKey.Expiry, Date.Parse(_LoadedRegKey.Expiry, New System.Globalization.CultureInfo("en-AU")).ToShortDateString.ToString, "Fully Licenced.")
    End Function

    Public Function DisplayName() As String
        Return _LoadedRegKey.DisplayName
    End Function

    ''' <summary>
    ''' Throws if no licence is loaded or its Licenced text is not a valid en-AU date, because
    ''' nothing catches the parse here.
    ''' </summary>
    Public Function LicencedDate() As String
        ' Returns posession date
        Return Date.Parse(_LoadedRegKey.Licenced, New System.Globalization.CultureInfo("en-AU")).ToShortDateString.ToString
    End Function

    ''' <summary>
    ''' Decrypts the eight lines of a licence file with the hardware key, then checks dates, machine
    ''' binding and key code in that order; only full success loads the record, and every failure
    ''' path returns False with exceptions logged rather than thrown.
    ''' </summary>
    Private Function LoadLicenceFile(Location As String) As Boolean
        Try
            ''--- See if file exists
            If Not My.Computer.FileSystem.FileExists(Location) Then
                ErrorLog.WriteInfomationOnly("No licence File Exists", 999)
                Return False
            End If

            ''--- Read data from file
            Dim strMyLine() As String = File.ReadAllLines(Location)  'Load the file to a string.

            '--- Create structure of all key items
            Dim regPlugData As New RegistrationKey
            ' The line order is fixed: 0 Username, 1 PCKey, 2 SoftwareName, 3 Keycode, 4 Expiry, 5
            ' DaysTill, 6 Licenced, 7 DisplayName; a file with fewer than eight lines throws here
            ' and ends in the outer handler with code 1001.
            regPlugData.Username = Encryption.Decrypt(strMyLine(0), _Key)
            regPlugData.PCKey = Encryption.Decrypt(strMyLine(1), _Key)
            regPlugData.SoftwareName = Encryption.Decrypt(strMyLine(2), _Key)
            regPlugData.Keycode = Encryption.Decrypt(strMyLine(3), _Key)
            regPlugData.Expiry = Encryption.Decrypt(strMyLine(4), _Key)
            regPlugData.DaysTill = Encryption.Decrypt(strMyLine(5), _Key)
            regPlugData.Licenced = Encryption.Decrypt(strMyLine(6), _Key)
            regPlugData.DisplayName = Encryption.Decrypt(strMyLine(7), _Key)

            '''''--- Do Basic time validation
            Dim currentdate As Date = Date.Parse(Date.UtcNow, New Globalization.CultureInfo("en-AU"))
            Dim actualdate As DateTime = Date.UtcNow
            Dim expirydate As Date = Date.Parse(regPlugData.Expiry, New Globalization.CultureInfo("en-AU"))
            Dim licencedate As Date = Date.Parse(regPlugData.Licenced, New Globalization.CultureInfo("en-AU"))
            Dim dtilllic As String = regPlugData.DaysTill
            ' A record whose Expiry equals its Licenced date and whose DaysTill is "0" is a full
            ' licence, and it skips every date test, including the clock check against LastStart.
            If Not (expirydate = licencedate And dtilllic = "0") Then
                ' Any one condition rejects the licence: past Expiry, more than DaysTill days
                ' after the licence date, before the licence date, or the clock behind LastStart;
                ' for example, a licence dated day D with DaysTill "30" is rejected once the date
                ' passes D plus 30, even when Expiry is later.
                If currentdate > expirydate Or currentdate > licencedate.AddDays(regPlugData.DaysTill) Or currentdate < licencedate Or actualdate < LastStart Then
                    MsgBox("Licence has expired.", MsgBoxStyle.Exclamation, "Licence Expired")
                    Return False
                End If
            End If

            '''''--- Make sure key in file matches Hardware ID. If it does, Lets see if KeyCode is valid
            Try
                ' The decrypted PCKey must equal this machine's hardware key, so a record bound to
                ' another machine fails here; VB's And evaluates both sides, so ValidateKeyCode
                ' runs either way.
                If regPlugData.PCKey = _Key And KeyCodes.ValidateKeyCode(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName) Then
                    ' Features is the bit field recovered from the key code for this user and
                    ' product name.
                    regPlugData.Features = KeyCodes.ExtractKeyFBits(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName)
                    Dim boolOption(15) As Boolean
                    ' Option n is set when Features And (n+1) is non-zero, and the division by n+1
                    ' never turns a non-zero value into zero; for example, with Features 6, n 0
                    ' gives 6 And 1 = 0 (off), and n 1 gives 6 And 2 = 2 (on).
                    For anbit = 0 To 15
                        If ((regPlugData.Features And anbit + 1) / (anbit + 1)) = 0 Then
                            boolOption(anbit) = False
                        Else
                            boolOption(anbit) = True
                        End If
                    Next
                    regPlugData.EnabledOptions = boolOption
                    _LoadedRegKey = regPlugData
                    Return True
                Else
                    ' A failed binding or key-code check also clears any licence loaded earlier,
                    ' so the accessors afterwards see an empty record.
                    _LoadedRegKey = Nothing
                End If
            Catch ex As Exception
                ' Errors from the key-code routines are logged with code 998 and fall through to
                ' the final Return False.
                ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 998)
            End Try

        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1001)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Imports a licence file from any path using the same decryption, date, binding and key-code
    ''' checks as LoadLicenceFile, then copies it to this machine's licence path where CheckLicence
    ''' looks; a missing source file throws and returns False through code 1001.
    ''' </summary>
    Public Function LoadOfflineLicenceFile(Location As String) As Boolean
        Try

            ''--- Read data from file
            Dim strMyLine() As String = File.ReadAllLines(Location)  'Load the file to a string.

            '--- Create structure of all key items
            Dim regPlugData As New RegistrationKey
            regPlugData.Username = Encryption.Decrypt(strMyLine(0), _Key)
            regPlugData.PCKey = Encryption.Decrypt(strMyLine(1), _Key)
            regPlugData.SoftwareName = Encryption.Decrypt(strMyLine(2), _Key)
            regPlugData.Keycode = Encryption.Decrypt(strMyLine(3), _Key)
            regPlugData.Expiry = Encryption.Decrypt(strMyLine(4), _Key)
            regPlugData.DaysTill = Encryption.Decrypt(strMyLine(5), _Key)
            regPlugData.Licenced = Encryption.Decrypt(strMyLine(6), _Key)
            regPlugData.DisplayName = Encryption.Decrypt(strMyLine(7), _Key)

            '''''--- Do Basic time validation
            Dim currentdate As Date = Date.Parse(Date.UtcNow, New Globalization.CultureInfo("en-AU"))
            Dim actualdate As DateTime = Date.UtcNow
            Dim expirydate As Date = Date.Parse(regPlugData.Expiry, New Globalization.CultureInfo("en-AU"))
            Dim licencedate As Date = Date.Parse(regPlugData.Licenced, New Globalization.CultureInfo("en-AU"))
            Dim dtilllic As String = regPlugData.DaysTill
            If Not (expirydate = licencedate And dtilllic = "0") Then
                If currentdate > expirydate Or currentdate > licencedate.AddDays(regPlugData.DaysTill) Or currentdate < licencedate Or actualdate < LastStart Then
                    MsgBox("Licence has expired.", MsgBoxStyle.Exclamation, "Licence Expired")
                    Return False
                End If
            End If

            '''''--- Make sure key in file matches Hardware ID. If it does, Lets see if KeyCode is valid
            Try
                If regPlugData.PCKey = _Key And KeyCodes.ValidateKeyCode(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName) Then
                    regPlugData.Features = KeyCodes.ExtractKeyFBits(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName)
                    Dim boolOption(15) As Boolean
                    For anbit = 0 To 15
                        If ((regPlugData.Features And anbit + 1) / (anbit + 1)) = 0 Then
                            boolOption(anbit) = False
                        Else
                            boolOption(anbit) = True
                        End If
                    Next
                    regPlugData.EnabledOptions = boolOption
                    ' The record is loaded before the copy, so if CopyFile throws (for example,
                    ' because a file already exists at the destination) the method logs 997 and
                    ' returns False while _LoadedRegKey stays set.
                    _LoadedRegKey = regPlugData

                    ''--- Copy file to appdata
                    My.Computer.FileSystem.CopyFile(Location, _LicenceLocation)
                    Return True
                Else
                    _LoadedRegKey = Nothing
                End If
            Catch ex As Exception
                ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 997)
            End Try

        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1001)
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Decrypts a licence file with a caller-supplied key instead of this machine's key and stores
    ''' the result only in _ReadRegKey, leaving the loaded licence untouched; PCKey is never
    ''' compared, so a file made for another machine can be inspected.
    ''' </summary>
    Public Function ReadOfflineLicenceFile(Location As String, Key As String) As Boolean
        Try

            ''--- Read data from file
            Dim strMyLine() As String = File.ReadAllLines(Location)  'Load the file to a string.

            '--- Create structure of all key items
            Dim regPlugData As New RegistrationKey
            regPlugData.Username = Encryption.Decrypt(strMyLine(0), Key)
            regPlugData.PCKey = Encryption.Decrypt(strMyLine(1), Key)
            regPlugData.SoftwareName = Encryption.Decrypt(strMyLine(2), Key)
            regPlugData.Keycode = Encryption.Decrypt(strMyLine(3), Key)
            regPlugData.Expiry = Encryption.Decrypt(strMyLine(4), Key)
            regPlugData.DaysTill = Encryption.Decrypt(strMyLine(5), Key)
            regPlugData.Licenced = Encryption.Decrypt(strMyLine(6), Key)
            regPlugData.DisplayName = Encryption.Decrypt(strMyLine(7), Key)

            '''''--- Do Basic time validation
            Dim currentdate As Date = Date.Parse(Date.UtcNow, New Globalization.CultureInfo("en-AU"))
            Dim actualdate As DateTime = Date.UtcNow
            Dim expirydate As Date = Date.Parse(regPlugData.Expiry, New Globalization.CultureInfo("en-AU"))
            Dim licencedate As Date = Date.Parse(regPlugData.Licenced, New Globalization.CultureInfo("en-AU"))
            Dim dtilllic As String = regPlugData.DaysTill
            ' The same date rules as LoadLicenceFile apply, including the expiry message box.
            If Not (expirydate = licencedate And dtilllic = "0") Then
                If currentdate > expirydate Or currentdate > licencedate.AddDays(regPlugData.DaysTill) Or currentdate < licencedate Or actualdate < LastStart Then
                    MsgBox("Licence has expired.", MsgBoxStyle.Exclamation, "Licence Expired")
                    Return False
                End If
            End If

            '''''--- Lets see if KeyCode is valid
            Try
                ' Only the key code is validated here; the hardware binding is deliberately not
                ' part of this path.
                If KeyCodes.ValidateKeyCode(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName) Then
                    regPlugData.Features = KeyCodes.ExtractKeyFBits(regPlugData.Keycode, regPlugData.Username, regPlugData.SoftwareName)
                    Dim boolOption(15) As Boolean
                    For anbit = 0 To 15
                        If ((regPlugData.Features And anbit + 1) / (anbit + 1)) = 0 Then
                            boolOption(anbit) = False
                        Else
                            boolOption(anbit) = True
                        End If
                    Next
                    regPlugData.EnabledOptions = boolOption
                    _ReadRegKey = regPlugData
                    Return True
                Else
                    _ReadRegKey = Nothing
                End If
            Catch ex As Exception
                ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 996)
            End Try

        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1005)
            Return False
        End Try
        Return False
    End Function


    '*******************************************
    '******* New Registration Process
    '*******************************************
    Public Sub New(SoftwareName As String)
        '''''Do Basic Checks First
        ''''' If no key exists, generate Hardware Key

        If _Key = "" Then
            ' The hardware key must exist before the licence path below is built, since it becomes
            ' the licence file name.
            _Key = LicFunctions.MakeKey()
        End If

        '------------------------------------------------------------------------------------------------------------
        ''' Set paths for other settings
        Dim bp As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\FenteTia"
        ''' File Location
        _FileLocation = bp & "\" & SoftwareName
        ''' Licence Location
        _LicenceLocation = _FileLocation & "\" & _Key & ".PRIRIMEXLicence"

        ''' Load Software Name
        _SoftwareName = SoftwareName
    End Sub

    ''' <summary>
    ''' The hardware key is the value a licence file's PCKey must match, and every licence line on
    ''' disk is encrypted with it.
    ''' </summary>
    Public Function ReturnID() As String
        Return _Key
    End Function

    '*******************************************
    '******* Licence Stuff
    '*******************************************

    '''''--- Generate Keycode
    Public Function GenKeyString(UserName As String, ProdName As String, F_Code As Long) As String
        ' Passes straight through to KeyCodes; the same user and product names must later be given
        ' to ValidateKeyCode for the code to validate.
        Return KeyCodes.GenKeyString(UserName, ProdName, F_Code)
    End Function

    '''''--- Remove Licence
    Public Function DeleteLicence() As String
        '--- See if file exists
        If Not File.Exists(_LicenceLocation) Then
            ' Reports the outcome as text instead of throwing, so callers can show it directly.
            Return "Licence does not exist"
        Else
            My.Computer.FileSystem.DeleteFile(_LicenceLocation)
            Return "Licence Removed"
        End If
    End Function

    ''' <summary>
    ''' Declared without a return type, so it returns Object; the result is True only when the
    ''' licence is temporary and the user answers Yes, and a full licence never prompts.
    ''' </summary>
    Public Function DeleteIfTemp()
        If IsTemporaryLicence() Then
            Dim answer = MsgBox("Do you want to remove licence from this computer?", vbYesNo, "Delete licence file?")
            If answer = vbYes Then
                ' DeleteLicence's status text is discarded here.
                DeleteLicence()
                Return True
            End If
        End If
        Return False
    End Function

    '*******************************************
    '******* Server Stuff
    '*******************************************
    Public Function CheckLicence() As String
        '''''--- Read Saved Licence File

        If Not LoadLicenceFile(_LicenceLocation) Then
            ' Because the return type is String, False becomes the text "False", the only result
            ' of this method meaning the local licence did not load.
            Return False
        End If

        '''''--- Set Username
        _Username = _LoadedRegKey.Username

        '''''--- Run in server
        Dim KeyState As String = ServerRun()
        Select Case KeyState
            Case "True"
                ' Compares the key code loaded from disk with the server's; when they differ the
                ' file on disk is already rewritten, but _LoadedRegKey holds the old record until
                ' it is loaded again.
                If _LoadedRegKey.Keycode = _RecievedRegKey.Keycode Then
                    Return "Same"
                Else
                    Return "Update"
                End If
            Case "Revoked"
                Return KeyState
            ' Every other server result, such as a connection failure or error message, returns
            ' "True", so a licence that passed the local checks is accepted without a server
            ' answer.
            Case Else
                Return "True"
        End Select
    End Function

    ''' <summary>
    ''' Requests a licence using credentials; on success ServerProcessStream writes the licence
    ''' file, and the caller receives "True", "False" or message text.
    ''' </summary>
    Public Function GetLicence(Username As String, Password As String) As String

        '''''--- Set Username
        _Username = Username

        '''''--- Set Password
        _Password = Password

        ' The credentials are stored before this check, so a blank entry still replaces the values
        ' kept from the previous call.
        If _Username = "" Or _Password = "" Then
            Return "Username and/or Password cannot be blank"
        End If

        '''''--- Run in server
        Dim KeyState As String
        Try
            KeyState = ServerRun()
            ' "Temp" only prints a debug line and then falls through to the final "False".
            If KeyState = "Temp" Then
                Debug.Print("Temp")
            ElseIf KeyState = "True" Then
                Return ("True")
            ElseIf KeyState = "False" Then
                Return ("False")
            Else
                Return KeyState
            End If
        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1006)
            Return ex.Message
        End Try
        Return ("False")
    End Function

    ''' <summary>
    ''' Tries the three servers in order and returns "True" at the first working connection; a
    ''' failed attempt returns its own text and the next server is tried.
    ''' </summary>
    Private Function Server_Connect(Port As Integer) As String
        Try
            '''''--- Run in server
            Dim serverConnect As String = Me.ServerConnect(Port, _ServerAddress1)
            If serverConnect = "True" Then
                Return ("True")
            ElseIf serverConnect = "Could not write to stream." Then
            End If


            Dim serverConnect2 As String = Me.ServerConnect(Port, _ServerAddress2)
            If serverConnect2 = "True" Then
                Return ("True")
            ElseIf serverConnect2 = "Could not write to stream." Then
            End If


            Dim serverConnect3 As String = Me.ServerConnect(Port, _ServerAddress3)
            If serverConnect3 = "True" Then
                Return ("True")
            ElseIf serverConnect3 = "Could not write to stream." Then
            Else
                ' Reached only when the third server fails with an exception message; a "Could not
                ' write to stream." result there instead ends in "False".
                Return ("Please Contact FenteTia at support@licensing.example and mention error code Cobalt")
            End If

        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1007)
            Return ex.Message
        End Try
        Return ("False")
    End Function

    ''' <summary>
    ''' Leaves an open stream in _ServerNetworkStream for ServerRun and returns "True"; otherwise it
    ''' returns "Could not write to stream." when the stream cannot both read and write, or the
    ''' exception message.
    ''' </summary>
    Private Function ServerConnect(Port As Integer, Server As String) As String
        Try
            ''' Connect to server
            _ServertcpClient = New TcpClient
            _ServertcpClient.Connect(Server, Port)
            '''''--- Setup a network stream
            _ServerNetworkStream = _ServertcpClient.GetStream
            If Not _ServerNetworkStream.CanWrite Or Not _ServerNetworkStream.CanRead Then
                _ServertcpClient.Close()
                _ServerNetworkStream = Nothing
                Return "Could not write to stream."
            End If
        Catch ex As Exception
            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1008)
            Return ex.Message
        End Try
        Return ("True")
    End Function

    ''' <summary>
    ''' Runs two passes: with no stream yet it connects, and on the next pass it exchanges one query
    ''' and reply, closes the client, clears the stream and returns the result; cont is never set to
    ''' False, so only a Return leaves the loop.
    ''' </summary>
    Private Function ServerRun() As String
        Dim cont As Boolean = True

        While cont = True
            Try

                '''''
                '''''--- Data Cycle
                If Not _ServerNetworkStream Is Nothing Then
                    ' ServerProcessStream may already have cleared the stream in its handler; the
                    ' client is closed here on every path.
                    Dim dtareturn = ServerProcessStream()
                    _ServertcpClient.Close()
                    _ServerNetworkStream = Nothing
                    Return dtareturn
                End If

                If cont Then

                    '''''--- Connect to Server
                    Dim serverconnect As String = Server_Connect(_ServerPort)
                    If serverconnect = "True" Then
                        _ServerConnected = True
                    ElseIf serverconnect = "False" Then
                        Return ("Failed to connect to server")
                    Else
                        Return serverconnect
                    End If
                End If

            Catch ex As Exception
                Console.WriteLine("Try: " & ex.Message)
                ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1009)
                Return ex.Message
            End Try
        End While

        Return "False"
    End Function

    ''' <summary>
    ''' Sends one encrypted query and reads one reply of at most 5001 bytes within eight seconds,
    ''' then turns it into a status string; "True" means a valid key code arrived, was written to
    ''' the licence file and stored in _RecievedRegKey.
    ''' </summary>
    Private Function ServerProcessStream()
        Dim unen As String
        ' An array with upper bound -1 is empty.
        Dim Msg As Byte() = New Byte(-1) {}
        Dim serverstring As String() = Nothing
        Dim trackStringRaw As String

        Try
            ''--- Read what is Queried
            Dim stringReturn As Byte() = New [Byte](5000) {}

            ''''' Send Query
            If _Password = "" Then
                '''''--- Send 1 for username and key
                Msg = System.Text.ASCIIEncoding.ASCII.GetBytes("$" & Encryption.Encrypt("1" & "*" & _Username & "*" & _Key & "*" & _SoftwareName & "*", Date.UtcNow.Day) & vbCr)
            Else
                '''''--- Send 2 for Username Password and Key
                Msg = System.Text.ASCIIEncoding.ASCII.GetBytes("$" & Encryption.Encrypt("2" & "*" & _Username & "*" & _Password & "*" & _Key & "*" & _SoftwareName & "*", Date.UtcNow.Day) & vbCr)
            End If

            ' The query is "$", the '*'-separated text encrypted with the current UTC day of the
            ' month, and a carriage return; type 1 carries user, hardware key and product, and
            ' type 2 adds the password after the user.
            _ServerNetworkStream.Write(Msg, 0, Msg.Length)

            '''' Waits 8 Sec for a Reply
            _ServerNetworkStream.ReadTimeout = 8000

            Dim serverreturndatalength As Integer

            If Not _ServerNetworkStream Is Nothing Then
                ' Only the bytes returned by this single Read are processed; a timeout throws and
                ' is handled below.
                serverreturndatalength = _ServerNetworkStream.Read(stringReturn, 0, stringReturn.Length)
            Else
                Return "Stream was closed forcefully"
            End If

            If serverreturndatalength > 0 Then
                trackStringRaw = ASCIIEncoding.ASCII.GetString(stringReturn, 0, serverreturndatalength)
                ' Reply lines end in CRLF; a line starting with "$" is an encrypted message, and
                ' other lines are skipped.
                serverstring = Split(trackStringRaw, vbCrLf, , CompareMethod.Binary)
                If serverstring(0).Length > 0 Then
                    For Each dta In serverstring

                        If InStr(dta, "$", CompareMethod.Binary) = 1 Then

                            ' Splitting on CR strips any lone carriage return from the line, and
                            ' only the first piece is used.
                            Dim unenc As String() = dta.Split(Chr(13))

                            '''''--- Reshape Array to contain String without special characters
                            unenc(0) = RemoveFirst(unenc(0))
                            ' The reply is decrypted with the UTC day read again now, so it
                            ' decrypts only if it uses the same day as the query.
                            unen = Encryption.Decrypt(unenc(0), Date.UtcNow.Day)

                            ' In VB, an empty string also compares equal to Nothing, so an empty
                            ' decryption result counts as invalid.
                            If unen = Nothing Then
                                Console.WriteLine("Decrypt Failed")
                                Return "Message returned was invalid."
                            End If

                            ' The server signals failed authentication with the plain text
                            ' "False".
                            If unen = "False" Then
                                Console.WriteLine("Auth Failed")
                                Return "Username and/or Password is invalid."
                            End If

                            Console.WriteLine("User Data:")
                            Console.WriteLine(unen)

                            If unen = "No Licence" Then
                                Return "You do not have a licence for this product. Please contact FenteTia about aquiring one."
                            End If

                            If unen = "Not Enough Licences" Then
                                Return "You do not have Enough Licences. Please contact FenteTia about aquiring more."
                            End If

                            If unen = "False" Then
                                Return "There was an unidentified error."
                            End If

                            ' The decrypted reply is a '*'-separated list whose fields are each
                            ' further encrypted with this machine's hardware key; the trailing '*'
                            ' leaves an empty last element, which is skipped.
                            Dim unendta As String() = unen.Split("*")

                            ''' Step through each line and Decrypt
                            For d = 0 To unendta.Count - 1
                                If unendta(d) <> "" Then
                                    unendta(d) = Encryption.Decrypt(unendta(d), _Key)
                                End If
                            Next

                            ' A revocation arrives as the text "Revoked" in the key-code position,
                            ' and the licence file is deleted before it is reported.
                            If unendta(3) = "Revoked" Then
                                If File.Exists(_LicenceLocation) Then
                                    My.Computer.FileSystem.DeleteFile(_LicenceLocation)
                                End If
                                Return "Revoked"
                            Else
                                ''''Username*Hardware Key*Software Name*Keycode*Expiry Date (F)*DaysTill Expiry (F)*Key Date*Display Name*
                                If KeyCodes.ValidateKeyCode(unendta(3), unendta(0), unendta(2)) Then

                                    ''' Check Path Exists
                                    If Not Directory.Exists(_FileLocation) Then
                                        ' The licence folder under application data may not exist
                                        ' before the first activation.
                                        Directory.CreateDirectory(_FileLocation)
                                    End If

                                    ''' Remove License if it exists
                                    If File.Exists(_LicenceLocation) Then
                                        ' Any previous licence for this machine is removed before
                                        ' the server's copy is written.
                                        My.Computer.FileSystem.DeleteFile(_LicenceLocation)
                                    End If

                                    ''''Write new file should re-write if exists.
                                    Using objWriter As StreamWriter = New StreamWriter(_LicenceLocation)
                                        ' Writing stops at the first empty field, which VB treats
                                        ' as Nothing; for example "a*b*c*" splits into four
                                        ' elements and three lines are written, re-encrypted with
                                        ' the hardware key in the order LoadLicenceFile reads
                                        ' them.
                                        For d = 0 To unendta.Count - 1
                                            If unendta(d) = Nothing Then
                                                Exit For
                                            End If
                                            objWriter.WriteLine(Encryption.Encrypt(unendta(d), _Key))
                                        Next
                                        objWriter.Flush()
                                        objWriter.Close()
                                    End Using


                                    ''--- Add information to RegPlugReg Structure

                                    Dim regPlugData As New RegistrationKey
                                    ' Fields 0 to 7 must all be present; a shorter reply throws,
                                    ' and the handler clears the stream and returns the exception
                                    ' message.
                                    regPlugData.Username = unendta(0)
                                    regPlugData.PCKey = unendta(1)
                                    regPlugData.SoftwareName = unendta(2)
                                    regPlugData.Keycode = unendta(3)
                                    regPlugData.Expiry = unendta(4)
                                    regPlugData.DaysTill = unendta(5)
                                    regPlugData.Licenced = unendta(6)
                                    regPlugData.DisplayName = unendta(7)
                                    _RecievedRegKey = regPlugData

                                    Return "True"
                                Else
                                    Return ("Licence key was invalid.")
                                End If
                            End If
                        Else
                            unen = Nothing
                        End If
                    Next
                    serverstring = Nothing
                End If
            End If

        Catch ex As Exception
            ''' Declare Disconnected
            ' - Stop Communication
            _ServerNetworkStream = Nothing

            ErrorLog.WriteExWithLine(ex, EventLogEntryType.Error, 1010)
            Return ex.Message
        End Try
        ' Returned when the read gave no bytes, the first line was empty, or no line started with
        ' "$".
        Return ("No data to read.")
    End Function

    ''' <summary>
    ''' Drops the "$" marker from a reply line; an empty string is returned as is, since Remove(0,
    ''' 1) would throw on it.
    ''' </summary>
    Function RemoveFirst(ByVal myString As String)
        If Not myString = String.Empty Then
            Return myString.Remove(0, 1)
        Else
            Return String.Empty
        End If
    End Function

End Class

''' <summary>
''' Builds fixed name lists in the constructor and hands out the arrays themselves, so a caller that
''' changes an element changes it for every later caller of the same instance.
''' </summary>
Public Class SoftwareList

    Dim Software() As String
    Dim DisplayTypes() As String
    Dim DisplayAUXTypes() As String
    Dim DisplayBatteryTypes() As String
    Dim UDP_Reciever_Min_Version As String

    Public Sub New()
        ''''' Software List
        Software = {"DisplayManager", "OrbitsToLightBar", "RaceDisplay", "PRIRIMEXLicenceCreator", "TrackMyDay", "DisplayManager3", "SelviBex"}
        ' Twenty entries: four general values, then four per position for the first four
        ' positions, so position p starts at index 4 + 4 × (p − 1); for example, Second starts at
        ' 8.
        DisplayTypes = {"Laps", "Time 2 Go", "Time of Day", "Race Time", "First Position Race", "First Position Qual", "First Fast Time", "First Last Time", "Second Position Race", "Second Position Qual", "Second Fast Time", "Second Last Time", "Third Position Race", "Third Position Qual", "Third Fast Time", "Third Last Time", "Forth Position Race", "Forth Position Qual", "Forth Fast Time", "Forth Last Time"}
        ' Fourteen entries with "Off" at index 0.
        DisplayAUXTypes = {"Off", "Purple Flag", "Green Flag", "Yellow Flag", "RedFlag", "Finish Flag", "1 Lap to Go", "2 Laps to Go", "1 or 2 Laps to Go", "Time Remain < 60 Sec", "Time Remain > 60 Sec", "Is Time Trial", "Bright On", "Bright Off"}
        DisplayBatteryTypes = {"Mains", "Lipo", "12V", "24V"}
        ''' Define minimum tracking version
        UDP_Reciever_Min_Version = "1.2.0"
    End Sub

    Public Function GetSoftware() As String()
        Return Software
    End Function

    Public Function GetDisplayBatteryTypes() As String()
        Return DisplayBatteryTypes
    End Function

    Public Function GetDisplayTypes() As String()
        Return DisplayTypes
    End Function

    Public Function GetDisplayAUXTypes() As String()
        Return DisplayAUXTypes
    End Function

    ''' <summary>
    ''' The minimum version is text; System.Version can parse it when an ordered comparison is
    ''' needed.
    ''' </summary>
    Public Function GetMinDisplayVersion() As String
        Return UDP_Reciever_Min_Version
    End Function

End Class

Public Class RaceRules

End Class

Public Class TrackLayout

End Class
