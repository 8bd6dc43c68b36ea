Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Dalvidor.SorgenteVideo

''' <summary>
''' The Demo camera: a live source that needs no device. Avvia draws a moving picture with the
''' camera name and the time eight times a second; LeggiImmagine gives a copy of the last frame.
''' </summary>
Public Class DemoPlayJ
    Implements ICameraIP

    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements ICameraIP.OnError
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements ICameraIP.OnLog
    Public Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs) Implements ICameraIP.OnImgCallback
    Public Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs) Implements ICameraIP.OnChangeState

    Private Const Larghezza As Integer = 640
    Private Const Altezza As Integer = 480
    Private _index As Integer
    Private _row As DataRow
    Private _altro As Object
    Private _stato As New CamStateStruct(enCamState.disconnesso, 0, 125, 0)
    Private _frame As Bitmap = Nothing
    Private _nFrame As Integer = 0
    Private ReadOnly _lock As New Object
    Private WithEvents _timer As New Timers.Timer(125)
    Private ReadOnly _rec As New Registrazione(Me)

    Public Sub New(ByVal index As Integer, ByVal cameraInfo As DataRow, ByVal altro As Object)
        _index = index
        _row = cameraInfo
        _altro = altro
    End Sub

#Region "Main"
    Public Sub Avvia() Implements ICameraIP.Avvia
        Disegna()
        _stato = New CamStateStruct(enCamState.play, 8, 125, 0)
        _timer.Start()
    End Sub

    Public Sub Riavvia() Implements ICameraIP.Riavvia
        _timer.Stop()
        Avvia()
    End Sub

    Private Sub _timer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles _timer.Elapsed
        Try
            Disegna()
            RaiseEvent OnImgCallback(Me, New ImgCallbackEventArgs)
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "DemoPlayJ", 0))
        End Try
    End Sub

    ''' <summary>
    ''' A gradient that shifts, a ball bouncing across it, the camera name and the time.
    ''' </summary>
    Private Sub Disegna()
        _nFrame += 1
        Dim bmp As New Bitmap(Larghezza, Altezza, Imaging.PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            Using sfondo As New LinearGradientBrush(New Rectangle(0, 0, Larghezza, Altezza), Color.FromArgb(20, 40, (_nFrame * 4) Mod 200), Color.FromArgb(0, 120, 60), LinearGradientMode.ForwardDiagonal)
                g.FillRectangle(sfondo, 0, 0, Larghezza, Altezza)
            End Using
            Dim x As Integer = Math.Abs((_nFrame * 12) Mod (2 * (Larghezza - 80)) - (Larghezza - 80))
            Dim y As Integer = Math.Abs((_nFrame * 7) Mod (2 * (Altezza - 80)) - (Altezza - 80))
            g.FillEllipse(Brushes.Orange, x, y, 80, 80)
            Using fnt As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Pixel)
                g.DrawString(CameraName, fnt, Brushes.White, 10, 10)
                g.DrawString(Now.ToString("dd/MM/yyyy HH:mm:ss"), fnt, Brushes.Yellow, 10, Altezza - 34)
            End Using
        End Using
        Dim vecchio As Bitmap
        SyncLock _lock
            vecchio = _frame
            _frame = bmp
        End SyncLock
        If vecchio IsNot Nothing Then vecchio.Dispose()
    End Sub

    Public Function LeggiImmagine() As Bitmap Implements ICameraIP.LeggiImmagine
        Return LeggiImmagine(New Size(Larghezza, Altezza))
    End Function

    ''' <summary>
    ''' A new bitmap the caller owns, black until the first frame is drawn.
    ''' </summary>
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements ICameraIP.LeggiImmagine
        SyncLock _lock
            If _frame Is Nothing Then Return New Bitmap(size.Width, size.Height)
            Return New Bitmap(_frame, size)
        End SyncLock
    End Function

    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements ICameraIP.getFrame
        Return New SVGlobali.VideoFrame(LeggiImmagine())
    End Function

    Public Function DrawFrame(ByVal g As IntPtr, ByVal dimens As Size) As Boolean Implements ICameraIP.DrawFrame
        Return False
    End Function

    Public Function GetPnlSett() As Control Implements ICameraIP.GetPnlSett
        Return New pnlImpostazioni With {.CameraRow = _row}
    End Function

    Public Function GetPnlPTZ() As Control Implements ICameraIP.GetPnlPTZ
        Return Nothing
    End Function

    Public Function AvviaRec() As Boolean Implements ICameraIP.AvviaRec
        Return _rec.Avvia()
    End Function

    Public Function StopRec() As Object Implements ICameraIP.StopRec
        Return _rec.Ferma()
    End Function

    Public Function AvviaLive() As Boolean Implements ICameraIP.AvviaLive
        Avvia()
        Return True
    End Function

    Public Function StopLive() As Boolean Implements ICameraIP.StopLive
        _timer.Stop()
        _stato = New CamStateStruct(enCamState.disconnesso, 0, 125, 0)
        Return True
    End Function

    Public Sub ShowPropWindow() Implements ICameraIP.ShowPropWindow
    End Sub

    ''' <summary>
    ''' StartCamera and StopCamera start and stop the frames; other commands mean nothing here.
    ''' </summary>
    Public Sub Comando(ByVal cmd As Object) Implements ICameraIP.Comando
        If CStr(cmd) = "StartCamera" Then Avvia()
        If CStr(cmd) = "StopCamera" Then StopLive()
    End Sub
#End Region

#Region "Properties"
    Public Property camState() As CamStateStruct Implements ICameraIP.camState
        Get
            Return _rec.Stato(_stato)
        End Get
        Set(ByVal value As CamStateStruct)
            _stato = value
        End Set
    End Property

    Public ReadOnly Property CameraName() As String Implements ICameraIP.CameraName
        Get
            Return Dalvidor.DB.TypeCheck.CNullS(_row("CAMERA_NAME"))
        End Get
    End Property

    Public ReadOnly Property CameraID() As Integer Implements ICameraIP.CameraID
        Get
            Return Dalvidor.DB.TypeCheck.CNullI(_row("CAMERA_ID"))
        End Get
    End Property

    Public Property CameraRow() As DataRow Implements ICameraIP.CameraRow
        Get
            Return _row
        End Get
        Set(ByVal value As DataRow)
            _row = value
        End Set
    End Property

    Public Property TextEnable() As Boolean Implements ICameraIP.TextEnable
    Public Property Altro() As Object Implements ICameraIP.Altro
        Get
            Return _altro
        End Get
        Set(ByVal value As Object)
            _altro = value
        End Set
    End Property

    Public ReadOnly Property Index() As Integer Implements ICameraIP.Index
        Get
            Return _index
        End Get
    End Property

    Public Property RECORDING_ID() As Guid Implements ICameraIP.RECORDING_ID
    Public Property ShowOrigSize() As Boolean Implements ICameraIP.ShowOrigSize

    Public ReadOnly Property Width() As Integer Implements ICameraIP.Width
        Get
            Return Larghezza
        End Get
    End Property

    Public ReadOnly Property Height() As Integer Implements ICameraIP.Height
        Get
            Return Altezza
        End Get
    End Property

    Public ReadOnly Property CodecID() As Integer Implements ICameraIP.CodecID
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property MAC_IP() As String Implements ICameraIP.MAC_IP
        Get
            Return Dalvidor.DB.TypeCheck.CNullS(_row("MAC"))
        End Get
    End Property

    Public Property inCiclico() As Boolean Implements ICameraIP.inCiclico

    Public ReadOnly Property Caratteristiche() As CaratteristicheStruct Implements ICameraIP.Caratteristiche
        Get
            Return New CaratteristicheStruct(Dalvidor.DB.TypeCheck.CNullS(_row("PRODUCT_ID")))
        End Get
    End Property
#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        _rec.Ferma()
        _timer.Stop()
        _timer.Dispose()
        SyncLock _lock
            If _frame IsNot Nothing Then _frame.Dispose()
            _frame = Nothing
        End SyncLock
    End Sub
End Class
