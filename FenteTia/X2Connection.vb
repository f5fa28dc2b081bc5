' Holds the state the other parts of X2Connection share: connection fields, subscriber lists for
' each SDK topic, lock objects, and the queues through which public methods hand work to RunLoop.
' Each queue has a lock that RunLoop holds while draining it. Competitors use CompetitorLock,
' flags and retries use OrbitsFlagLock, pit-exit lights use PitExitLock, and device, IO and loop
' changes each have their own lock. The nested private classes are the queued item types.
Imports MylapsSDK
Imports MylapsSDK.Objects
Imports GMap.NET

Partial Public Class X2Connection
#Region "Private Variables"
    Private MeRunning As Boolean = True
    ''' <summary>
    ''' RunLoop keeps looping only while this holds its own thread, so assigning a new thread here
    ''' retires the old loop.
    ''' </summary>
    Private X2Thread As System.Threading.Thread
    ''' <summary>
    ''' Cleared by CloseX2 to end the loop; the flag senders check it before sending.
    ''' </summary>
    Private X2ThreadRunning As Boolean = False
    Private _trace As Boolean
    Private _mta As Objects.MTA
    Private _sdk As Objects.SDK
    ''' <summary>
    ''' Shared, so one event-data object serves every instance. RunLoop, CloseX2, the flag senders
    ''' and InsertCANMessage all use it.
    ''' </summary>
    Public Shared LocalEventData As Objects.EventData


    Private _ServerIP As String
    Private _ServerUser As String
    Private _ServerPass As String
    Private _AppName As String
    Private _Connected As Boolean = False

#Region "Flags"

    ''' <summary>
    ''' Base onboard brightness from SetBrightness; 0 until set, and capped at 7 by SendFlag.
    ''' </summary>
    Dim BrightnessNormal As Integer = 0
    Dim BrightnessHazard As Integer = 0

#End Region

#End Region

#Region "Getters and Setters"
    ''' <summary>
    ''' Guarded by GPSLock together with HomeLat and HomeLong; ReadHomeGPS reads them.
    ''' </summary>
    Private GPSHomeUpdated As Boolean = False
    Public HomeLat As Double = 0.0R
    Public HomeLong As Double = 0.0R
    Private GPSLock As New Object

    ''' <summary>
    ''' Passes per second of RunLoop, kept in 1..100 by SetRefreshRate.
    ''' </summary>
    Private RefreshRate As Integer = 10
    ''' <summary>
    ''' Taken by CAN inserts, the list getters and GetCompetitorsName; RunLoop's direct container
    ''' edits do not take it.
    ''' </summary>
    Private MTALock As New Object
    Private CompetitorLock As New Object

    ''' <summary>
    ''' Pending competitor work, applied one item per pass, removals first.
    ''' </summary>
    Private InsertCompetitorsList As New List(Of PRIRIMEXCompetitor)
    Private UpdateCompetitorsList As New List(Of PRIRIMEXCompetitor)
    Private RemoveCompetitorsList As New List(Of PRIRIMEXCompetitor)

#End Region

#Region "Subscriptions"

    ' Declare the delegate function with a consistent signature
    Public Property X2LogErrors As New List(Of Action(Of Exception, EventLogEntryType))
    Public Property X2LogInfo As New List(Of Action(Of String, EventLogEntryType))
    Public Property X2NotifyMessageReceived As New List(Of Action(Of List(Of CANMessage)))
    Public Property X2NotifyPassingTrigger As New List(Of Action(Of List(Of PassingTrigger)))
    Public Property X2NotifyCANMessage As New List(Of Action(Of List(Of CANMessage)))
    Public Property X2NotifyRfTransponderSpeedInfo As New List(Of Action(Of List(Of RfTransponderSpeedInfo)))
    Public Property X2NotifyRfTransponderGpsInfo As New List(Of Action(Of List(Of RfTransponderGpsInfo)))
    Public Property X2NotifyLoopTrigger As New List(Of Action(Of LoopTrigger))
    Public Property X2NotifyDriverInfo As New List(Of Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of DriverInfo)))
    Public Property X2NotifyTransponderStatus As New List(Of Action(Of TransponderStatus))
    Public Property X2NotifyLoop As New List(Of Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of [Loop])))
    Public Property X2NotifyIOTerminal As New List(Of Action(Of List(Of IOTerminal)))
    Public Property X2NotifyIOEvent As New List(Of Action(Of List(Of IOEvent)))
    Public Property X2NotifyIOStatus As New List(Of Action(Of IOStatus))
    Public Property X2NotifyPassing As New List(Of Action(Of List(Of Passing)))
    Public Property X2NotifyConnection As New List(Of Action(Of Boolean))
    Public Property X2NotifyConnectionState As New List(Of Action(Of Integer))
    Public Property X2NotifyDevice As New List(Of Action(Of List(Of Device)))
    Public Property X2NotifySystem As New List(Of Action(Of List(Of SystemSetup)))
    Public Property X2NotifyCompetitor As New List(Of Action(Of MylapsSDKLibrary.MDP_NOTIFY_TYPE, List(Of Competitor)))
    Public Property X2NotifyFailedFlags As New List(Of Action(Of String))
    Public Property X2NotifyAckFlags As New List(Of Action(Of UInt32, OnboardFeed.Flag))

#End Region

#Region "Setting Lights"
    ' Control PitExit Lights.
    Dim PitExitLock As New Object

    ''' <summary>
    ''' Last state written to each light. Starting True makes RunLoop switch off each enabled light
    ''' on its first pass.
    ''' </summary>
    Dim OutputLastSet As Boolean() = {True, True, True, True}
    Dim OutputLastRecieved As Boolean() = {True, True, True, True}

    ''' <summary>
    ''' Nothing is Date.MinValue, so every light starts expired.
    ''' </summary>
    Dim EndTime As Date() = {Nothing, Nothing, Nothing, Nothing}

    ''' <summary>
    ''' Per-light settings, indices 0..3, written by SetLight.
    ''' </summary>
    Dim PitExit As Boolean() = New Boolean(3) {}
    Dim PitExitDelay As Integer() = New Integer(3) {}
    Dim PitExitLoop As Integer() = New Integer(3) {}
    Dim PitExitIO As Integer() = New Integer(3) {}
    Dim PitExitManual As Boolean() = New Boolean(3) {}

    ''' <summary>
    ''' Holds one entry per transponder ID; see AddToTransponderRetryList.
    ''' </summary>
    Dim TransponderRetryList As New List(Of TransponderSet) ' Set transponder to send.

#End Region

#Region "Orbits Logic"
    ' Orbits Logic
    Dim PurpleCK As Boolean = True
    Dim GreenCK As Boolean = True
    Dim YellowCK As Boolean = True
    Dim RedCK As Boolean = True
    Dim WhiteCK As Boolean = True
    Dim FinishCK As Boolean = True
    Dim BlueCK As Boolean = False

    ''' <summary>
    ''' When True, each SendFlag records a retry entry.
    ''' </summary>
    Dim ResendFlags As Boolean = True
    Dim WhiteFlagLaps As Integer = 2
    Dim OTLBSingleCar As Boolean = False

    ''' <summary>
    ''' OrbitsFlag and OrbitsFlagOld start different, so RunLoop broadcasts once on its first pass.
    ''' </summary>
    Public OrbitsFlagLock As New Object
    Public OrbitsFlag As String = "u"
    Public OrbitsFlagOld As String = "a"
    Public OrbitsLaps As String = "0"
    Public OrbitsLapsOld As String = "9"

#End Region

#Region "Forced Setting"
    ' Self explanatory.
    Public ForceSet As String = ""
#End Region

#Region "Single Cars"
    ' Instance of single Car.
    Dim WhiteFlagList As New List(Of RfTransponder)
    Dim FinishFlagList As New List(Of RfTransponder)
    Dim SingleFlagList As New List(Of SingleFlag)

    Private Class SingleFlag
        Private _Trans As RfTransponder
        Private _Flag As OnboardFeed.Flag

        Public ReadOnly Property Trans As RfTransponder
            Get
                Return _Trans
            End Get
        End Property

        Public ReadOnly Property Flag As OnboardFeed.Flag
            Get
                Return _Flag
            End Get
        End Property

        Public Sub New(ByVal Trans As RfTransponder, ByVal Flag As OnboardFeed.Flag)
            Me._Flag = Flag
            Me._Trans = Trans
        End Sub
    End Class

#End Region

#Region "Add/Remove Loop/IO"
    ' Add/remove Loops and IO's control.
    Private Class SetupDevice
        ''' <summary>
        ''' Nothing in _Loop or _IOTerminal selects a narrower ConnectDevice overload; both Nothing
        ''' disconnects the device.
        ''' </summary>
        Public _Device As Device
        Public _Loop As [Loop]
        Public _IOTerminal As IOTerminal

        Public Sub New(ByVal _D As Device, ByVal _L As [Loop], ByVal _I As IOTerminal)
            Me._Device = _D
            Me._Loop = _L
            Me._IOTerminal = _I
        End Sub
    End Class

    Dim DeviceUpdateList As New List(Of SetupDevice)
    Dim DeviceUpdateListSyncLock As New Object

    Private Class TempIOTerminal
        ''' <summary>
        ''' MaxValue is the default ID when none is given.
        ''' </summary>
        Public ID As UInt32 = UInt32.MaxValue
        Public Name As String = ""
        Public Description As String = ""
    End Class
    Dim IOAddList As New List(Of TempIOTerminal)
    Dim IORemoveList As New List(Of TempIOTerminal)
    Dim IOListSyncLock As New Object

#Disable Warning IDE0052 ' Remove unread private members
    Private Class TempLoop
        Public ID As UInt32 = UInt32.MaxValue
        Public Name As String = ""
        Public Description As String = ""
        Public TwoWayID As UInt32 = UInt32.MaxValue
    End Class
    Dim LoopAddList As New List(Of TempLoop)
    Dim LoopRemoveList As New List(Of TempLoop)
    Dim LoopListSyncLock As New Object
#Enable Warning IDE0052 ' Remove unread private members


#End Region

#Region "Light Control Setting"

    ' for each color setting.
    Private Timeouts() As Byte = {31, 31, 31, 31, 31, 31, 31, 31}
    ' Color Timout must be less than 31 or the default 10 will be used.
    ' Flag Brightness 0 to 7 0 = turned off
    Private Brightness() As Byte = {8, 8, 8, 8, 8, 8, 8, 8}
    ' System Sport Setting.
    Private SetSportNumber As Byte = 255
    Private SetSportNumberOld As Byte = 255
    Private SetSportNumberSyncLock As New Object

#End Region

# Region "Class Retry System"
    ''' <summary>
    ''' _LastRun starts at creation, so the first resend comes at least a second after the original
    ''' send. _RetryCount counts resends, and the entry is dropped once it passes 4.
    ''' </summary>
    Private Class TransponderSet
        Public _Transponder As RfTransponder
        Public _Flag As OnboardFeed.Flag
        Public _RetryCount As Integer = 0
        Public _LastRun As Date
        Public Sub New(ByVal Transponder As RfTransponder, ByVal SetFlag As OnboardFeed.Flag)
            Me._Transponder = Transponder
            Me._Flag = SetFlag
            Me._LastRun = Now
        End Sub
    End Class
#End Region

#Region "CAN Message"
    ''' <summary>
    ''' Shared by all outgoing flags; SendFlag cycles it through 0..7.
    ''' </summary>
    Private _messageSequenceNumber As Byte
    Public CurrentBrightness As OnboardFeed.FlagBrightness
    Private _currentFlag As OnboardFeed.Flag
#End Region

End Class
