' Finds the local host name and collects its IPv4 addresses as strings. ip_list is sized for every
' address the name resolves to, but only IPv4 ones fill it from index 0, so entries at ip_count
' and above stay Nothing.
Imports System.Net
Imports System.Net.Sockets

Friend Class class_Network
    Public host_name As String = ""         ' HostName
    Public ip_count As Integer = 0          ' IP Address Count
    Public ip_list() As String              ' ip address list

    Public Sub New()
        Dim ipAddresses() As IPAddress
        Dim hostEntry As IPHostEntry
        Dim count As Integer = 0

        host_name = Dns.GetHostName()
        hostEntry = Dns.GetHostEntry(host_name)
        ipAddresses = Dns.GetHostAddresses(host_name)
        count = ipAddresses.Length

        If count > 0 Then
            ReDim ip_list(count - 1)
            For i = 0 To count - 1
                If ipAddresses(i).AddressFamily = AddressFamily.InterNetwork Then
                    ip_list(ip_count) = ipAddresses(i).ToString()
                    ip_count += 1
                End If
            Next
        End If
    End Sub

End Class
