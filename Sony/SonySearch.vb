' Wraps the synchronous CALLALIO discovery so that it returns an ArrayList of DeviceProfile
' values. The constructor binds sync_discovery_callback into a delegate and sets the adapter
' address to 0.0.0.0. Trova passes both to SyncDiscover, which hands each found device to the
' callback, and each device is appended to Lista. Lista is never cleared, so repeated Trova calls
' on one instance accumulate results.
Imports Sony.CALLALIO.Discovery.ATDCV
Imports Sony.CALLALIO.Discovery
Imports Sony.CALLALIO.CommonDef

Public Class SonySearch
    Private sync_delegate_ As CallbackSyncDiscover
    Private cb_param_ As IntPtr = IntPtr.Zero
    Private adapter_ip_ As IpAddress = New IpAddress()
    Private Lista As ArrayList = New ArrayList

    Private Function dump_adapter_info(ByVal profile As AdapterProfile) As String
        Return profile.ip_addr_.ToString
    End Function

    Private Function dump_device_info(ByVal profile As DeviceProfile) As String
        ' Builds one tab-separated line of MAC, IP, name, serial, version and adapter address,
        ' ending in CRLF.
        Return profile.network_info_.mac_addr_.ToString & _
            vbTab & profile.connect_info_.ip_addr_.ToString & _
            vbTab & System.Convert.ToString(profile.general_info_.name_) & _
            "     " & vbTab & System.Convert.ToString(profile.general_info_.serial_) & _
            " " & vbTab & System.Convert.ToString(profile.general_info_.version_) & _
            "     " & vbTab & System.Convert.ToString(profile.adapter_ip_addr_) & vbCrLf
    End Function

    Public Sub New()
        ' CreateDelegate binds by method name, so renaming sync_discovery_callback makes
        ' construction fail at run time.
        sync_delegate_ = DirectCast([Delegate].CreateDelegate(GetType(CallbackSyncDiscover), Me, "sync_discovery_callback"), CallbackSyncDiscover)
        adapter_ip_.init()
        adapter_ip_.Parse("0.0.0.0")
    End Sub

    Private Function sync_discovery_callback(ByRef profile As DeviceProfile, ByVal param As IntPtr) As Boolean
        Lista.Add(profile)
        Return True
    End Function

    Public Function Trova() As ArrayList
        ' Trova returns whatever the callback added to Lista; ercode does not affect the result.
        Dim ercode As CALLALIO_ERROR = SyncDiscover(adapter_ip_, sync_delegate_, cb_param_)
        Return Lista
    End Function
End Class
