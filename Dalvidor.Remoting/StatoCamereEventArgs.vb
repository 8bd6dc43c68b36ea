''' <summary>
''' Serializable event data for one camera: an integer id, a name and an untyped state, all set once
''' in the constructor. The state object must itself be serializable for these args to cross
''' remoting through CameraEventsWrapper.
''' </summary>
<System.Serializable()> Public Class StatoCamereEventArgs
    Inherits EventArgs
    Dim _camName As String
    Dim _camID As Integer
    Dim _camState As Object
    Public Sub New(ByVal cameraID As Integer, ByVal cameraName As String, ByVal cameraState As Object)
        _camID = cameraID
        _camName = cameraName
        _camState = cameraState
    End Sub

    ReadOnly Property CameraID() As Integer
        Get
            Return _camID
        End Get
    End Property

    ReadOnly Property CameraName() As String
        Get
            Return _camName
        End Get
    End Property

    ReadOnly Property CameraState() As Object
        Get
            Return _camState
        End Get
    End Property
End Class
