Imports System.Net
Imports System.Net.Sockets
Public Module PRIRIMEXNetwork
    ''' <summary>
    ''' The first IPv4 address of this machine's name, or the loopback address when it has none.
    ''' </summary>
    Function Network_MyIPv4() As IPAddress
        For Each Address As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
            If Address.AddressFamily = AddressFamily.InterNetwork Then Return Address
        Next
        Return IPAddress.Loopback
    End Function
End Module
