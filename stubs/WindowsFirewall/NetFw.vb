' Stand-in for the Windows Firewall COM classes (HNetCfg.FwMgr and HNetCfg.FWOpenPort) that
' WindowsFirewall.OpenPort creates. There is no COM and no Windows Firewall here: creating
' either class fails, and OpenPort logs the failure as it does for any firewall error.
Public Class NetFwMgr
    Public Sub New()
        Throw New PlatformNotSupportedException("Windows Firewall non disponibile")
    End Sub
End Class

Public Class NetFwOpenPort
    Public Sub New()
        Throw New PlatformNotSupportedException("Windows Firewall non disponibile")
    End Sub
End Class
