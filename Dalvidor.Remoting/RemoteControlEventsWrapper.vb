''' <summary>
''' A MarshalByRefObject relay for the four events of IGetRemoteControl: each public handler
''' re-raises its argument as the matching local event. Returning Nothing from
''' InitializeLifetimeService gives it an infinite lease, so remote references to it do not expire.
''' </summary>
Public Class RemoteControlEventsWrapper
    Inherits MarshalByRefObject
    Public Event OnPanelNotify As PanelNotifyDelegate
    Public Event OnUpdate As UpdateDelegate
    Public Event OnDebug As DebugDelegate
    Public Event OnLogErr As LogErrDelegate

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Sub PanelNotifyHandler(ByVal e As PanelNotifyEventArgs)
        RaiseEvent OnPanelNotify(e)
    End Sub
    Public Sub UpdateHandler(ByVal e As UpdateRCEventArgs)
        RaiseEvent OnUpdate(e)
    End Sub
    Public Sub DebugHandler(ByVal e As DebugRCEventArgs)
        RaiseEvent OnDebug(e)
    End Sub
    Public Sub LogErrHandler(ByVal e As LogErrEventArgs)
        RaiseEvent OnLogErr(e)
    End Sub
End Class
