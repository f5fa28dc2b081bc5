' Stand-in for the MYLAPS X2 SDK (MylapsSDK.OnboardFeed), which no package registry here serves: the
' onboard-feed flag messages sent to the RF transponders in the cars, and the messages they send back.
' A flag travels as a CAN message of type 336 whose data bytes are flag, brightness, timeout, sector,
' personal and sequence number; a transponder answers with type 496 plus that sequence number.
Imports MylapsSDK.Objects

Namespace MylapsSDK.OnboardFeed
    ''' <summary>
    ''' Some flags have two or three names. Enum.ToString picks among them by a binary search over
    ''' the declaration order, so each value's names are ordered to make it print as the name Form1
    ''' expects: WarmUpLap, ChequeredFlag, and the plain colour for the others.
    ''' </summary>
    Public Enum Flag As Byte
        Unknown = 0
        Green = 1
        GreenFlag = 1
        YellowSector1 = 2
        Yellow = 2
        DoubleYellow = 3
        YellowCrossed = 3
        Red = 4
        RedFlag = 4
        WhiteSlower = 5
        White = 5
        Finish = 6
        ChequeredFlag = 6
        Checkered = 6
        BlueFlag = 7
        Blue = 7
        Purple = 8
        EndOfSession = 8
        WarmUpLap = 8
        Check = 9
        Black = 10
    End Enum

    ''' <summary>
    ''' Brightness runs from 0, which is off, to 7.
    ''' </summary>
    Public Enum FlagBrightness As Byte
        Off = 0
    End Enum

    Public Class OnboardFeedFlag
        Friend Const MessageType As UInt16 = 336
        Public Property TransponderId As UInt32
        Public Property Flag As Flag
        Public Property MessageSequenceNumber As Byte
        Public Property Personal As Byte
        Public Property Sector As Byte
        Public Property Brightness As Byte
        Public Property Timeout As Byte

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As ReceivedOnboardFeedMessage)
            Dim d As Byte() = message.Message.Data
            TransponderId = message.TransponderId
            Flag = CType(d(0), Flag)
            Brightness = d(1)
            Timeout = d(2)
            Sector = d(3)
            Personal = d(4)
            MessageSequenceNumber = d(5)
        End Sub

        Friend Function ToMessage() As CANMessage
            Return New CANMessage With {.TransponderId = TransponderId, .Id = MessageType, .IsOnboardFeedMessage = True,
                .Data = {CByte(Flag), Brightness, Timeout, Sector, Personal, MessageSequenceNumber}}
        End Function

        Friend Function Text() As String
            Return String.Format("flag {0}, brightness {1}, timeout {2}, sector {3}, personal {4}, seq {5}", Flag, Brightness, Timeout, Sector, Personal, MessageSequenceNumber)
        End Function
    End Class

    Public Class ReceivedOnboardFeedMessage
        Friend ReadOnly Message As CANMessage

        Public Sub New(ByVal message As CANMessage)
            Me.Message = message
        End Sub

        Public ReadOnly Property Type As UInt16
            Get
                Return Message.Id
            End Get
        End Property

        Public ReadOnly Property TransponderId As UInt32
            Get
                Return Message.TransponderId
            End Get
        End Property
    End Class

    ''' <summary>
    ''' An acknowledgement, types 496 to 511; the type less 496 is the sequence number it answers.
    ''' </summary>
    Public Class OnboardFeedAck
        Friend Const FirstType As UInt16 = 496

        Public Sub New(ByVal message As ReceivedOnboardFeedMessage)
        End Sub
    End Class
End Namespace
