' Wraps the FFmpeg codec open and close calls behind one shared lock, and defines the
' event-argument classes for recoding progress, camera state changes and file deletion. The class
' constructor registers the FFmpeg formats and codecs once, before any shared member runs. The
' open and close calls take the same lock, so they never run at the same time on different
' threads. Both return -1 when a managed exception escapes the native call.
Imports System.Runtime.InteropServices
Imports Tao.FFmpeg
Imports System.Threading

Public Class FFMPegUtils


    ''' <summary>
    ''' The single shared lock object that both codec wrappers take, so codec opens and closes run
    ''' one at a time across all threads.
    ''' </summary>
    Shared obj As Object = New Object
    ''' <summary>
    ''' Runs once, before the first use of any shared member, so registration comes before any codec
    ''' is opened; On Error Resume Next ignores any registration error so type initialization does
    ''' not throw.
    ''' </summary>
    Shared Sub New()
        On Error Resume Next
        Tao.FFmpeg.FFmpeg.av_register_all()
    End Sub
    ''' <summary>
    ''' Has no body; calling it only forces the shared constructor, and so FFmpeg registration, to
    ''' run at a chosen moment.
    ''' </summary>
    Public Shared Sub Init()

    End Sub

    Public Shared Function avcodec_open(ByRef pAVCodecContext As IntPtr, ByVal pAVCodec As IntPtr) As Integer
        Try
            Dim red As Integer
            SyncLock obj
                red = Tao.FFmpeg.FFmpeg.avcodec_open(pAVCodecContext, pAVCodec)
                ' The pause happens while the lock is still held, so consecutive open or close
                ' calls start at least 10 ms apart.
                Thread.Sleep(10)
            End SyncLock
            Return red
        Catch ex As Exception
            ' A managed exception from the call becomes -1, so callers check one integer result
            ' for both FFmpeg errors and exceptions.
            Return -1
        End Try
    End Function
    Public Shared Function chiudi_codec(ByVal pAVCodecContext As IntPtr) As Integer
        Try

            Dim red As Integer = 0
            SyncLock obj
                red = Tao.FFmpeg.FFmpeg.avcodec_close(pAVCodecContext)
                Thread.Sleep(10)
            End SyncLock
            Return red
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class

''' <summary>
''' Carries a file name with the current and final frame numbers, so a handler can work out
''' progress, for example frame 50 of 200.
''' </summary>
Public Class RecodingEventArgs
    Inherits EventArgs

    Private _fname As String
    Private _frameAttuale As Integer
    Private _framefinale As Integer


    Public ReadOnly Property fname() As String
        Get

            Return _fname

        End Get

    End Property

    Public ReadOnly Property frameAttuale() As Integer
        Get

            Return _frameAttuale

        End Get

    End Property

    Public ReadOnly Property framefinale() As Integer
        Get

            Return _framefinale

        End Get

    End Property


    Public Sub New(ByVal fname As String, ByVal frameAttuale As Integer, ByVal framefinale As Integer)

        _fname = fname
        _frameAttuale = frameAttuale
        _framefinale = framefinale

    End Sub

End Class

<Serializable()> _
Public Class CamCambiaStatoEventArgs
    Inherits EventArgs

    Private _camName As String
    Private _camID As Integer
    Private _camState As enCamState
    Private _dbChange As Boolean

    ''' <summary>
    ''' dbChange defaults to False when the caller leaves it out.
    ''' </summary>
    Public Sub New(ByVal cameraID As Integer, ByVal cameraName As String, ByVal cameraState As enCamState, Optional ByVal dbChange As Boolean = False)

        _camID = cameraID
        _camName = cameraName
        _camState = cameraState
        _dbChange = dbChange

    End Sub

    Public ReadOnly Property CameraID() As Integer
        Get

            Return _camID

        End Get

    End Property

    Public ReadOnly Property CameraName() As String
        Get

            Return _camName

        End Get

    End Property

    Public ReadOnly Property CameraState() As enCamState
        Get

            Return _camState

        End Get

    End Property

    Public ReadOnly Property DbChange() As Boolean
        Get

            Return _dbChange

        End Get

    End Property

End Class


''' <summary>
''' Raggruppa le informazioni relative a un File multimediale che sta venendo cancellato perché troppo vecchio
''' </summary>
<Serializable()> _
Public Class FileDelEventArgs
    Inherits EventArgs

    Private _filename As String

    ''' <summary>
    ''' Costruttore dell'oggetto
    ''' </summary>
    ''' <param name="filename">il nome del file che si sta cancellando</param>
    Public Sub New(ByVal filename As String)

        _filename = filename

    End Sub

    ''' <summary>
    ''' Ottiene il nome del file che si sta cancellando
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get

            Return _filename

        End Get

    End Property


End Class
