''' <summary>
''' Serializable notification holding an integer event code and a byte array, both read-only. Within
''' one process the array is kept as passed, without a copy.
''' </summary>
<System.Serializable()> Public Class PanelNotifyEventArgs
    Inherits EventArgs
    Dim _iEvent As Integer
    Dim _data() As Byte
    Public Sub New(ByVal iEvent As Integer, ByVal data() As Byte)
        _iEvent = iEvent
        _data = data
    End Sub
    ReadOnly Property iEvent() As Integer
        Get
            Return _iEvent
        End Get
    End Property
    ReadOnly Property Param() As Byte()
        Get
            Return _data
        End Get
    End Property
End Class
