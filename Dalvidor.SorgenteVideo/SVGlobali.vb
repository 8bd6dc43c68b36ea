' Holds process-wide settings and state shared by the video classes, such as the codec name
' RecodingVideo passes to its AVI writer. It also converts a remote camera state into local state
' flags and defines the frame and zoom structures passed between components.
Imports System.Drawing
Public Class SVGlobali

    Public Shared ForceIPCamere As String = String.Empty
    Public Shared ConnectTo As String = String.Empty

    Private Shared m_RemoteMediaFileProxy As Dalvidor.Remoting.IRemoteMediaFile
    Public Shared Property RemoteMediaFileProxy() As Dalvidor.Remoting.IRemoteMediaFile
        Get
            Return m_RemoteMediaFileProxy
        End Get
        Set(ByVal value As Dalvidor.Remoting.IRemoteMediaFile)
            m_RemoteMediaFileProxy = value
        End Set
    End Property
    ''' <summary>
    ''' Codec name given to the AVIWriter by RecodingVideo and included in its error log.
    ''' </summary>
    Public Shared codec As String = "FFDS"
    Public Shared minRec As Integer = 10
    Public Shared DelRecs As New ArrayList
    Public Shared vp As VideoProvider = Nothing
    Public Shared va As VideoProvider = Nothing
    Public Shared vm As VideoProvider = Nothing
    Public Shared vr As VideoProvider = Nothing
    Public Shared vs As VideoProvider = Nothing
    Public Shared vd As VideoProvider = Nothing
    Public Shared vq As VideoProvider = Nothing

    ''' <summary>
    ''' Maps remote play and rec onto the local playS, recS and disconnessoS flags; perso is cleared
    ''' in every case. Example: remote play Or rec with local disconnessoS Or perso gives playS Or
    ''' recS.
    ''' </summary>
    Public Shared Function SetFromRemoteState(ByVal remState As enCamState, ByVal locCamState As enCamState) As enCamState
        ' As a side effect, camChange in the remote state sets the global isHddFault.
        Dalvidor.DB.Globali.isHddFault = (remState And enCamState.camChange) = enCamState.camChange
        If (remState And enCamState.play) = 0 Then
            locCamState = locCamState Or enCamState.disconnessoS
        Else
            locCamState = locCamState And Not enCamState.disconnessoS And Not enCamState.perso
        End If
        If (remState And enCamState.play) = enCamState.play Then
            locCamState = locCamState Or enCamState.playS
        Else
            locCamState = locCamState And Not enCamState.playS And Not enCamState.perso
        End If
        If (remState And enCamState.rec) = enCamState.rec Then
            locCamState = locCamState Or enCamState.recS
        Else
            locCamState = locCamState And Not enCamState.recS
        End If
        Return locCamState
    End Function
    '''<Summary>
    ''' tipo frame ricevuto.
    '''</Summary>
    Public Structure VideoFrame
        Public Frame() As Byte
        Public width As Integer
        Public height As Integer
        Public tempo As Long
        Public imFrame As Bitmap
        Public serie As Guid
        ''' <summary>
        ''' Only the six-argument constructor sets currentPosition; the other constructors leave it
        ''' 0.
        ''' </summary>
        Public currentPosition As Long
        Public Sub New(ByVal frame() As Byte, ByVal width As Integer, ByVal height As Integer, ByVal tempo As Long, ByVal serie As Guid, ByVal currentPosition As Long)
            Me.Frame = frame
            Me.width = width
            Me.height = height
            Me.tempo = tempo
            Me.serie = serie
            Me.currentPosition = currentPosition
        End Sub
        Public Sub New(ByVal frame() As Byte, ByVal width As Integer, ByVal height As Integer, ByVal tempo As Long, ByVal serie As Guid)
            Me.Frame = frame
            Me.width = width
            Me.height = height
            Me.tempo = tempo
            Me.serie = serie
        End Sub
        ''' <summary>
        ''' Bitmap-only frame: the byte array stays Nothing and the numeric fields stay 0.
        ''' </summary>
        Public Sub New(ByVal imFrame As Bitmap)
            Me.imFrame = imFrame
        End Sub
    End Structure
    '''<Summary>
    ''' Stuttura utilizzato per lo zoom sulle camere.
    ''' (agganciato all'evento tendina "stampa")
    '''</Summary>
    Public Structure ZoomStr
        Public Rettangolo As Rectangle
        Public Enabled As Boolean
        Public high As Boolean
    End Structure
End Class
