Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports AviFile
Imports Dalvidor.Remoting

''' <summary>
''' The media server of the playback, served by CamereService over remoting (ServerTerminal) and
''' read by PlaybackCTL through SVGlobali.RemoteMediaFileProxy. Each recorded file opened gets a
''' Guid. VideoFrameUpdate decodes the next frame into top-down BGR24 rows (padded to 4 bytes, as the
''' DIB that PlaybackCTL prepares) and moves on; with waitDraw it moves on without the pixels.
''' CurrentPosition is the last frame decoded, GotoPosition names the next one.
''' </summary>
Public Class RemoteMediaFile
    Inherits MarshalByRefObject
    Implements IRemoteMediaFile

    ''' <summary>FFmpeg's CodecID of the recorded frames (JPEG pictures).</summary>
    Private Const CODEC_ID_MJPEG As Integer = 8

    ''' <summary>
    ''' Per-file state of one open recording. successivo is the index of the next frame to decode,
    ''' from 0 to CountFrames, and it is changed only under SyncLock on this object.
    ''' </summary>
    Private Class Media
        Public avi As AviManager
        Public video As VideoStream
        Public successivo As Long
        Public timebase As Double
        Public durata As Long
    End Class

    ''' <summary>
    ''' Maps each Guid handed out by ApriFile to its open file. The dictionary is locked only while
    ''' looking up, adding or removing, so calls on different files do not wait for each other.
    ''' </summary>
    Private ReadOnly aperti As New Dictionary(Of Guid, Media)

    ''' <summary>The one object served lives as long as the server.</summary>
    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' The Dictionary indexer throws KeyNotFoundException for an id that was never opened or has
    ''' already been disposed, so every per-id member except MediaExists fails on such an id.
    ''' </summary>
    Private Function Trova(ByVal id As Guid) As Media
        SyncLock aperti
            Return aperti(id)
        End SyncLock
    End Function

    ''' <summary>duration: the recording's seconds, its length in time.</summary>
    Public Function ApriFile(ByVal path As String, ByVal duration As Long) As Guid Implements IRemoteMediaFile.ApriFile
        ' A duration of 0 or less leaves durata unset, and LengthTime then derives the length from
        ' the frame count.
        Dim m As New Media With {.avi = New AviManager(path, True), .durata = duration}
        m.video = m.avi.GetVideoStream()
        ' Seconds per frame. For example, 10 frames per second gives 0.1, and 25 gives 0.04.
        m.timebase = 1 / m.video.FrameRate
        Dim id As Guid = Guid.NewGuid
        SyncLock aperti
            aperti(id) = m
        End SyncLock
        Return id
    End Function

    Public Function MediaExists(ByVal id As Guid) As Boolean Implements IRemoteMediaFile.MediaExists
        SyncLock aperti
            Return aperti.ContainsKey(id)
        End SyncLock
    End Function

    Public Sub Dispose(ByVal id As Guid) Implements IRemoteMediaFile.Dispose
        Dim m As Media = Nothing
        SyncLock aperti
            ' The entry is removed first so that no new call can find it. A second Dispose with
            ' the same id finds nothing and does nothing.
            If aperti.TryGetValue(id, m) Then aperti.Remove(id)
        End SyncLock
        If m IsNot Nothing Then
            ' Closing under the file's lock waits for any VideoFrameUpdate or GotoPosition already
            ' running on it.
            SyncLock m
                m.avi.Close()
            End SyncLock
        End If
    End Sub

    ''' <summary>Answers while the server is reachable; through the proxy it throws when it is not.</summary>
    Public Sub TestConnection() Implements IRemoteMediaFile.TestConnection
    End Sub

    ''' <summary>The server has no window.</summary>
    Public Sub ShowForm() Implements IRemoteMediaFile.ShowForm
    End Sub

    Public Sub Rewind(ByVal id As Guid) Implements IRemoteMediaFile.Rewind
        ' After this call, the next VideoFrameUpdate decodes frame 0.
        GotoPosition(id, 0)
    End Sub

    Public Sub GotoPosition(ByVal id As Guid, ByVal pos As Long) Implements IRemoteMediaFile.GotoPosition
        Dim m As Media = Trova(id)
        SyncLock m
            ' The position is clamped to the range 0 to CountFrames. With 100 frames, a pos of 150
            ' becomes 100 and the next update reports FileCompleted, while a pos of -5 becomes 0.
            m.successivo = Math.Max(0, Math.Min(pos, m.video.CountFrames))
        End SyncLock
    End Sub

    Public Function VideoFrameUpdate(ByVal id As Guid, Optional ByVal waitDraw As Boolean = False) As VideoInfo Implements IRemoteMediaFile.VideoFrameUpdate
        Dim m As Media = Trova(id)
        ' MediaLength is filled in even when the file is already finished.
        Dim vi As New VideoInfo With {.MediaLength = m.video.CountFrames}
        SyncLock m
            If m.successivo >= m.video.CountFrames Then
                vi.FileCompleted = True
            Else
                ' With waitDraw the bitmap is never read, so vByte, len, width and height stay
                ' unset and isDecoded is not set to True, but the position still advances by one.
                If Not waitDraw Then
                    Using bmp As Bitmap = m.video.GetBitmap(CInt(m.successivo))
                        Dim dati As BitmapData = bmp.LockBits(New Rectangle(Point.Empty, bmp.Size), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
                        ' Stride includes the row padding. For example, a width of 321 at 3 bytes
                        ' per pixel gives 963 bytes, padded to 964, so 240 rows take 231,360
                        ' bytes.
                        ReDim vi.vByte(dati.Stride * bmp.Height - 1)
                        Marshal.Copy(dati.Scan0, vi.vByte, 0, vi.vByte.Length)
                        bmp.UnlockBits(dati)
                        vi.width = bmp.Width
                        vi.height = bmp.Height
                    End Using
                    vi.len = vi.vByte.Length
                    vi.isDecoded = True
                End If
                ' Advancing after decoding is what makes the next call return the following frame,
                ' so repeated calls play the file through.
                m.successivo += 1
            End If
            ' This is the frame just returned. Before the first decode, successivo is 0 and the
            ' position is still reported as 0.
            vi.CurrentPosition = CInt(Math.Max(0, m.successivo - 1))
        End SyncLock
        Return vi
    End Function

    Public Property videoTimebase(ByVal id As Guid) As Double Implements IRemoteMediaFile.videoTimebase
        Get
            Return Trova(id).timebase
        End Get
        Set(ByVal value As Double)
            ' Changing the timebase also changes LengthTime for files opened without a duration.
            Trova(id).timebase = value
        End Set
    End Property

    Public ReadOnly Property HasAudio(ByVal id As Guid) As Boolean Implements IRemoteMediaFile.HasAudio
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HasVideo(ByVal id As Guid) As Boolean Implements IRemoteMediaFile.HasVideo
        Get
            ' An id that is not open gives False instead of throwing, because of the short-circuit
            ' AndAlso.
            Return MediaExists(id) AndAlso Trova(id).video.CountFrames > 0
        End Get
    End Property

    Public ReadOnly Property Width(ByVal id As Guid) As Integer Implements IRemoteMediaFile.Width
        Get
            Return Trova(id).video.Width
        End Get
    End Property

    Public ReadOnly Property Height(ByVal id As Guid) As Integer Implements IRemoteMediaFile.Height
        Get
            Return Trova(id).video.Height
        End Get
    End Property

    ''' <summary>The recordings have no sound.</summary>
    Public ReadOnly Property NumChannels(ByVal id As Guid) As Integer Implements IRemoteMediaFile.NumChannels
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property AudioDepth(ByVal id As Guid) As Integer Implements IRemoteMediaFile.AudioDepth
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property Frequency(ByVal id As Guid) As Integer Implements IRemoteMediaFile.Frequency
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property OriginalVideoFormat(ByVal id As Guid) As Integer Implements IRemoteMediaFile.OriginalVideoFormat
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property CurrentPosition(ByVal id As Guid) As Long Implements IRemoteMediaFile.CurrentPosition
        Get
            Dim m As Media = Trova(id)
            SyncLock m
                ' Successive values of successivo, 0, 1 and 2, report positions 0, 0 and 1.
                Return Math.Max(0, m.successivo - 1)
            End SyncLock
        End Get
    End Property

    ''' <summary>Frames.</summary>
    Public ReadOnly Property Length(ByVal id As Guid) As Long Implements IRemoteMediaFile.Length
        Get
            Return Trova(id).video.CountFrames
        End Get
    End Property

    ''' <summary>Seconds: the recording's duration given to ApriFile, else frames by timebase.</summary>
    Public ReadOnly Property LengthTime(ByVal id As Guid) As Long Implements IRemoteMediaFile.LengthTime
        Get
            Dim m As Media = Trova(id)
            ' When no duration was given, 250 frames at a timebase of 0.04 give 10 seconds.
            If m.durata > 0 Then Return m.durata
            Return CLng(m.video.CountFrames * m.timebase)
        End Get
    End Property

    Public ReadOnly Property Codec_ID(ByVal id As Guid) As Integer Implements IRemoteMediaFile.Codec_ID
        Get
            ' The value is the same for every id and does not depend on the file's actual stream.
            Return CODEC_ID_MJPEG
        End Get
    End Property

    Public ReadOnly Property Codec_Name(ByVal id As Guid) As String Implements IRemoteMediaFile.Codec_Name
        Get
            Return "mjpeg"
        End Get
    End Property
End Class
