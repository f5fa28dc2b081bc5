' Stand-in for the MYLAPS X2 SDK (MylapsSDK), which no package registry here serves: the enums that
' the SDK's native-library class MylapsSDK.MylapsSDKLibrary holds, with only the values FenteTia and
' SelviBex use, plus the update value the stand-in's server needs to report a change.
Namespace MylapsSDK
    Public NotInheritable Class MylapsSDKLibrary
        Private Sub New()
        End Sub

        ''' <summary>
        ''' ResultUpdate is 4, the type X2Connection does not forward: data sent again rather than new.
        ''' </summary>
        Public Enum MDP_NOTIFY_TYPE
            MDP_NOTIFY_ADDITION = 1
            MDP_NOTIFY_UPDATE = 2
            Notify_OnDriverDeleted = 3
            ResultUpdate = 4
            Notify_OnAllDriversDeleted = 5
        End Enum

        Public Enum MTAOBJECTDATA
            MDO_SYSTEMSETUP
            MDO_LOOP
            MDO_COMPETITOR
            MDO_TRANSPONDER
            MDO_RFTRANSPONDER
            MDO_DEVICE
            MDO_IOTERMINAL
        End Enum

        Public Enum MTAEVENTDATA
            MED_PASSING
            MED_PASSINGTRIGGER
            MED_LOOPTRIGGER
            MED_RFTRANSPONDER_GPSINFO
            MED_RFTRANSPONDER_SPEEDINFO
            MED_CANMESSAGE
            MED_GENERIC
            MED_TRANSPONDERSTATUS
            MED_IOEVENT
            MED_IOSTATUS
        End Enum

        Public Enum CONNECTIONSTATE
            CS_DISCONNECTED_BY_USER
            CS_DISCONNECTED_ERROR_CONNECTING
            CS_DISCONNECTED_ERROR_CONNECTING_FAILED
            CS_ESTABLISHED_AUTHENTICATING
            CS_DISCONNECTED_AUTHENTICATION_FAILED
            CS_STREAMING
            CS_DISCONNECTED_RECEIVING_FAILED
            CS_DISCONNECTED_RECONNECTING
        End Enum
    End Class
End Namespace
