Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Public Class NetworkHelper

    ''' <summary>
    ''' The IPv4 address of the first working network interface that is not loopback. Throws when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetBestLocalIPAddress() As String
        For Each ni As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If ni.OperationalStatus = OperationalStatus.Up AndAlso ni.NetworkInterfaceType <> NetworkInterfaceType.Loopback Then
                For Each a As UnicastIPAddressInformation In ni.GetIPProperties().UnicastAddresses
                    If a.Address.AddressFamily = AddressFamily.InterNetwork Then Return a.Address.ToString()
                Next
            End If
        Next
        Throw New Exception("No local IP address found")
    End Function

End Class
