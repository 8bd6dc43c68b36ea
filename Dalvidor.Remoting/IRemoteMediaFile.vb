''' <summary>
''' Remote contract for opened media keyed by Guid: ApriFile takes a path and a duration and returns
''' the id that every other member except TestConnection and ShowForm takes, and Dispose(id) is the
''' matching per-id call. The default property is HasAudio, so indexing an instance with a Guid
''' reads that flag. VideoFrameUpdate returns a VideoInfo, a serializable class that crosses
''' remoting as a copy. Its public fields hold the frame size, positions and raw bytes, and its
''' IntPtr fields are addresses valid only in the process that filled them.
''' </summary>
Public Interface IRemoteMediaFile
    Property videoTimebase(ByVal id As Guid) As Double
    Sub TestConnection()
    Function ApriFile(ByVal path As String, ByVal duration As Long) As Guid
    Function MediaExists(ByVal id As Guid) As Boolean
    Sub ShowForm()
    Sub Rewind(ByVal id As Guid)
    Sub GotoPosition(ByVal id As Guid, ByVal pos As Long)
    Sub Dispose(ByVal id As Guid)

    Default ReadOnly Property HasAudio(ByVal id As Guid) As Boolean
    ReadOnly Property HasVideo(ByVal id As Guid) As Boolean
    ReadOnly Property Width(ByVal id As Guid) As Integer
    ReadOnly Property Height(ByVal id As Guid) As Integer
    ReadOnly Property NumChannels(ByVal id As Guid) As Integer
    ReadOnly Property AudioDepth(ByVal id As Guid) As Integer
    ReadOnly Property Frequency(ByVal id As Guid) As Integer
    ReadOnly Property OriginalVideoFormat(ByVal id As Guid) As Integer
    ReadOnly Property CurrentPosition(ByVal id As Guid) As Long
    ReadOnly Property Length(ByVal id As Guid) As Long
    ReadOnly Property LengthTime(ByVal id As Guid) As Long

    ReadOnly Property Codec_ID(ByVal id As Guid) As Integer
    ReadOnly Property Codec_Name(ByVal id As Guid) As String

    Function VideoFrameUpdate(ByVal id As Guid, Optional ByVal waitDraw As Boolean = False) As VideoInfo

End Interface

<System.Serializable()> <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Assert, Name:="FullTrust")> Public Class VideoInfo
    Public isDecoded As Boolean = False
    Public vframe As IntPtr
    Public vByte() As Byte
    Public width As Integer
    Public height As Integer
    Public len As Integer
    Public MediaLength As Long
    Public CurrentPosition As Integer
    Public OriginalVideoFormat As Integer
    Public vPacket_data As IntPtr
    Public FileCompleted As Boolean = False
End Class
