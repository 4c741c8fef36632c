Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Friend Class CommonUtils

    ''' <summary>The unicast addresses of this machine's network interfaces that are up.</summary>
    Public Shared Function LocalIPs(ByVal includeLoopback As Boolean, ByVal includeIPv6 As Boolean) As IEnumerable(Of IPAddress)
        Return From nic In NetworkInterface.GetAllNetworkInterfaces
               Where nic.OperationalStatus = OperationalStatus.Up
               From address In nic.GetIPProperties.UnicastAddresses
               Select ip = address.Address
               Where (includeLoopback OrElse Not IPAddress.IsLoopback(ip)) AndAlso
                     (includeIPv6 OrElse ip.AddressFamily = AddressFamily.InterNetwork)
    End Function

End Class
