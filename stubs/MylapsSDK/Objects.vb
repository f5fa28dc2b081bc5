' Stand-in for the MYLAPS X2 SDK (MylapsSDK.Objects), which no package registry here serves: the
' objects an X2 server keeps, their containers and modifiers, and the event-data types, with only
' the members FenteTia and SelviBex use. Insert, Update and Delete are staged and reach the
' containers on CommitChanges; Server.vb holds the SDK, the MTA and the server they talk to.
Imports System.Reflection
Imports MylapsSDK.MylapsSDKLibrary

Namespace MylapsSDK.Objects
    Public Enum RFTRANSPONDERSTATUS
        RFTS_INACTIVE
        RFTS_ACTIVE
    End Enum

    Public Enum IO_OUTPUT_STATE
        IOS_OFF
        IOS_ON
    End Enum

    Public Class Competitor
        Public Property ID As UInt32
        Public Property GUID As String
        Public Property FirstName As String = ""
        Public Property LastName As String = ""
        Public Property Number As String = ""
        Public Property CompetitorClass As String = ""
        Public Property MainTransponder As UInt32 = UInt32.MaxValue
        Public Property BackupTransponder As UInt32 = UInt32.MaxValue
        Public Property RfTransponder As UInt32 = UInt32.MaxValue
        Public Property IsMainTransponderOwner As Boolean
        Public Property IsBackupTransponderOwner As Boolean
        Public Property IsRfTransponderOwner As Boolean
    End Class

    Public Class Transponder
        Public Property ID As UInt32
        Public Property Label As String = ""
    End Class

    Public Class RfTransponder
        Public Property ID As UInt32
        Public Property Label As String = ""
        Friend Status As RFTRANSPONDERSTATUS
        ''' <summary>
        ''' False for a transponder the scenario marks as never answering onboard-feed flags.
        ''' </summary>
        Friend Answers As Boolean = True

        Public Function GetStatus() As RFTRANSPONDERSTATUS
            Return Status
        End Function
    End Class

    Public Class Device
        Public Property Name As String = ""
        Public Property MAC As String = ""
        Public Property RfBaseStationID As UInt32
        Public Property IsConnected As Boolean
        Public Property HasActivity As Boolean
        Public Property IsLatitudeValid As Boolean
        Public Property IsLongitudeValid As Boolean
        Friend Latitude As Double
        Friend Longitude As Double

        Public Function GetLatitude() As Double
            Return Latitude
        End Function

        Public Function GetLongitude() As Double
            Return Longitude
        End Function
    End Class

    Public Class [Loop]
        Public Property ID As UInt32
        Friend Name As String = ""
        Friend Description As String = ""
        Friend TwoWayID As UInt32 = UInt32.MaxValue
        Friend InPit As Boolean
    End Class

    Public Class IOTerminal
        Public Property ID As UInt32
        Friend Name As String = ""
        Friend Description As String = ""
        Friend Online As Boolean

        Public Function IsOnline() As Boolean
            Return Online
        End Function
    End Class

    Public Class SystemSetup
        Friend Sport As Byte

        Public Function GetSport() As Byte
            Return Sport
        End Function
    End Class

    Public Class CANMessage
        Friend TransponderId As UInt32
        Friend Id As UInt16
        Friend Rtr As Boolean
        Friend Data As Byte() = {}
        Friend TimeToExpire As UInt16
        Friend Priority As Integer
        Public Property IsOnboardFeedMessage As Boolean

        ''' <summary>
        ''' The line printed when the message is committed.
        ''' </summary>
        Friend Function Text() As String
            If IsOnboardFeedMessage And Id = OnboardFeed.OnboardFeedFlag.MessageType Then
                Return "CAN " & Id & " to " & TransponderId & ": " & New OnboardFeed.OnboardFeedFlag(New OnboardFeed.ReceivedOnboardFeedMessage(Me)).Text()
            End If
            Return "CAN " & Id & " to " & TransponderId & ": rtr " & Rtr & ", data " & BitConverter.ToString(Data).Replace("-", " ") & ", expires " & TimeToExpire & ", priority " & Priority
        End Function
    End Class

    Public Class RfTransponderGpsInfo
        Public Property RfTransponderId As UInt32
        Public Property Latitude As Double
        Public Property Longitude As Double
    End Class

    Public Class RfTransponderSpeedInfo
        Public Property RfTransponderId As UInt32
        Public Property IsSpeedValid As Boolean
        Public Property Speed As Double
    End Class

    Public Class Passing
        Public Property LoopID As UInt32
    End Class

    Public Class IOEvent
        Public Property IOTerminalID As UInt32
        Public Property IsInputChange As Boolean
        Public Property IsEdgeRising As Boolean
        Friend Channel As Byte

        Public Function GetChannel() As Byte
            Return Channel
        End Function
    End Class

    ' Event types whose members no caller reads; the scenario's server sends them empty.
    Public Class PassingTrigger
    End Class

    Public Class LoopTrigger
    End Class

    Public Class DriverInfo
    End Class

    Public Class TransponderStatus
    End Class

    Public Class IOStatus
    End Class

#Region "Modifiers"
    Public Class CompetitorModifier
        Private ReadOnly _c As Competitor

        Friend Sub New(ByVal c As Competitor)
            _c = c
        End Sub

        Public Sub SetFirstName(ByVal value As String)
            _c.FirstName = value
        End Sub

        Public Sub SetLastName(ByVal value As String)
            _c.LastName = value
        End Sub

        Public Sub SetNumber(ByVal value As String)
            _c.Number = value
        End Sub

        Public Sub SetCompetitorClass(ByVal value As String)
            _c.CompetitorClass = value
        End Sub

        Public Sub SetMainTransponder(ByVal id As UInt32, ByVal owner As Boolean)
            _c.MainTransponder = id
            _c.IsMainTransponderOwner = owner
        End Sub

        Public Sub SetBackupTransponder(ByVal id As UInt32, ByVal owner As Boolean)
            _c.BackupTransponder = id
            _c.IsBackupTransponderOwner = owner
        End Sub

        Public Sub SetRfTransponder(ByVal id As UInt32, ByVal owner As Boolean)
            _c.RfTransponder = id
            _c.IsRfTransponderOwner = owner
        End Sub
    End Class

    Public Class LoopModifier
        Private ReadOnly _l As [Loop]

        Friend Sub New(ByVal l As [Loop])
            _l = l
        End Sub

        Public Sub SetName(ByVal value As String)
            _l.Name = value
        End Sub

        Public Sub SetDescription(ByVal value As String)
            _l.Description = value
        End Sub

        Public Sub SetTwoWayID(ByVal value As UInt32)
            _l.TwoWayID = value
        End Sub

        Public Sub SetInPit(ByVal value As Boolean)
            _l.InPit = value
        End Sub
    End Class

    Public Class IOTerminalModifier
        Private ReadOnly _t As IOTerminal

        Friend Sub New(ByVal t As IOTerminal)
            _t = t
        End Sub

        Public Sub SetName(ByVal value As String)
            _t.Name = value
        End Sub

        Public Sub SetDescription(ByVal value As String)
            _t.Description = value
        End Sub
    End Class

    Public Class CANMessageModifier
        Private ReadOnly _m As CANMessage

        Friend Sub New(ByVal m As CANMessage)
            _m = m
        End Sub

        Public Sub SetTransponderID(ByVal id As UInt32)
            _m.TransponderId = id
        End Sub

        Public Sub SetTimeToExpire(ByVal value As UInt16)
            _m.TimeToExpire = value
        End Sub

        Public Sub SetPriority(ByVal value As Integer)
            _m.Priority = value
        End Sub

        Public Sub SetCANData(ByVal id As UInt16, ByVal rtr As Boolean, ByVal data As Byte())
            _m.Id = id
            _m.Rtr = rtr
            _m.Data = CType(data.Clone(), Byte())
        End Sub
    End Class
#End Region

#Region "Containers"
    ''' <summary>
    ''' The items of one container and the changes staged for the next commit, keyed by ID or GUID.
    ''' A staged pair is (old, new): no old item is an insert, no new item a delete.
    ''' </summary>
    Friend Class Store(Of T As Class)
        Private ReadOnly _items As New List(Of T)
        Private ReadOnly _staged As New List(Of KeyValuePair(Of T, T))
        Private ReadOnly _key As Func(Of T, String)

        Friend Sub New(ByVal key As Func(Of T, String))
            _key = key
        End Sub

        Friend Function All() As List(Of T)
            SyncLock _items
                Return New List(Of T)(_items)
            End SyncLock
        End Function

        Friend Function Find(ByVal key As String) As T
            SyncLock _items
                Return _items.Find(Function(x) _key(x) = key)
            End SyncLock
        End Function

        Friend Sub Load(ByVal items As IEnumerable(Of T))
            SyncLock _items
                _items.Clear()
                _items.AddRange(items)
                _staged.Clear()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Adds the item, or replaces the one with its key; True when it replaced one.
        ''' </summary>
        Friend Function Put(ByVal item As T) As Boolean
            SyncLock _items
                Dim i As Integer = _items.FindIndex(Function(x) _key(x) = _key(item))
                If i < 0 Then
                    _items.Add(item)
                Else
                    _items(i) = item
                End If
                Return i >= 0
            End SyncLock
        End Function

        Friend Function Copy(ByVal item As T) As T
            Return DirectCast(GetType(Object).GetMethod("MemberwiseClone", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(item, Nothing), T)
        End Function

        Friend Sub Stage(ByVal old As T, ByVal [new] As T)
            SyncLock _items
                _staged.Add(New KeyValuePair(Of T, T)(old, [new]))
            End SyncLock
        End Sub

        ''' <summary>
        ''' One above the highest ID held or staged, for an insert that gives no ID.
        ''' </summary>
        Friend Function NextId(ByVal id As Func(Of T, UInt32)) As UInt32
            SyncLock _items
                Dim ids = _items.Concat(_staged.Where(Function(s) s.Value IsNot Nothing).Select(Function(s) s.Value)).Select(id).Where(Function(x) x <> UInt32.MaxValue)
                Return If(ids.Any(), ids.Max() + 1UI, 1UI)
            End SyncLock
        End Function

        ''' <summary>
        ''' Applies the staged changes when apply is True (the server is reached), else drops them.
        ''' Returns each change made with its notify type.
        ''' </summary>
        Friend Function Commit(ByVal apply As Boolean) As List(Of KeyValuePair(Of MDP_NOTIFY_TYPE, T))
            Dim done As New List(Of KeyValuePair(Of MDP_NOTIFY_TYPE, T))
            SyncLock _items
                For Each s In If(apply, _staged, New List(Of KeyValuePair(Of T, T)))
                    If s.Value Is Nothing Then
                        Dim i As Integer = _items.FindIndex(Function(x) _key(x) = _key(s.Key))
                        If i >= 0 Then
                            done.Add(New KeyValuePair(Of MDP_NOTIFY_TYPE, T)(MDP_NOTIFY_TYPE.Notify_OnDriverDeleted, _items(i)))
                            _items.RemoveAt(i)
                        End If
                    ElseIf s.Key Is Nothing OrElse Find(_key(s.Key)) IsNot Nothing Then
                        done.Add(New KeyValuePair(Of MDP_NOTIFY_TYPE, T)(If(Put(s.Value), MDP_NOTIFY_TYPE.MDP_NOTIFY_UPDATE, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION), s.Value))
                    End If
                Next
                _staged.Clear()
            End SyncLock
            Return done
        End Function
    End Class

    Public Class CompetitorContainer
        Friend ReadOnly Store As New Store(Of Competitor)(Function(c) c.GUID)

        Public Function All() As List(Of Competitor)
            Return Store.All()
        End Function

        Public Function Insert(ByVal guid As String) As CompetitorModifier
            Dim c As New Competitor With {.GUID = guid, .ID = Store.NextId(Function(x) x.ID)}
            Store.Stage(Nothing, c)
            Return New CompetitorModifier(c)
        End Function

        Public Function Update(ByVal competitor As Competitor) As CompetitorModifier
            If competitor Is Nothing Then Return Nothing
            Dim c As Competitor = Store.Copy(competitor)
            Store.Stage(competitor, c)
            Return New CompetitorModifier(c)
        End Function

        Public Sub Delete(ByVal competitor As Competitor)
            If competitor IsNot Nothing Then Store.Stage(competitor, Nothing)
        End Sub
    End Class

    Public Class LoopContainer
        Friend ReadOnly Store As New Store(Of [Loop])(Function(l) l.ID.ToString)

        Public Function All() As List(Of [Loop])
            Return Store.All()
        End Function

        Public Function Find(ByVal id As UInt32) As [Loop]
            Return Store.Find(id.ToString)
        End Function

        ''' <summary>
        ''' UInt32.MaxValue lets the server choose the ID.
        ''' </summary>
        Public Function Insert(ByVal id As UInt32) As LoopModifier
            If id = UInt32.MaxValue Then id = Store.NextId(Function(x) x.ID)
            Dim l As New [Loop] With {.ID = id}
            Store.Stage(Nothing, l)
            Return New LoopModifier(l)
        End Function

        Public Function Update(ByVal item As [Loop]) As LoopModifier
            If item Is Nothing Then Return Nothing
            Dim l As [Loop] = Store.Copy(item)
            Store.Stage(item, l)
            Return New LoopModifier(l)
        End Function

        Public Sub Delete(ByVal item As [Loop])
            If item IsNot Nothing Then Store.Stage(item, Nothing)
        End Sub
    End Class

    Public Class IOTerminalContainer
        Friend ReadOnly Store As New Store(Of IOTerminal)(Function(t) t.ID.ToString)
        Private ReadOnly _owner As MTA

        Friend Sub New(ByVal owner As MTA)
            _owner = owner
        End Sub

        Public Function All() As List(Of IOTerminal)
            Return Store.All()
        End Function

        Public Function Find(ByVal id As UInt32) As IOTerminal
            Return Store.Find(id.ToString)
        End Function

        ''' <summary>
        ''' UInt32.MaxValue lets the server choose the ID. A terminal added here is online.
        ''' </summary>
        Public Function Insert(ByVal id As UInt32) As IOTerminalModifier
            If id = UInt32.MaxValue Then id = Store.NextId(Function(x) x.ID)
            Dim t As New IOTerminal With {.ID = id, .Online = True}
            Store.Stage(Nothing, t)
            Return New IOTerminalModifier(t)
        End Function

        Public Function Update(ByVal item As IOTerminal) As IOTerminalModifier
            If item Is Nothing Then Return Nothing
            Dim t As IOTerminal = Store.Copy(item)
            Store.Stage(item, t)
            Return New IOTerminalModifier(t)
        End Function

        Public Sub Delete(ByVal item As IOTerminal)
            If item IsNot Nothing Then Store.Stage(item, Nothing)
        End Sub

        ''' <summary>
        ''' Sets an output of a known terminal at once, prints it, and reports it as an IO event that
        ''' is not an input change.
        ''' </summary>
        Public Sub SetIOTerminalOutputState(ByVal terminal As IOTerminal, ByVal output As Byte, ByVal state As IO_OUTPUT_STATE)
            If terminal Is Nothing OrElse Not _owner.Streaming OrElse Find(terminal.ID) Is Nothing Then Return
            Console.WriteLine("IO terminal " & terminal.ID & " output " & output & " " & If(state = IO_OUTPUT_STATE.IOS_ON, "on", "off"))
            _owner.Notify(MTAEVENTDATA.MED_IOEVENT, MDP_NOTIFY_TYPE.MDP_NOTIFY_ADDITION, New List(Of IOEvent) From {
                New IOEvent With {.IOTerminalID = terminal.ID, .Channel = output, .IsEdgeRising = state = IO_OUTPUT_STATE.IOS_ON}})
        End Sub
    End Class

    Public Class DeviceContainer
        Friend ReadOnly Store As New Store(Of Device)(Function(d) d.MAC)
        Private ReadOnly _owner As MTA

        Friend Sub New(ByVal owner As MTA)
            _owner = owner
        End Sub

        Public Function All() As List(Of Device)
            Return Store.All()
        End Function

        Public Sub ConnectDevice(ByVal device As Device, ByVal [loop] As [Loop], ByVal terminal As IOTerminal)
            SetConnected(device, True)
        End Sub

        Public Sub ConnectDevice(ByVal device As Device, ByVal [loop] As [Loop])
            SetConnected(device, True)
        End Sub

        Public Sub ConnectDevice(ByVal device As Device, ByVal terminal As IOTerminal)
            SetConnected(device, True)
        End Sub

        Public Sub DisconnectDevice(ByVal device As Device)
            SetConnected(device, False)
        End Sub

        Private Sub SetConnected(ByVal device As Device, ByVal connected As Boolean)
            If device Is Nothing OrElse Not _owner.Streaming Then Return
            Dim current As Device = Store.Find(device.MAC)
            If current Is Nothing Then Return
            Dim d As Device = Store.Copy(current)
            d.IsConnected = connected
            d.HasActivity = connected
            Store.Put(d)
            _owner.Notify(MTAOBJECTDATA.MDO_DEVICE, MDP_NOTIFY_TYPE.MDP_NOTIFY_UPDATE, New List(Of Device) From {d})
        End Sub
    End Class

    Public Class TransponderContainer
        Friend ReadOnly Store As New Store(Of Transponder)(Function(t) t.ID.ToString)

        Public Function Find(ByVal id As UInt32) As Transponder
            Return Store.Find(id.ToString)
        End Function
    End Class

    Public Class RfTransponderContainer
        Friend ReadOnly Store As New Store(Of RfTransponder)(Function(t) t.ID.ToString)

        Public Function All() As List(Of RfTransponder)
            Return Store.All()
        End Function

        Public Function Find(ByVal id As UInt32) As RfTransponder
            Return Store.Find(id.ToString)
        End Function
    End Class

    Public Class SystemSetupContainer
        Public Property CurrentSystemSetup As SystemSetup
    End Class

    Public Class CANMessageContainer
        Private ReadOnly _staged As New List(Of CANMessage)

        Public Function Insert() As CANMessageModifier
            Dim m As New CANMessage
            SyncLock _staged
                _staged.Add(m)
            End SyncLock
            Return New CANMessageModifier(m)
        End Function

        Public Sub Insert(ByVal flag As OnboardFeed.OnboardFeedFlag)
            SyncLock _staged
                _staged.Add(flag.ToMessage())
            End SyncLock
        End Sub

        Friend Function Take() As List(Of CANMessage)
            SyncLock _staged
                Dim l As New List(Of CANMessage)(_staged)
                _staged.Clear()
                Return l
            End SyncLock
        End Function
    End Class
#End Region
End Namespace
