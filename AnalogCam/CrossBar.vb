' Opens one DirectShow capture device and shares it in time across up to four crossbar inputs. On
' each accepted frame it switches the crossbar to the next enabled input and raises NewFrame for
' the input the frame came from. A timer clears the waitRaise throttle, so switches are spaced at
' least one interval apart. The constructor starts capture at once, and
' AnalogCamProvider.videoDevices must already be filled. StopCamera sets inStop, disposes the
' timer, raises StopChannels, then stops the device.
Imports System.Threading
Imports AForge.Video.DirectShow
Imports System.Timers
Imports Dalvidor.DB


Public Class CrossBar

    Public Event NewFrame(ByVal sender As Object, ByVal eventArgs As AForge.Video.NewFrameEventArgs)
    Public Event StopChannels(ByVal sender As Object)

    Public WithEvents videoSource1 As VideoCaptureDevice
    Public AnalogIndex As Integer = 0        'Indice di scansione dei canali analogici
    ''' <summary>
    ''' Crossbar input currently selected on the device, in the range 0 to 3.
    ''' </summary>
    Private selCanale As Integer = 0
    Private inStop As Boolean = False
    ''' <summary>
    ''' Four flags, for indices 0 to 3, all enabled by the constructor. An index outside that range
    ''' throws.
    ''' </summary>
    Private _canali(3) As Boolean


    Default Public Property Canali(ByVal i As Integer) As Boolean
        Get
            Return _canali(i)
        End Get
        Set(ByVal value As Boolean)
            _canali(i) = value
        End Set
    End Property

    ''' <summary>
    ''' True while a switch is waiting for the device to settle. Frames that arrive meanwhile are
    ''' dropped.
    ''' </summary>
    Private waitRaise As Boolean = False
    Private WithEvents tmrRefreshPB As New System.Timers.Timer(200)  'Se utilizzo il frame dello stream impostare un intervallo pari al frame rate, le immagini sono comunque aggiornate dalla videocamera
    Public Sub New(ByVal AnalogIndex As Integer)
        Try
            _canali(0) = True
            _canali(1) = True
            _canali(2) = True
            _canali(3) = True

            Me.AnalogIndex = AnalogIndex 'Indice sorgente analogica

            tmrRefreshPB.AutoReset = True
            ' Interval in milliseconds. Values of 9 or less keep the 200 ms default.
            Dim i As Integer = CStrI(Imposta.Item("crossbarW"))
            If i > 9 Then tmrRefreshPB.Interval = i

            Avvia()
            tmrRefreshPB.Start()
        Catch ex As Exception
            ShowInLog("CrossBar-New()", ex, "Sistema", "AnalogCam")
        End Try
    End Sub

    Private Sub Avvia()
        Try
            inStop = False
            ' With no device at this index, videoSource1 stays Nothing and no frames arrive.
            If AnalogCamProvider.videoDevices.Count > AnalogIndex Then 'e se ne ho una analogica
                videoSource1 = New VideoCaptureDevice(AnalogCamProvider.videoDevices(AnalogIndex).MonikerString)
                videoSource1.DesiredFrameSize = AnalogCamLiveJ._vSize
                videoSource1.DesiredFrameRate = 10
                videoSource1.Start()
            End If
        Catch ex As Exception
            ShowInLog("CrossBar-Avvia()", ex, "Sistema", "AnalogCam")
        End Try
    End Sub

    Private Sub tmrRefreshPB_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmrRefreshPB.Elapsed
        waitRaise = False
    End Sub

    Private Sub videoSource1_NewFrame(ByVal sender As Object, ByVal eventArgs As AForge.Video.NewFrameEventArgs) Handles videoSource1.NewFrame
        Try
            If waitRaise = False AndAlso inStop = False Then
                waitRaise = True
                Dim tro As Boolean = False
                ' Example: with selCanale 1 and inputs 0 and 1 disabled, the loop tries 2, which
                ' is enabled, and stops there. If every input is disabled, it comes back to 1 with
                ' tro False, and nothing is raised.
                Dim ini As Integer = selCanale
                Do
                    'Scorre i 4 canali disponibili e cerca il primo abilitato, se non trova altri a true esce comunque con l'ultimo
                    selCanale += 1
                    If selCanale > 3 Then selCanale = 0
                    tro = Canali(selCanale)
                Loop Until tro = True Or selCanale = ini
                If tro = True AndAlso inStop = False Then
                    ' A switch command is sent only when the input actually changes.
                    If selCanale <> ini Then
                        videoSource1.SetCrossBarChannel = selCanale
                    End If

                    ' The sender is the integer input index, not this object.
                    RaiseEvent NewFrame(ini, eventArgs)    'Non leggo il canale che sto mandando, ma quello precedente
                    ' When only one input is enabled, no switch is pending, so every frame passes
                    ' without waiting for the timer.
                    If selCanale = ini Then
                        '--------Se non devo mandare comandi allora posso ripristinare--------
                        waitRaise = False
                    End If

                End If
            End If
        Catch ex As Exception
            ShowInLog("CrossBar-videoSource1_NewFrame()", ex, "Sistema", "AnalogCam")
        End Try
    End Sub

    ''' <summary>
    ''' inStop is set first so that frames arriving during shutdown are ignored. The timer is
    ''' disposed and Avvia is not called again, so this object cannot be restarted.
    ''' </summary>
    Public Sub StopCamera()
        Try
            inStop = True
            tmrRefreshPB.Stop()
            tmrRefreshPB.Dispose()
            RaiseEvent StopChannels(Me)
            If (Not videoSource1 Is Nothing) AndAlso videoSource1.IsRunning Then
                ' WaitForStop blocks until the capture thread has ended.
                videoSource1.SignalToStop()
                videoSource1.WaitForStop()
            End If
        Catch ex As Exception
            ShowInLog("CrossBar-StopCamera()", ex, "Sistema", "AnalogCam")
        End Try
    End Sub

End Class
