''' <summary>
''' Starts the HHNet library when the class is first used, registers a handler for its messages, and
''' re-raises each message as a shared event for subscribers.
''' </summary>
Public Class DorriraFunc
    ''' <summary>
    ''' Holding the delegate in a shared field keeps it alive for as long as the library may call
    ''' it.
    ''' </summary>
    Private Shared MessageCallbackD As HHNetInterface.MessageNotifyCallback
    Public Shared Event MessageNotifyCallbackEvent(ByVal wParam As UShort, ByVal lParam As UInteger)
    Shared Sub New()
        '初始化库
        On Error Resume Next
        HHNetInterface.HHNET_Startup(IntPtr.Zero, 100, 0, 0, 0, Nothing)
        '设置处理消息的函数
        MessageCallbackD = New HHNetInterface.MessageNotifyCallback(AddressOf fMessageNotifyCallback)
        HHNetInterface.HHNET_MessageCallback((MessageCallbackD))
    End Sub
    ''' <summary>
    ''' Calling this empty method forces the shared constructor to run.
    ''' </summary>
    Public Shared Sub Init()

    End Sub
    Public Shared Function fMessageNotifyCallback(ByVal wParam As UShort, ByVal lParam As UInteger) As Integer
        RaiseEvent MessageNotifyCallbackEvent(wParam, lParam)
    End Function
End Class
