' Plays back a recorded video file through TaoMediaPlayer.MediaFile and shows it on a
' DoubleBufferControl, or hands it out as bitmaps and raw frames. Decoded frames reach
' media_RawDataCallback, which converts them from YUV420P to BGR24 with FFmpeg swscale into one
' unmanaged buffer (vBuffer, published as pbuf). That buffer is then pushed to the control through
' RefreshPB or rendered into per-size bitmaps by LeggiImmagine. immInLettura guards those native
' buffers between the callback, LeggiImmagine and FreeResource, and _inPlaying serializes creating
' and closing the media. Stop sets _stopping and releases the scaler buffers before closing the
' media, so callbacks arriving meanwhile are ignored.
Imports System.Threading
Imports System.Web
Imports System.Web.Caching

Imports Dalvidor.SorgenteVideo.Win32
Imports Dalvidor.SorgenteVideo.TaoMediaPlayer
Imports Tao.FFmpeg
Imports Dalvidor
Imports Dalvidor.SorgenteVideo.SVGlobali


Public Class Playback
    Implements IPlayback

    ''' <summary>
    ''' Used by RefreshPB to re-enter itself on the control's UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub dgRefreshPB()

    Public Event OnUpgradeTimes(ByVal sender As Object, ByVal e As EventArgs) Implements IPlayback.OnUpgradeTimes
    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Implements IPlayback.OnError
    Public Event OnFilePlayComplete(ByVal sender As Object) Implements IPlayback.OnFilePlayComplete
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Implements IPlayback.OnLog
    Public Event OnCurrentPos(ByVal sender As Object, ByVal e As CamPlayEventArgs) Implements IPlayback.OnCurrentPos

    ''' <summary>
    ''' Replaced by each fresh Play and set to Nothing by Disconnetti, so every use checks for
    ''' Nothing first.
    ''' </summary>
    Private WithEvents media As TaoMediaPlayer.MediaFile

    ''' <summary>
    ''' Key of the HttpRuntime.Cache entry that throttles LeggiImmagine; a new Guid from the
    ''' constructor, replaced when SetControl receives a Guid.
    ''' </summary>
    Private id As Guid

    ''' <summary>
    ''' Raw object given to the constructor or Altro; when it is the Boolean True, Play passes True
    ''' to media.Play and RawDataCallback queues packet bytes for getFrame.
    ''' </summary>
    Private _pbRet As Object
    ''' <summary>
    ''' Stays Nothing when _pbRet is a Guid, a Boolean, a zero handle or any other unsupported type.
    ''' </summary>
    Private _pb As DoubleBufferControl = Nothing
    Private _testo As String
    ''' <summary>
    ''' stato is tested both by flag bits (the position setters) and by exact value (FileCompleted,
    ''' RefreshPB).
    ''' </summary>
    Private _playState As PlayStateStruct = New PlayStateStruct
    ''' <summary>
    ''' Wall-clock time of the file's start; CurrentTime and EndTime add media seconds to it.
    ''' </summary>
    Private _beginTime As Date
    Private _realEndTime As Date
    Private _textEnable As Boolean = True

    Private t As Date = Now

    ''' <summary>
    ''' Auto-reset event, initially signaled, used as a lock over rgbFrame, swsContext, vBuffer,
    ''' pbuf and dib; whoever gets it must Set it again or later waits time out.
    ''' </summary>
    Private immInLettura As New Threading.AutoResetEvent(True)
    ''' <summary>
    ''' Points to vBuffer after a successful conversion; Zero before the first frame, after a
    ''' conversion error and after stop, and LeggiImmagine renders nothing while it is Zero.
    ''' </summary>
    Private pbuf As System.IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Byte count of the last vResolution packet; LeggiImmagine requires it to be above zero.
    ''' </summary>
    Private len As UInteger
    Private dwWidth As UInteger
    Private dwHeight As UInteger
    ''' <summary>
    ''' Set after each converted frame and cleared when LeggiImmagine renders it, so a new bitmap is
    ''' built only for a new frame.
    ''' </summary>
    Private immDispon As Boolean = False
    Private dib As New BITMAPINFO

    ''' <summary>
    ''' rgbFrame's picture planes point into vBuffer, and swsContext converts at unchanged size; all
    ''' three are created lazily on the first frame and released by FreeResource.
    ''' </summary>
    Private rgbFrame As IntPtr = IntPtr.Zero
    Private swsContext As IntPtr = IntPtr.Zero
    Private vBuffer As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Set when a frame is converted and cleared on each 65 ms timer tick, so at most one frame per
    ''' tick is converted and drawn; others only update position.
    ''' </summary>
    Private waitDraw As Boolean = False
    Private WithEvents tmrRefreshPB As New Timers.Timer(65) 'real time
    Private _ip As String = String.Empty
    Public _disableIsComplete As Boolean = False


    ''' <summary>
    ''' Holds at most one VideoFrame, because the callback clears it before adding, so getFrame
    ''' always gets the newest frame.
    ''' </summary>
    Private videoQueue As New ArrayList()
    ''' <summary>
    ''' Manual-reset event signaled by the callback after queueing a frame and reset by getFrame
    ''' after its wait.
    ''' </summary>
    Private waitNewFrame As New ManualResetEvent(False)

    ''' <summary>
    ''' Keyed by the requested Size; holds the last Bitmap LeggiImmagine rendered at that size,
    ''' disposed when replaced and in Dispose.
    ''' </summary>
    Private CurrImage As New Hashtable

    ''' <summary>
    ''' Lifetime in milliseconds of the throttling cache entry; GetMsFrameRate keeps it at 150, 200,
    ''' 250, 300 or 350.
    ''' </summary>
    Private _msFrameRate As Integer = 150

    Private _fpath As String = String.Empty
    ''' <summary>
    ''' Auto-reset, initially signaled; Play waits only 1 ms for it before creating media,
    ''' Disconnetti up to 1000 ms before closing it.
    ''' </summary>
    Private _inPlaying As New AutoResetEvent(True)
    ''' <summary>
    ''' Playback rate; reset to 1 on each fresh Play and shown in overlay text.
    ''' </summary>
    Private velocita As Double = 1
    ''' <summary>
    ''' True while Stop or Dispose run, so RawDataCallback returns at once instead of touching
    ''' buffers being freed.
    ''' </summary>
    Private _stopping As Boolean = False

#Region "proprieta pubbliche"
#Region "datetime"

    ''' <summary>
    ''' The getter returns the resolved control, not the value set; the setter keeps the raw value
    ''' for Play and the callback and re-resolves it through SetControl.
    ''' </summary>
    Public Property [Altro]() As Object Implements IPlayback.Altro
        Get
            Return _pb
        End Get

        Set(ByVal value As Object)
            Try
                _pbRet = value
                SetControl(value)

            Catch ex As Exception
                _pb = Nothing
            End Try
        End Set
    End Property

    Public Property Testo() As String Implements IPlayback.Testo
        Get
            Return _testo
        End Get
        Set(ByVal value As String)
            _testo = value
            Try
                RefreshPB()
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Get returns 0 with no media or after reporting an error; Set is ignored unless stato has the
    ''' play or pause bit.
    ''' </summary>
    Public Property CurrentPosition() As Long Implements IPlayback.CurrentPosition
        Get
            Try
                If Not media Is Nothing Then
                    Return media.CurrentPosition
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentPosition()-Get", 0))
            End Try
            Return 0
        End Get
        Set(ByVal value As Long)
            Try
                If ((_playState.stato And enPlayState.pause) = enPlayState.pause) OrElse _
                   ((_playState.stato And enPlayState.play) = enPlayState.play) Then
                    If Not media Is Nothing Then
                        media.CurrentPosition = value
                    End If
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentPosition()-Set", 0))
            Finally
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Get yields _beginTime plus media seconds, Date.MinValue with no media, or _beginTime after
    ''' an error. Set seeks to the absolute second offset from BeginTime: with begin 12:00:00,
    ''' 12:01:30 seeks to 90 s, and 11:59:50 to 10 s.
    ''' </summary>
    Public Property CurrentTime() As Date Implements IPlayback.CurrentTime
        Get
            Try
                If Not media Is Nothing Then
                    Return _beginTime.AddSeconds(media.CurrentTime)
                Else
                    Return Date.MinValue
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentTime()-Get", 0))
            End Try
            Return _beginTime
        End Get
        Set(ByVal value As Date)
            Try
                If ((_playState.stato And enPlayState.pause) = enPlayState.pause) OrElse _
                   ((_playState.stato And enPlayState.play) = enPlayState.play) Then
                    If Not media Is Nothing Then
                        media.CurrentTime = Math.Abs(DateDiff(DateInterval.Second, BeginTime, value))
                    End If
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentTime()-Set", 0))
            Finally
            End Try
        End Set
    End Property

    Public ReadOnly Property PlayState() As PlayStateStruct Implements IPlayback.PlayState
        Get
            Return _playState
        End Get
    End Property

    ''' <summary>
    ''' Setting raises OnUpgradeTimes so listeners can refresh displayed ranges.
    ''' </summary>
    Public Property BeginTime() As Date Implements IPlayback.BeginTime
        Get
            Try
                Return (_beginTime)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-BeginTime()-Get", 0))
            End Try
        End Get
        Set(ByVal value As Date)
            Try
                _beginTime = value
                RaiseEvent OnUpgradeTimes(Me, EventArgs.Empty)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-BeginTime()-Set", 0))
            End Try
        End Set
    End Property

    Public Property RealEndTime() As Date Implements IPlayback.RealEndTime
        Get
            Try
                Return (_realEndTime)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RealEndTime()-Get", 0))
            End Try
        End Get
        Set(ByVal value As Date)
            Try
                _realEndTime = value
                RaiseEvent OnUpgradeTimes(Me, EventArgs.Empty)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RealEndTime()-Set", 0))
            End Try
        End Set
    End Property

    ''' <summary>
    ''' A year above 1990 marks _realEndTime as set, since an unset Date has year 1. Otherwise begin
    ''' 08:00:00 with LengthTime 600 gives 08:10:00.
    ''' </summary>
    Public ReadOnly Property EndTime() As Date Implements IPlayback.EndTime
        Get
            Try
                If _realEndTime.Year > 1990 Then
                    Return _realEndTime
                ElseIf Not media Is Nothing Then
                    Return (_beginTime.AddSeconds(media.LengthTime))
                Else
                    Return Date.MinValue
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-EndTime()", 0))
            End Try
        End Get
    End Property

    Public Property TextEnable() As Boolean Implements IPlayback.TextEnable
        Get

            Return _textEnable
        End Get
        Set(ByVal value As Boolean)
            _textEnable = value

        End Set
    End Property

#End Region

#Region "ShowOrigSize"
    ''' <summary>
    ''' Reads False when there is no control or reading fails.
    ''' </summary>
    Public Property ShowOrigSize() As Boolean Implements IPlayback.ShowOrigSize
        Get
            Try
                If Not _pb Is Nothing Then
                    Return _pb.ShowOrigSize
                End If
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As Boolean)
            Try
                If Not _pb Is Nothing Then
                    _pb.ShowOrigSize = Value
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

#End Region

#Region "CodecID"

    ''' <summary>
    ''' Reads 0, the Integer default, when there is no media.
    ''' </summary>
    Public ReadOnly Property CodecID() As Integer Implements IPlayback.CodecID
        Get
            If Not media Is Nothing Then
                Return media.Codec_ID
            End If
        End Get
    End Property

#End Region

    Public ReadOnly Property fileRec() As String Implements IPlayback.fileRec
        Get
            Return _fpath
        End Get
    End Property

    ''' <summary>
    ''' Only resets the state; media and buffers are left as they are.
    ''' </summary>
    Public Sub Init() Implements IPlayback.Init
        Try
            _playState.stato = enPlayState.disconnesso
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Init()", 0))
        End Try

    End Sub

#End Region


#Region "Refresh PictureBox"

    ''' <summary>
    ''' Runs on a timer thread; clearing waitDraw lets the next arriving frame be converted and
    ''' drawn.
    ''' </summary>
    Private Sub tmrRefreshPB_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrRefreshPB.Elapsed
        waitDraw = False
    End Sub
    ''' <summary>
    ''' Shown as the control's top text; setting it redraws at once.
    ''' </summary>
    Public Property SupText() As String
        Get
            Return _ip
        End Get
        Set(ByVal value As String)
            _ip = value
            RefreshPB()
        End Set
    End Property

    ''' <summary>
    ''' When True, FileCompleted still stops playback but raises no OnFilePlayComplete.
    ''' </summary>
    Public Property DisableIsComplete() As Boolean Implements IPlayback.DisableIsComplete
        Get
            Return _disableIsComplete
        End Get
        Set(ByVal value As Boolean)
            _disableIsComplete = value
        End Set
    End Property

#End Region

#Region "Eventi del media"
    ''' <summary>
    ''' Acts only when stato is exactly play, so a paused file raises nothing; Stop runs first so
    ''' resources are released before listeners are told.
    ''' </summary>
    Private Sub media_FileCompleted() Handles media.FileCompleted
        Try
            If _playState.stato = enPlayState.play Then
                [Stop]()
                If Not _disableIsComplete Then
                    RaiseEvent OnFilePlayComplete(Me)
                End If
            End If



        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_FileCompleted()", 0))
        End Try

    End Sub

    Private Sub media_OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Handles media.OnError
        RaiseEvent OnError(Me, e)
        Exit Sub


    End Sub
    Private Sub media_OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Handles media.OnLog
        RaiseEvent OnLog(Me, e)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Conversion and drawing happen only for vResolution data; the raw-packet queueing at the end
    ''' runs for every data type.
    ''' </summary>
    Private Sub media_RawDataCallback(ByVal dwdataType As UInteger, ByRef avPacket As Tao.FFmpeg.FFmpeg.AVPacket, ByRef vFrame As System.IntPtr, ByVal len As Integer) Handles media.RawDataCallback
        Dim pic, picRGB As Tao.FFmpeg.FFmpeg.AVPicture
        ' Callbacks may still arrive after Dispose or during Stop; returning keeps them off freed
        ' buffers.
        If Me.disposedValue Then Exit Sub
        If _stopping Then Exit Sub

        Try
            If dwdataType = enDwdataType.vResolution Then
                Me.len = len
                Me.dwWidth = media.Width
                Me.dwHeight = media.Height

                ' Position is reported for every video frame, including those skipped for drawing.
                RaiseEvent OnCurrentPos(Me, New CamPlayEventArgs(_beginTime, EndTime, CurrentTime, 0, media.Length, media.CurrentPosition, velocita, False))
                ' The refresh timer is started lazily by the first frame and stopped by
                ' FreeResource.
                If Not tmrRefreshPB.Enabled Then
                    tmrRefreshPB.AutoReset = True
                    tmrRefreshPB.Start()
                End If
                If Not waitDraw Then
                    If vFrame <> IntPtr.Zero Then
                        waitDraw = True
                        Dim canDraw As Boolean = True
                        ' If the lock is not obtained within 1 s, conversion is skipped and pbuf
                        ' keeps the previous frame.
                        If immInLettura.WaitOne(1000) Then
                            Try
                                ' Buffers are sized from the first frame after construction or
                                ' FreeResource; later frames reuse them.
                                If vBuffer = IntPtr.Zero Then

                                    Try
                                        If rgbFrame <> IntPtr.Zero Then
                                            ffmpeg.av_free(rgbFrame)
                                        End If

                                    Catch
                                    End Try

                                    rgbFrame = ffmpeg.avcodec_alloc_frame()
                                    Utility.mf_PrepareDibBuffer(dib, dwWidth, dwHeight)
                                    ' BGR24 uses three bytes per pixel, so 640x480 gives 921,600
                                    ' bytes.
                                    dib.bmiHeader.biSizeImage = ffmpeg.avpicture_get_size(FFmpeg.PixelFormat.PIX_FMT_BGR24, dwWidth, dwHeight)
                                    vBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(dib.bmiHeader.biSizeImage)
                                    ' Points rgbFrame's planes into vBuffer so sws_scale writes
                                    ' straight into the buffer handed to the control.
                                    ffmpeg.avpicture_fill(rgbFrame, vBuffer, FFmpeg.PixelFormat.PIX_FMT_BGR24, dwWidth, dwHeight)

                                End If

                                If swsContext = IntPtr.Zero Then
                                    swsContext = ffmpeg.sws_getContext(dwWidth, dwHeight, FFmpeg.PixelFormat.PIX_FMT_YUV420P, dwWidth, dwHeight, FFmpeg.PixelFormat.PIX_FMT_BGR24, 1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
                                End If

                                ' Reads the native AVPicture headers to get plane pointers and
                                ' strides for sws_scale, which converts all dwHeight rows.
                                pic = CType(Runtime.InteropServices.Marshal.PtrToStructure(vFrame, GetType(Tao.FFmpeg.FFmpeg.AVPicture)), Tao.FFmpeg.FFmpeg.AVPicture)

                                picRGB = CType(Runtime.InteropServices.Marshal.PtrToStructure(rgbFrame, GetType(Tao.FFmpeg.FFmpeg.AVPicture)), Tao.FFmpeg.FFmpeg.AVPicture)
                                Tao.FFmpeg.FFmpeg.sws_scale(swsContext, pic.data, pic.linesize, 0, dwHeight, picRGB.data, picRGB.linesize)
                                pbuf = vBuffer



                            Catch ex As Exception
                                ' Clearing pbuf stops both the control and LeggiImmagine from
                                ' using a half-written buffer.
                                canDraw = False

                                pbuf = IntPtr.Zero

                            Finally
                                immInLettura.Set()
                            End Try
                        End If
                        ' Set even when the lock wait timed out, so LeggiImmagine may re-render
                        ' the previous frame.
                        immDispon = True
                        Try
                            ' The control receives the pointer to the shared buffer together with
                            ' the bitmap header and native size.
                            If canDraw AndAlso Not _pb Is Nothing AndAlso _pb.Visible Then
                                _pb.hBMP = pbuf
                                _pb.dib = dib
                                _pb.OrgSize = New Size(Integer.Parse(CStr(dwWidth)), Integer.Parse(CStr(dwHeight)))

                                RefreshPB()

                            End If
                        Catch ex As Exception
                            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_RawDataCallback-per RefreshPB", 0))
                        End Try
                    End If
                End If
            End If
            ' Raw packets are queued only when _pbRet is the Boolean True and the packet carries
            ' data.
            If _pbRet Is Nothing OrElse Not TypeOf (_pbRet) Is Boolean OrElse Not _pbRet = True OrElse avPacket.data = IntPtr.Zero Then Exit Sub
            ' Sized from the len argument, not the field; the frame gets the dimensions of the
            ' last vResolution frame.
            Dim b(len - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(avPacket.data, b, 0, b.Length)
            SyncLock videoQueue
                videoQueue.Clear()
                ' Timestamped with CurrentTime as a file time and with an empty series Guid.
                videoQueue.Add(New VideoFrame(b, dwWidth, dwHeight, CurrentTime.ToFileTime, Guid.Empty, CurrentPosition))
            End SyncLock
            waitNewFrame.Set()

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_RawDataCallback", 0))
        End Try

    End Sub


    ''' <summary>
    ''' When called off the UI thread it re-invokes itself there; the control's texts, state icon
    ''' and repaint are set only on that thread.
    ''' </summary>
    Public Sub RefreshPB()
        Try
            If Not _pb Is Nothing Then
                If _pb.InvokeRequired Then
                    _pb.Invoke(New dgRefreshPB(AddressOf RefreshPB), Nothing)
                Else
                    _pb.TopText = _ip & IIf(DB.Imposta.isDebug, (" " + _fpath), (String.Empty))
                    Dim velocitaStr As String = " "
                    ' Rate suffix appears only while playing or paused: velocita 0.5 shows " (X
                    ' 1/2) ", velocita 2 shows " (X 2) ".
                    If _playState.stato <> enPlayState.disconnesso AndAlso _playState.stato <> enPlayState.stop Then
                        If velocita <> 1 AndAlso velocita > 0 Then
                            If velocita < 1 Then
                                velocitaStr = " (X 1/" & (1 / velocita).ToString & ") "
                            Else
                                velocitaStr = " (X " & velocita.ToString & ") "
                            End If
                        End If

                    End If
                    _pb.BMPadd1 = Utility.GetResImageP(_playState.stato)
                    If _textEnable Then
                        ' Year 1900 filters out Date.MinValue, so no time is shown without media.
                        _pb.Text = _testo & velocitaStr & IIf(CurrentTime.Year > 1900, CurrentTime.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)

                    Else
                        _pb.Text = String.Empty
                    End If

                    _pb.Refresh()
                End If
            End If

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RefreshPB()", 0))
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Stops the timer, then waits without timeout for immInLettura so no conversion or render is
    ''' running while the native objects are freed.
    ''' </summary>
    Private Sub FreeResource()
        Try
            If Not tmrRefreshPB Is Nothing Then
                tmrRefreshPB.AutoReset = False
                tmrRefreshPB.Stop()
                tmrRefreshPB.Enabled = False
            End If
            immInLettura.WaitOne()
            Try
                If rgbFrame <> IntPtr.Zero Then
                    ffmpeg.av_free(rgbFrame)
                End If
            Catch
            End Try
            ' Pointers are zeroed even if freeing throws, so later calls never free them twice.
            rgbFrame = IntPtr.Zero

            Try
                If swsContext <> IntPtr.Zero Then
                    ffmpeg.sws_freeContext(swsContext)
                End If
            Catch
            End Try
            swsContext = IntPtr.Zero

            Try
                If vBuffer <> IntPtr.Zero Then
                    Runtime.InteropServices.Marshal.FreeHGlobal(vBuffer)
                End If
            Catch
            End Try
            vBuffer = IntPtr.Zero
            pbuf = IntPtr.Zero
            immInLettura.Set()



        Catch ex As Exception

            ' On failure the pointers are dropped so the next frame allocates fresh ones.
            rgbFrame = IntPtr.Zero
            swsContext = IntPtr.Zero
            vBuffer = IntPtr.Zero

            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-FreeResource()", 0))
        End Try

    End Sub

    ''' <summary>
    ''' Waits up to 10 s for a new frame and returns the queued one; on timeout the previous frame
    ''' may be returned again. i = -1 skips waiting and returns an empty VideoFrame, and a
    ''' disconnected state returns one with an empty byte array.
    ''' </summary>
    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As VideoFrame Implements IPlayback.getFrame
        getFrame = New VideoFrame
        If _playState.stato <> enPlayState.disconnesso Then
            If i <> -1 Then
                waitNewFrame.WaitOne(10000)


                waitNewFrame.Reset()
                Try

                    SyncLock videoQueue
                        If videoQueue.Count > 0 Then
                            getFrame = videoQueue(0)
                        End If
                    End SyncLock
                Catch ex As Exception 'la classe VideoQueue è gia thread safe, ma se si distuggeg la camera durante la lettura lancia un'eccetzione
                End Try
            End If
        Else
            getFrame.Frame = New Byte() {}
        End If
    End Function


    ''' <summary>
    ''' A zero width or height means native size; the caller gets a clone it owns, or a black
    ''' 320x240 bitmap when nothing can be rendered.
    ''' </summary>
    Public Function LeggiImmagine(ByVal size As Size) As Bitmap Implements IPlayback.LeggiImmagine
        Dim b As Bitmap = Nothing
        If size.Width = 0 OrElse size.Height = 0 Then
            size = New Size(dwWidth, dwHeight)
        End If
        Try
            If len > 0 AndAlso pbuf <> IntPtr.Zero Then
                ' A new image is rendered only when there is no cache entry under this key and a
                ' fresh frame is available. Otherwise the image already stored for this size is
                ' reused.
                If HttpRuntime.Cache(id.ToString & size.Width) Is Nothing AndAlso immDispon Then
                Else
                    ' CurrImage is keyed by the requested size, so each size has its own entry.
                    If CurrImage(size) IsNot Nothing Then
                        GoTo preparaOut
                    End If
                End If
                ' The previous bitmap for this size is disposed before a new one is rendered in
                ' its place.
                If CurrImage(size) IsNot Nothing Then
                    CurrImage(size).Dispose()
                    CurrImage(size) = Nothing
                End If
                Dim velocitaStr As String = " "
                If velocita <> 1 AndAlso velocita > 0 Then
                    If velocita < 1 Then
                        ' Rounded with CInt, so velocita 0.3 shows " (X 1/3) ", while RefreshPB
                        ' prints the unrounded ratio.
                        velocitaStr = " (X 1/" & CInt(1 / velocita).ToString & ") "
                    Else
                        velocitaStr = " (X " & velocita & ") "
                    End If

                End If
                Dim t As String = String.Empty
                If _textEnable Then
                    t = _testo + velocitaStr & IIf(CurrentTime.Year > 1900, CurrentTime.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)

                End If
                ' If the lock is not obtained within 1 s, no bitmap is stored for this size and
                ' the result falls back to black.
                If immInLettura.WaitOne(1000) Then
                    immDispon = False
                    Try

                        CurrImage(size) = Utility.ResizeImageGDI(pbuf, New Size(dwWidth, dwHeight), size, t, Utility.GetResImageP(_playState.stato), IIf(DB.Imposta.isDebug, _fpath, String.Empty), dib, &HFFFFFF)

                    Catch ex As Exception
                        pbuf = IntPtr.Zero
                        CurrImage(size) = Utility.GetBmpBlack(size)
                    End Try

                    immInLettura.Set()
                End If

                ' Absolute expiration from GetMsFrameRate with no sliding window.
                HttpRuntime.Cache.Insert(id.ToString, id.ToString, Nothing, Now.AddMilliseconds(GetMsFrameRate), TimeSpan.Zero)


' Reached directly when a stored bitmap for this size can be reused.
preparaOut:

                If CurrImage(size) IsNot Nothing Then
                    b = CType(CType(CurrImage(size), Bitmap).Clone, Bitmap)

                End If
            End If
        Catch ex As Exception

            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-LeggiImmagine()", 0))
        End Try
        Try
            If b Is Nothing Then
                Dim si As New Size(320, 240)
                b = Utility.GetBmpBlack(si)

            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-LeggiImmagine-vuota()", 0))
        End Try
        Return b
    End Function

    ''' <summary>
    ''' CPU load below 97 lowers the interval by 100 with a floor of 150; above 99 it rises by 50 up
    ''' to 350, and between these it stays. For example 300 becomes 200 at load 50 and 350 at load
    ''' 100.
    ''' </summary>
    Private Function GetMsFrameRate() As Integer

        Try
            If Utility.GetCPUload < 97 Then
                If _msFrameRate - 100 < 150 Then
                    _msFrameRate = 150

                Else
                    _msFrameRate -= 100
                End If
            ElseIf Utility.GetCPUload > 99 AndAlso _msFrameRate < 350 Then

                _msFrameRate += 50
            End If

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-GetMsFrameRate()", 0))
        End Try
        Return _msFrameRate

    End Function

    ''' <summary>
    ''' State is set before pausing the media; Zoom.high is raised only for this one redraw.
    ''' </summary>
    Public Function Pause() As Boolean Implements IPlayback.Pause

        Try


            _playState.stato = enPlayState.pause

            If Not media Is Nothing Then
                media.Pausa()
            End If

            If Not _pb Is Nothing AndAlso _pb.Visible Then

                _pb.Zoom.high = True

                RefreshPB()

                _pb.Zoom.high = False
            End If

            Return True

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Pause()", 0))
        End Try
        Return False

    End Function


    ''' <summary>
    ''' A new non-empty path stops the current file. If media exists and is not disconnected,
    ''' playback resumes with media.Play(False) whatever _pbRet holds; otherwise media is created
    ''' anew.
    ''' </summary>
    Public Function Play(ByVal fpath As String, ByVal recid As Guid, Optional ByVal testo As String = Nothing) As Boolean Implements IPlayback.Play
        Try
            If Not String.IsNullOrEmpty(testo) Then
                _testo = testo
            End If
            Try
                If Not String.IsNullOrEmpty(fpath) AndAlso Not fpath = _fpath Then

                    [Stop]()

                End If

            Catch


            End Try

            If Not _playState.stato = enPlayState.disconnesso AndAlso Not media Is Nothing Then
            Else
                [Stop]()
                ' Returns False if another Play or Disconnetti holds the lock beyond 1 ms.
                If _inPlaying.WaitOne(1) Then
                    Try
                        If String.IsNullOrEmpty(fpath) Then
                            fpath = _fpath
                        End If
                        velocita = 1
                        ' End offset in seconds when RealEndTime is set: begin 10:00:00 and real
                        ' end 10:05:00 give 300, otherwise 0.
                        media = New TaoMediaPlayer.MediaFile(fpath, CLng(IIf(RealEndTime.Year > 1990, DateDiff(DateInterval.Second, BeginTime, RealEndTime), 0)))

                        _fpath = fpath

                        If TypeOf _pbRet Is Boolean Then
                            media.Play(CBool(_pbRet))

                        Else
                            media.Play(False)
                        End If

                        _playState.stato = enPlayState.play


                    Catch ex As Exception

                        RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Play()-media.Play()", 0))
                    End Try
                    _inPlaying.Set()
                Else
                    Return False
                End If

                ' True is returned even when creating the media failed and OnError was raised.
                Return True
            End If

            media.Play(False)
            _playState.stato = enPlayState.play
            Return True


        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Play()", 0))

        End Try
        Return False


    End Function
    ''' <summary>
    ''' Zero or negative rates become 1; the rate is stored even without media.
    ''' </summary>
    Public Function SetPlayRate(ByVal x As Double) As Boolean Implements IPlayback.SetPlayRate
        Try


            If x <= 0 Then
                x = 1
            End If
            If Not media Is Nothing Then
                media.SetPlayRate(x)
            End If
            velocita = x
            Return True

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-SetPlayRate()", 0))
        End Try
        Return False
    End Function

    Public ReadOnly Property PlayRate() As Double Implements IPlayback.PlayRate
        Get
            Return velocita
        End Get
    End Property

    ''' <summary>
    ''' Returns True also when there is no media.
    ''' </summary>
    Public Function StepAvanti() As Boolean Implements IPlayback.StepAvanti
        Try
            If Not media Is Nothing Then
                media.StepAvanti()
            End If
            Return True

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-StepAvanti()", 0))
        End Try
        Return False
    End Function
    Public Function StepIndietro() As Boolean Implements IPlayback.StepIndietro
        Try
            If Not media Is Nothing Then
                media.StepIndietro()
            End If
            Return True

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-StepIndietro()", 0))
        End Try
        Return False
    End Function
    ''' <summary>
    ''' FreeResource runs before Disconnetti so native buffers are released under immInLettura
    ''' before the media is closed; the redraw then shows the stopped state.
    ''' </summary>
    Public Function [Stop]() As Object Implements IPlayback.Stop
        Try
            _stopping = True
            FreeResource()
            Disconnetti()
            If Not _pb Is Nothing Then

                RefreshPB()

            End If
            _stopping = False
            Return True

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-[Stop]()", 0))
        End Try
        _stopping = False
        Return False
    End Function

    ''' <summary>
    ''' The state is forced to disconnesso even if the lock was not obtained within 1 s and the
    ''' media stayed open.
    ''' </summary>
    Private Sub Disconnetti()

        If _inPlaying.WaitOne(1000) Then
            Try
                pbuf = IntPtr.Zero

                If Not media Is Nothing Then
                    media.StopEChiudi()
                    media = Nothing
                    _playState.stato = enPlayState.disconnesso

                    If Not _pb Is Nothing Then
                        _pb.hBMP = IntPtr.Zero
                    End If
                End If

                media = Nothing
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Disconnetti()", 0))
            End Try
            _inPlaying.Set()
        End If


        _playState.stato = enPlayState.disconnesso
    End Sub

    ''' <summary>
    ''' FFmpeg is initialized before anything else; pb is interpreted by SetControl and also kept
    ''' raw in _pbRet.
    ''' </summary>
    Public Sub New(ByVal pb As Object)

        Try

            FFMPegUtils.Init()


            id = Guid.NewGuid
            _playState.stato = enPlayState.disconnesso
            _pbRet = pb
            If Not SetControl(pb) Then

                _pb = Nothing

            End If

        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-New()", 0))
        End Try

    End Sub

    ''' <summary>
    ''' A Guid replaces id with no control, a DoubleBufferControl is used directly with ShowOrigSize
    ''' on, and a nonzero IntPtr is resolved as a window handle; Nothing, Boolean and other types
    ''' return False.
    ''' </summary>
    Private Function SetControl(ByVal pb As Object) As Boolean
        Try
            If Not pb Is Nothing Then
                If TypeOf (pb) Is Guid Then

                    _pb = Nothing
                    id = pb

                ElseIf TypeOf (pb) Is DoubleBufferControl Then

                    _pb = pb

                    _pb.ShowOrigSize = True
                ElseIf TypeOf (pb) Is IntPtr Then
                    If CType(pb, IntPtr) <> IntPtr.Zero Then


                        _pb = CType(Control.FromHandle(CType(pb, IntPtr)), SorgenteVideo.DoubleBufferControl)
                    Else
                        _pb = Nothing
                        Return False
                    End If

                Else
                    _pb = Nothing
                    Return False

                End If
                Return True
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-SetControl()", 0))

        End Try
        Return False
    End Function


    ''' <summary>
    ''' Only stored and returned; nothing else in the class reads it.
    ''' </summary>
    Private _eventsRows As EventiRecs
    Public Property EventsRows() As EventiRecs Implements IPlayback.EventsRows
        Get
            Return _eventsRows
        End Get
        Set(ByVal value As EventiRecs)
            _eventsRows = value
        End Set
    End Property
#Region "IDisposable Support"
    ''' <summary>
    ''' Also checked by RawDataCallback to ignore frames after disposal.
    ''' </summary>
    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Flags are set first so callbacks return early; the media is closed before native buffers
        ' are freed, and managed bitmaps, timer and events are released only when disposing.
        If Not Me.disposedValue Then
            Try

                _stopping = True
                Me.disposedValue = True

                Disconnetti()

                FreeResource()

                If disposing Then
                    For Each img As Object In CurrImage.Values
                        If img IsNot Nothing Then
                            CType(img, Bitmap).Dispose()
                        End If
                    Next
                    CurrImage.Clear()
                    tmrRefreshPB.Dispose()
                    waitNewFrame.Close()
                    immInLettura.Close()
                    _inPlaying.Close()
                End If
            Catch
            End Try
        End If
        ' Set again outside the Try so the flag holds even if cleanup threw.
        Me.disposedValue = True
    End Sub

    ' QUESTO CODICE E' AGGIUNTO DA VISUAL BASIC PER IMPLEMENTARE CORRETTAMENTE IL PATTERN DISPOSABLE.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
