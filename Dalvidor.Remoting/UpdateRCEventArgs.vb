''' <summary>
''' Serializable update data pairing an integer type code with a byte array. It is raised through
''' RemoteControlEventsWrapper.UpdateHandler, and the array is kept as passed, without a copy.
''' </summary>
<System.Serializable()> Public Class UpdateRCEventArgs
    Inherits EventArgs
    Dim _param() As Byte
    Dim _type As Integer
    Public Sub New(ByVal type As Integer, ByVal param() As Byte)
        _type = type
        _param = param
    End Sub
    ReadOnly Property Type() As Integer
        Get
            Return _type
        End Get
    End Property
    ReadOnly Property Param() As Byte()
        Get
            Return _param
        End Get
    End Property
End Class
