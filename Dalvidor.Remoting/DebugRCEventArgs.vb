''' <summary>
''' Serializable event data that pairs a text parameter with an integer index, both fixed at
''' construction. RemoteControlEventsWrapper.DebugHandler raises it as OnDebug.
''' </summary>
<System.Serializable()> Public Class DebugRCEventArgs
    Inherits EventArgs
    Dim _param As String
    Dim _index As Integer
    Public Sub New(ByVal param As String, ByVal index As Integer)
        _index = index
        _param = param
    End Sub
    ReadOnly Property Index() As Integer
        Get
            Return _index
        End Get
    End Property
    ReadOnly Property Param() As String
        Get
            Return _param
        End Get
    End Property
End Class
