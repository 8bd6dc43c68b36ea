''' <summary>
''' A MarshalByRefObject relay: remote code calls its three handler methods, and each one re-raises
''' its argument as the matching local event. Returning Nothing from InitializeLifetimeService gives
''' it no lease, so remote references to it never expire.
''' </summary>
Public Class CameraEventsWrapper
    Inherits MarshalByRefObject
    Public Event MessageReceived As MessageReceivedDel
    Public Event OnLogErr As LogErrDelegate
    Public Event StatoCamere As StatoCamereDelegate
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Sub MessageReceivedHandler(ByVal message As MessageStruct)
        RaiseEvent MessageReceived(message)
    End Sub
    Public Sub LogErrHandler(ByVal e As LogErrEventArgs)
        RaiseEvent OnLogErr(e)
    End Sub
    Public Sub StatoCamereHandler(ByVal e As StatoCamereEventArgs)
        RaiseEvent StatoCamere(e)
    End Sub
End Class
