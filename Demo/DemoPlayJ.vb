Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Dalvidor.SorgenteVideo

''' <summary>
''' The Demo camera: a live source that needs no device. Avvia draws a moving picture with the
''' camera name and the time eight times a second; LeggiImmagine gives a copy of the last frame.
''' </summary>
Public Class DemoPlayJ
    Inherits TelecameraBase

    Private Const Larghezza As Integer = 640
    Private Const Altezza As Integer = 480
    Private _nFrame As Integer = 0
    Private WithEvents _timer As New Timers.Timer(125)

    Public Sub New(ByVal index As Integer, ByVal cameraInfo As DataRow, ByVal altro As Object)
        MyBase.New(index, cameraInfo, altro)
        _camState = New CamStateStruct(enCamState.disconnesso, 0, 125, 0)
    End Sub

#Region "Main"
    Public Overrides Sub Avvia()
        Disegna()
        _camState = New CamStateStruct(enCamState.play, 8, 125, 0)
        _timer.Start()
    End Sub

    Public Overrides Sub Riavvia()
        _timer.Stop()
        Avvia()
    End Sub

    Private Sub _timer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles _timer.Elapsed
        Try
            Disegna()
            SollevaOnImgCallback()
        Catch ex As Exception
            SollevaOnError(New CamErrorEventArgs(ex, "DemoPlayJ", 0))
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
            SyncLock Win32.GDI.Testo
                Using fnt As New Font("Arial", 20, FontStyle.Bold, GraphicsUnit.Pixel)
                    g.DrawString(CameraName, fnt, Brushes.White, 10, 10)
                    g.DrawString(Now.ToString("dd/MM/yyyy HH:mm:ss"), fnt, Brushes.Yellow, 10, Altezza - 34)
                End Using
            End SyncLock
        End Using
        Dim vecchio As Bitmap
        SyncLock _blocco
            vecchio = _immagine
            _immagine = bmp
        End SyncLock
        If vecchio IsNot Nothing Then vecchio.Dispose()
    End Sub

    Public Overrides Function LeggiImmagine() As Bitmap
        Return LeggiImmagine(New Size(Larghezza, Altezza))
    End Function

    ''' <summary>
    ''' A new bitmap the caller owns, black until the first frame is drawn.
    ''' </summary>
    Public Overrides Function LeggiImmagine(ByVal size As Size) As Bitmap
        SyncLock _blocco
            If _immagine Is Nothing Then Return New Bitmap(size.Width, size.Height)
            Return New Bitmap(_immagine, size)
        End SyncLock
    End Function

    Public Overrides Function GetPnlSett() As Control
        Return New pnlImpostazioni With {.CameraRow = CameraRow}
    End Function

    Public Overrides Function AvviaLive() As Boolean
        Avvia()
        Return True
    End Function

    Public Overrides Function StopLive() As Boolean
        _timer.Stop()
        _camState = New CamStateStruct(enCamState.disconnesso, 0, 125, 0)
        Return True
    End Function

    ''' <summary>
    ''' StartCamera and StopCamera start and stop the frames; other commands mean nothing here.
    ''' </summary>
    Public Overrides Sub Comando(ByVal cmd As Object)
        If CStr(cmd) = "StartCamera" Then Avvia()
        If CStr(cmd) = "StopCamera" Then StopLive()
    End Sub
#End Region

#Region "Properties"
    Public Overrides ReadOnly Property Width() As Integer
        Get
            Return Larghezza
        End Get
    End Property

    Public Overrides ReadOnly Property Height() As Integer
        Get
            Return Altezza
        End Get
    End Property
#End Region

    Protected Overrides Sub Arresta()
        _timer.Stop()
        _timer.Dispose()
    End Sub
End Class
