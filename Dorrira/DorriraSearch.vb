' Discovers cameras on the local network through the native HHNet search and turns each reply into
' one Hashtable per video channel. Trova starts the search with a callback delegate and then
' sleeps so replies can arrive through ServerFindCallback, which appends to Lista and uses
' duplicati to skip IDs already seen. The constructor has to run first, because it initializes
' DorriraFunc and creates the delegate, and keeping the delegate in a field keeps it alive while
' native code may call it. Results accumulate per instance, so reusing one instance also returns
' its earlier finds.
Imports System.Collections
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Net.NetworkInformation
Imports Dalvidor.DB
Imports System.Runtime.InteropServices
Imports Dalvidor.SorgenteVideo
Imports Dorrira.HHNetInterface

Public Class DorriraSearch


    Private errCode As HHERR_CODE
    Private qf As New DorriraFunc
    Private ServerFindCallbackD As CallbackServerFind
    Private Lista As New ArrayList
    Private duplicati As New Hashtable
    Public Sub New()
        DorriraFunc.Init()
        ServerFindCallbackD = New CallbackServerFind(AddressOf ServerFindCallback)
    End Sub
    Public Function Trova() As ArrayList
        errCode = HHNET_SearchAllServer(7000, ServerFindCallbackD)


        ' If the search does not start, the list comes back at once, empty for a new instance.
        If errCode = HHERR_CODE.HHERR_SUCCESS Then
            Thread.Sleep(9300)
        End If
        Return Lista
    End Function
    Public Sub ServerFindCallback(ByVal nDeviceType As DVS_MACHINE_TYPE, ByVal pDeviceName As StringBuilder, ByVal pIP As StringBuilder, _
                                ByVal macAddr As IntPtr, ByVal wPortWeb As UInt16, ByVal wPortListen As UInt16, _
                                ByVal pSubMask As StringBuilder, ByVal pGateway As StringBuilder, ByVal pMultiAddr As StringBuilder,
                                ByVal pDnsAddr As StringBuilder, ByVal wMultiPort As UInt16, ByVal nChannelNum As Integer,
                                ByVal nFindCount As Integer, ByVal dwDeviceID As UInteger)

        ' Replies with a find count of zero carry no device and are ignored.
        If nFindCount = 0 Then
            Return
        End If

        ' m(5) declares six bytes, the length of a MAC address copied from the native pointer.
        Dim m(5) As Byte
        Marshal.Copy(macAddr, m, 0, m.Length)

        Dim link As Hashtable
        For n As Integer = 1 To nChannelNum
            link = New Hashtable
            link("IP") = pIP.ToString
            link("ModelName") = nDeviceType.ToString
            link("VideoServerID") = link("IP")

            ' A single-channel device is keyed by its bare IP, while a multi-channel one gets
            ' IP:webport:channel, e.g. three channels on web port 80 give IP:80:0, IP:80:1 and
            ' IP:80:2.
            If nChannelNum > 1 Then
                link("VideoServerID") = link("IP") & ":" & wPortWeb & ":" & (n - 1).ToString
            End If

            ' Repeated IDs and entries with an empty model name are skipped, and the partly filled
            ' link is discarded.
            If duplicati(link("VideoServerID")) Is Nothing AndAlso
                Not String.IsNullOrEmpty(link("ModelName")) Then
                duplicati(link("VideoServerID")) = link("VideoServerID")
                link("Marca") = "Dorrira"
                link("HostName") = pDeviceName.ToString 'compara da qua in poi
                link("Mac") = Globali.GetHexMacAddress(m)
                link("HPort") = wPortWeb
                link("VPort") = wPortListen
                link("SubMask") = pSubMask.ToString
                link("Gateway") = pGateway.ToString
                link("MultiCastIp") = pMultiAddr.ToString
                link("DnsAddr") = pDnsAddr.ToString
                link("MPort") = wMultiPort
                link("nChannelNum") = nChannelNum
                link("DeviceID") = dwDeviceID
                ' Stored zero-based, one less than the loop counter n.
                link("Channel") = n - 1
                link("ProductID") = "Dorrira"
                Lista.Add(link)
            End If
        Next

    End Sub

End Class
