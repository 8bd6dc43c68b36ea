Imports System.IO
Imports Dalvidor.DB.TypeCheck

''' <summary>
''' What every camera class has in common: the four events (raised by the derived classes through
''' the Solleva* helpers), the camera row and the values read from it, the state (CambiaStato raises
''' OnChangeState on a change) with the rec flag of the shared Registrazione, the recording, and the
''' latest picture of the cameras that keep it as a Bitmap (_immagine under _blocco, released by
''' Dispose after Arresta; NuovoJpeg and FotogrammaJpeg for those that receive JPEG pictures). A
''' camera overrides what it does otherwise.
''' </summary>
Public MustInherit Class TelecameraBase
    Implements ICameraIP

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Protected _camState As CamStateStruct
    Protected ReadOnly _blocco As New Object
    Protected _immagine As Bitmap
    Private _jpeg As Byte()
    Private _ultimo As DateTime
    Private ReadOnly _rec As Registrazione
    Private ReadOnly _index As Integer

    Protected Sub New(ByVal index As Integer, ByVal row As DataRow, ByVal altro As Object)
        _index = index
        CameraRow = row
        Me.Altro = altro
        _rec = New Registrazione(Me)
    End Sub

    Protected Sub SollevaOnError(ByVal e As CamErrorEventArgs)
        RaiseEvent OnError(Me, e)
    End Sub

    Protected Sub SollevaOnLog(ByVal e As CamLogEventArgs)
        RaiseEvent OnLog(Me, e)
    End Sub

    Protected Sub SollevaOnImgCallback()
        RaiseEvent OnImgCallback(Me, New ImgCallbackEventArgs)
    End Sub

    Protected Overridable Sub CambiaStato(ByVal stato As enCamState)
        If _camState.stato = stato Then Return
        _camState.stato = stato
        RaiseEvent OnChangeState(Me, New CamCambiaStatoEventArgs(CameraID, CameraName, stato))
    End Sub

    ''' <summary>
    ''' A JPEG picture received: decoded into _immagine, kept with its time for FotogrammaJpeg, its
    ''' rate into camState, then the play state and OnImgCallback.
    ''' </summary>
    Protected Sub NuovoJpeg(ByVal jpeg As Byte())
        Dim bmp As Bitmap
        Using ms As New MemoryStream(jpeg), img As Image = Image.FromStream(ms)
            bmp = New Bitmap(img)
        End Using
        Dim ora As DateTime = Now
        SyncLock _blocco
            If _immagine IsNot Nothing Then _immagine.Dispose()
            _immagine = bmp
            _jpeg = jpeg
            _camState.msFrameEvery = (ora - _ultimo).TotalMilliseconds
            _camState.framerate = CInt(1000 / _camState.msFrameEvery)
            _camState.ImmLength = jpeg.Length
            _ultimo = ora
        End SyncLock
        CambiaStato(enCamState.play)
        SollevaOnImgCallback()
    End Sub

    ''' <summary>
    ''' The latest JPEG as received, an empty frame before the first.
    ''' </summary>
    Protected Function FotogrammaJpeg(ByVal serie As Guid) As SVGlobali.VideoFrame
        SyncLock _blocco
            If _immagine Is Nothing Then Return New SVGlobali.VideoFrame
            Return New SVGlobali.VideoFrame(_jpeg, _immagine.Width, _immagine.Height, _ultimo.ToFileTime, serie)
        End SyncLock
    End Function

#Region "Main"
    Public MustOverride Sub Avvia() Implements ICameraIP.Avvia
    Public MustOverride Sub Riavvia() Implements ICameraIP.Riavvia

    ''' <summary>
    ''' A copy of the latest picture, Nothing before the first one.
    ''' </summary>
    Public Overridable Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock _blocco
            If _immagine Is Nothing Then Return Nothing
            Return New Bitmap(_immagine)
        End SyncLock
    End Function

    ''' <summary>
    ''' The latest picture scaled to size, or a picture saying the camera is not connected.
    ''' </summary>
    Public Overridable Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock _blocco
            If _immagine Is Nothing Then Return Utility.create_BMP(size, CameraName & " non collegata")
            Return Utility.ResizeImage(_immagine, size.Width, size.Height, CameraName)
        End SyncLock
    End Function

    Public Overridable Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements ICameraIP.getFrame
        Return New SVGlobali.VideoFrame(LeggiImmagine())
    End Function

    Public Function DrawFrame(ByVal g As IntPtr, ByVal dimens As Size) As Boolean Implements ICameraIP.DrawFrame
        Return False
    End Function

    Public Overridable Function GetPnlSett() As Control Implements ICameraIP.GetPnlSett
        Return Nothing
    End Function

    Public Overridable Function GetPnlPTZ() As Control Implements ICameraIP.GetPnlPTZ
        Return Nothing
    End Function

    Public Overridable Function AvviaRec() As Boolean Implements ICameraIP.AvviaRec
        Return _rec.Avvia()
    End Function

    Public Overridable Function StopRec() As Object Implements ICameraIP.StopRec
        Return _rec.Ferma()
    End Function

    Public Overridable Function AvviaLive() As Boolean Implements ICameraIP.AvviaLive
        Return True
    End Function

    Public Overridable Function StopLive() As Boolean Implements ICameraIP.StopLive
        Return True
    End Function

    Public Sub ShowPropWindow() Implements ICameraIP.ShowPropWindow
    End Sub

    Public Overridable Sub Comando(ByVal cmd As Object) Implements ICameraIP.Comando
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The camera's own state, with the rec flag while Registrazione records.
    ''' </summary>
    Public Property camState() As CamStateStruct Implements ICameraIP.camState
        Get
            Return _rec.Stato(_camState)
        End Get
        Set(ByVal value As CamStateStruct)
            _camState = value
        End Set
    End Property

    Public ReadOnly Property CameraName() As String Implements ICameraIP.CameraName
        Get
            Return CNullS(CameraRow("CAMERA_NAME"))
        End Get
    End Property

    Public ReadOnly Property CameraID() As Integer Implements ICameraIP.CameraID
        Get
            Return CNullI(CameraRow("CAMERA_ID"))
        End Get
    End Property

    Public Property CameraRow() As DataRow Implements ICameraIP.CameraRow
    Public Property TextEnable() As Boolean Implements ICameraIP.TextEnable
    Public Property Altro() As Object Implements ICameraIP.Altro
    Public Property RECORDING_ID() As Guid Implements ICameraIP.RECORDING_ID
    Public Property ShowOrigSize() As Boolean Implements ICameraIP.ShowOrigSize
    Public Property inCiclico() As Boolean Implements ICameraIP.inCiclico

    Public ReadOnly Property Index() As Integer Implements ICameraIP.Index
        Get
            Return _index
        End Get
    End Property

    Public Overridable ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            SyncLock _blocco
                Return If(_immagine Is Nothing, 0, _immagine.Width)
            End SyncLock
        End Get
    End Property

    Public Overridable ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            SyncLock _blocco
                Return If(_immagine Is Nothing, 0, _immagine.Height)
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property CodecID() As Integer Implements ICameraIP.CodecID
        Get
            Return 0
        End Get
    End Property

    Public Overridable ReadOnly Property MAC_IP() As String Implements ICameraIP.MAC_IP
        Get
            Return CNullS(CameraRow("MAC"))
        End Get
    End Property

    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(CNullS(CameraRow("PRODUCT_ID")))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Closes the recording, stops the camera (Arresta) and releases the latest picture.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _rec.Ferma()
        Arresta()
        SyncLock _blocco
            If _immagine IsNot Nothing Then _immagine.Dispose()
            _immagine = Nothing
        End SyncLock
    End Sub

    Protected MustOverride Sub Arresta()
End Class
