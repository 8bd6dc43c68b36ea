' Plays a recorded video file opened through SVGlobali.RemoteMediaFileProxy and exposes it through
' IPlayback in one of three ways: drawn on a DoubleBufferControl, rendered to bitmaps on request,
' or handed out as raw packet bytes. Play opens the file under a media Guid, loads the optional
' .idx timestamp list and starts a background thread. That thread repeatedly asks the proxy for
' the next frame through VideoUpdater and sleeps to keep pace. Each frame passes through
' media_RawDataCallback, which stores the pixel pointer and sizes that LeggiImmagine and RefreshPB
' share, while a timer clears waitDraw so only one frame per tick reaches the screen. Stop and
' Dispose hand the old Guid and thread to a closer thread, so the proxy media is released only
' after the player loop has ended; BeginTime and RealEndTime must be set before Play, because the
' player thread exits at once when the span between them is under two seconds.
Imports Tao.FFmpeg
Imports System.Runtime.InteropServices
Imports Dalvidor.Remoting
Imports Dalvidor.DB
Imports System.Threading
Imports System.Web
Imports Dalvidor.SorgenteVideo.Win32

Public Class PlaybackCTL
    Implements [IPlayback], IDisposable

    ''' <summary>
    ''' Handle returned by ApriFile for the open file, and Guid.Empty after Disconnetti. The player
    ''' thread compares it with its own copy to know when to end.
    ''' </summary>
    Private mediaGuid As Guid
    ''' <summary>
    ''' Per-instance key used as the HttpRuntime.Cache prefix in LeggiImmagine; SetControl replaces
    ''' it when the constructor or Altro receives a Guid.
    ''' </summary>
    Private id As Guid
    ''' <summary>
    ''' True while the connection probe in VideoUpdaterThread is failing; it halts frame updates and
    ''' freezes _currentPosition.
    ''' </summary>
    Private isInRestart As Boolean = False

    Public Event OnUpgradeTimes As IPlayback.OnUpgradeTimesEventHandler Implements IPlayback.OnUpgradeTimes
    Public Event OnError As IPlayback.OnErrorEventHandler Implements IPlayback.OnError
    Public Event OnFilePlayComplete As IPlayback.OnFilePlayCompleteEventHandler Implements IPlayback.OnFilePlayComplete
    Public Event OnLog As IPlayback.OnLogEventHandler Implements IPlayback.OnLog
    Public Event OnCurrentPos As IPlayback.OnCurrentPosEventHandler Implements IPlayback.OnCurrentPos

    ''' <summary>
    ''' Value given to the constructor or Altro exactly as passed. When it is the Boolean True,
    ''' media_RawDataCallback queues copies of raw packet data for getFrame.
    ''' </summary>
    Private _pbRet As Object
    Private _pb As DoubleBufferControl = Nothing
    Private _testo As String

    ''' <summary>
    ''' Last position read from the proxy outside restart mode; it is sought again after a
    ''' reconnect.
    ''' </summary>
    Private _currentPosition As Long = 0
    ''' <summary>
    ''' The getter returns the resolved control, not the value kept in _pbRet.
    ''' </summary>
    Public Property Altro() As Object Implements IPlayback.Altro
        Get
            Return Me._pb
        End Get
        Set(ByVal value As Object)
            Try
                Me._pbRet = value
                Me.SetControl(value)
            Catch ex As Exception
                Me._pb = Nothing
            End Try
        End Set
    End Property

    Public Property Testo() As String Implements IPlayback.Testo
        Get
            Return Me._testo
        End Get
        Set(ByVal value As String)
            Me._testo = value
            Try
                ' Redraws the overlay so the new caption shows at once; drawing failures are
                ' ignored.
                Me.RefreshPB()
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Reads the frame index from the proxy on each access, so every use is a remote call. While
    ''' restarting, the value is returned without overwriting _currentPosition, which keeps the
    ''' position saved before the connection dropped. Returns 0 when there is no proxy or the call
    ''' fails.
    ''' </summary>
    Public Property CurrentPosition() As Long Implements IPlayback.CurrentPosition
        Get
            Try
                If (Not SVGlobali.RemoteMediaFileProxy Is Nothing) Then

                    If Me.isInRestart Then
                        Return SVGlobali.RemoteMediaFileProxy.CurrentPosition(Me.mediaGuid)
                    Else
                        Me._currentPosition = SVGlobali.RemoteMediaFileProxy.CurrentPosition(Me.mediaGuid)
                        Return Me._currentPosition
                    End If
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentPosition()-Get", 0))
            End Try
            Return 0
        End Get
        Set(ByVal value As Long)
            Try
                ' Seeking is ignored unless the state carries the pause or play flag, so a stopped
                ' or disconnected player does not move.
                If (Me._playState.stato And [enPlayState].pause) = [enPlayState].pause OrElse (Me._playState.stato And [enPlayState].play) = [enPlayState].play Then
                    If (Not SVGlobali.RemoteMediaFileProxy Is Nothing) Then
                        ' Forward by one to three frames while paused: the frames are decoded one
                        ' by one instead of seeking, so going from 10 to 12 runs VideoUpdater
                        ' twice. Each comparison reads CurrentPosition again, and each read is a
                        ' proxy call.
                        If value <= Me.CurrentPosition + 3 AndAlso value >= Me.CurrentPosition + 1 AndAlso Not Me.bplaying Then
                            ' The start is read once so the loop count stays fixed while the
                            ' position advances.
                            Dim i As Integer = CInt(Me.CurrentPosition)
                            For j As Long = 1 To value - i
                                Me.VideoUpdater()
                            Next
                        ElseIf value >= Me.CurrentPosition - 3 AndAlso value <= Me.CurrentPosition - 1 AndAlso Not Me.bplaying Then
                            ' Backward by one to three frames while paused: the code seeks three
                            ' frames before the target and decodes forward instead of seeking to
                            ' the target itself. For example, going from 20 to 18 seeks to 15 and
                            ' decodes until the position reads 18.
                            SVGlobali.RemoteMediaFileProxy.GotoPosition(Me.mediaGuid, Math.Max(0, value - 3))
                            ' When value is below 3, the target frame is sought and decoded
                            ' directly.
                            If value - 3 >= 0 Then
                                Dim i As Integer = 0
                                ' At most 1000 passes, so a position that never equals value
                                ' cannot hang the caller.
                                Do
                                    ' bRaise is True only on the pass that starts at position
                                    ' value - 1. Other passes call VideoFrameUpdate with its
                                    ' flag set and do not redraw.
                                    Me.VideoUpdater(Me.CurrentPosition = value - 1)
                                    i += 1
                                Loop Until Me.CurrentPosition = value Or i = 1000
                            Else
                                SVGlobali.RemoteMediaFileProxy.GotoPosition(Me.mediaGuid, value)
                                Me.VideoUpdater()
                            End If
                        Else
                            ' Any other jump seeks directly. While playing, the player thread
                            ' draws the next frame, so a redraw is made here only when bplaying is
                            ' False.
                            SVGlobali.RemoteMediaFileProxy.GotoPosition(Me.mediaGuid, value)
                            If Not Me.bplaying Then
                                Me.VideoUpdater()
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentPosition()-Set", 0))
            Finally

            End Try
        End Set
    End Property

    Public Property CurrentTime() As DateTime Implements IPlayback.CurrentTime
        Get
            Try
                If (Not SVGlobali.RemoteMediaFileProxy Is Nothing) Then
                    ' An .idx line for the current frame holds, as its first space-separated
                    ' token, the milliseconds since BeginTime, so a line starting with 4500 gives
                    ' BeginTime plus 4.5 seconds. When the line is missing or not numeric, the
                    ' time is position times the proxy video timebase in seconds; frame 250 at
                    ' 0.04 gives 10 seconds.
                    If Me.videoinfo IsNot Nothing AndAlso Me.videoinfo.Length > Me.CurrentPosition AndAlso Me.videoinfo(CInt(Me.CurrentPosition)) IsNot Nothing Then
                        Try
                            Return Me._beginTime.AddSeconds(TypeCheck.CNullI(Me.videoinfo(CInt(Me.CurrentPosition)).Split(" "c)(0)) / 1000)
                        Catch ex As Exception
                            Return Me._beginTime.AddSeconds(Me.CurrentPosition * SVGlobali.RemoteMediaFileProxy.videoTimebase(Me.mediaGuid))
                        End Try
                    End If
                    Return Me._beginTime.AddSeconds(Me.CurrentPosition * SVGlobali.RemoteMediaFileProxy.videoTimebase(Me.mediaGuid))
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentTime()-Get", 0))
            End Try
            ' Without a proxy, or on error, the begin time itself is returned.
            Return Me._beginTime
        End Get
        Set(ByVal value As DateTime)
            Try
                ' Like the position setter, this only acts in pause or play.
                If (Me._playState.stato And [enPlayState].pause) = [enPlayState].pause OrElse (Me._playState.stato And [enPlayState].play) = [enPlayState].play Then
                    If (Not SVGlobali.RemoteMediaFileProxy Is Nothing) Then
                        Dim time As Double = SVGlobali.RemoteMediaFileProxy.videoTimebase(Me.mediaGuid)
                        ' A zero or negative timebase skips the jump, which keeps the division
                        ' below from using it.
                        If 0 < time Then
                            Try
                                If Me.videoinfoi IsNot Nothing AndAlso Me.videoinfoi.Length <> 0 Then
                                    ' The whole-second distance from BeginTime, in milliseconds,
                                    ' is looked up in the frame timestamps; the binary search
                                    ' needs videoinfoi in ascending order.
                                    Dim idx As Integer = Array.BinarySearch(Me.videoinfoi, Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Second, Me.BeginTime, value)) * 1000)
                                    If idx < 0 Then
                                        ' A miss returns the bitwise complement of the insertion
                                        ' index. Xor -1 recovers that index and one is subtracted
                                        ' to land on the frame at or before the time. With {0,
                                        ' 400, 800, 1200} and one second, 1000 is missing, the
                                        ' search gives -4, Xor gives 3, and the result is frame 2
                                        ' at 800 ms.
                                        idx = idx Xor -1
                                        If idx <> 0 Then
                                            idx -= 1
                                        End If
                                    End If
                                    Me.CurrentPosition = idx
                                    Exit Property
                                End If
                            Catch ex As Exception
                            End Try

                            ' Without an index, or when the lookup throws, the frame is the
                            ' seconds divided by the timebase: 10 seconds at 0.04 gives frame 250.
                            Me.CurrentPosition = CInt(Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Second, Me.BeginTime, value)) / time)
                        End If
                    End If
                End If
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-CurrentTime()-Set", 0))
            Finally

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Structure whose stato field holds enPlayState flags, tested with And in the seek setters and
    ''' compared whole elsewhere.
    ''' </summary>
    Private _playState As PlayStateStruct = Nothing
    Public ReadOnly Property PlayState() As Dalvidor.SorgenteVideo.PlayStateStruct Implements IPlayback.PlayState
        Get
            Return Me._playState
        End Get
    End Property

    Private _beginTime As Date
    Public Property BeginTime() As System.DateTime Implements IPlayback.BeginTime
        Get
            Try
                Return Me._beginTime
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-BeginTime()-Get", 0))
            End Try
        End Get
        Set(ByVal value As DateTime)
            Try
                Me._beginTime = value
                ' Raised on every assignment, even when the value is unchanged.
                RaiseEvent OnUpgradeTimes(Me, EventArgs.Empty)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-BeginTime()-Set", 0))
            End Try
        End Set
    End Property

    Private _realEndTime As Date

    Public Property RealEndTime() As System.DateTime Implements IPlayback.RealEndTime
        Get
            Try
                Return Me._realEndTime
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RealEndTime()-Get", 0))
            End Try
        End Get
        Set(ByVal value As System.DateTime)
            Try
                Me._realEndTime = value
                RaiseEvent OnUpgradeTimes(Me, EventArgs.Empty)
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RealEndTime()-Set", 0))
            End Try
        End Set
    End Property

    Public ReadOnly Property EndTime() As System.DateTime Implements IPlayback.EndTime
        Get
            Try
                ' A year above 1990 marks RealEndTime as set. Otherwise the end is BeginTime plus
                ' the media length reported by the proxy, or MinValue when no media is open.
                If Me._realEndTime.Year > 1990 Then
                    Return Me._realEndTime
                ElseIf Not SVGlobali.RemoteMediaFileProxy Is Nothing AndAlso Me.mediaGuid <> Guid.Empty Then
                    Return Me._beginTime.AddSeconds(SVGlobali.RemoteMediaFileProxy.LengthTime(Me.mediaGuid))
                End If
                Return System.DateTime.MinValue
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-EndTime()", 0))
            End Try
        End Get
    End Property

    Private _textEnable As Boolean = True
    Public Property TextEnable() As Boolean Implements IPlayback.TextEnable
        Get
            Return Me._textEnable
        End Get
        Set(ByVal value As Boolean)
            Me._textEnable = value
        End Set
    End Property

    Public Property ShowOrigSize() As Boolean Implements IPlayback.ShowOrigSize
        Get
            Try
                If Me._pb IsNot Nothing Then
                    ' Delegates to the control; without one it reads False and writes are dropped.
                    Return Me._pb.ShowOrigSize
                End If
            Catch ex As Exception
            End Try
            Return False
        End Get
        Set(ByVal value As Boolean)
            Try
                If Me._pb IsNot Nothing Then
                    Me._pb.ShowOrigSize = value
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property
    Public ReadOnly Property CodecID() As Integer Implements IPlayback.CodecID
        Get
            If Not SVGlobali.RemoteMediaFileProxy Is Nothing AndAlso Me.mediaGuid <> Guid.Empty Then
                Return SVGlobali.RemoteMediaFileProxy.Codec_ID(Me.mediaGuid)
            End If
            ' Returning Nothing from an Integer property yields 0 when no media is open.
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property fileRec() As String Implements IPlayback.fileRec
        Get
            ' Path of the file last given to Play. It is kept after Stop, so Play with an empty
            ' path can reopen it.
            Return Me._fpath
        End Get
    End Property

    Public Sub Init() Implements IPlayback.Init
        Try
            ' Only resets the state; no file is opened here.
            Me._playState.stato = [enPlayState].disconnesso
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Init()", 0))
        End Try
    End Sub

    ''' <summary>
    ''' Every tick clears waitDraw, so at most one frame per interval is passed to the control and
    ''' marked available. The player thread moves the interval in 10 ms steps from 125, which keeps
    ''' it between 55 and 205 ms.
    ''' </summary>
    Private WithEvents tmrRefreshPB As New Timers.Timer(125)
    Private Sub tmrRefreshPB_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrRefreshPB.Elapsed
        Me.waitDraw = False
    End Sub

    Private _ip As String = String.Empty
    ''' <summary>
    ''' Top line of the overlay. When Imposta.isDebug is set, the player thread overwrites it with
    ''' its pacing figures.
    ''' </summary>
    Public Property SupText() As String
        Get
            Return Me._ip
        End Get
        Set(ByVal value As String)
            Me._ip = value
            Me.RefreshPB()
        End Set
    End Property

    Public _disableIsComplete As Boolean = False
    Public Property DisableIsComplete() As Boolean Implements IPlayback.DisableIsComplete
        Get
            Return Me._disableIsComplete
        End Get
        Set(ByVal value As Boolean)
            Me._disableIsComplete = value
        End Set
    End Property
    ''' <summary>
    ''' Acts only when the state is exactly play. After Stop sets disconnesso, a second completion
    ''' report does not raise the event again.
    ''' </summary>
    Private Sub media_FileCompleted()
        Try
            If Me._playState.stato = [enPlayState].play Then
                Me.Stop()
                If Not Me._disableIsComplete Then
                    RaiseEvent OnFilePlayComplete(Me)
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_FileCompleted()", 0))
        End Try
    End Sub

    Private t As Date = Now
    ''' <summary>
    ''' Holds at most one frame: each new packet clears the list before adding. getFrame reads
    ''' without removing, so the last frame stays until it is replaced.
    ''' </summary>
    Private videoQueue As New ArrayList
    ''' <summary>
    ''' Signalled when a raw frame is queued, and reset by getFrame after its wait.
    ''' </summary>
    Private waitNewFrame As New ManualResetEvent(False)
    ''' <summary>
    ''' Starts signalled; LeggiImmagine takes it before each render and releases it afterwards.
    ''' </summary>
    Private immInLettura As New AutoResetEvent(True)
    ''' <summary>
    ''' Rendered bitmaps keyed by Size, one per requested size. Also serves as the lock for
    ''' LeggiImmagine and Dispose.
    ''' </summary>
    Private CurrImage As New Hashtable
    ''' <summary>
    ''' Pointer to the current frame pixels, taken from the byte array VideoUpdater points at; zero
    ''' means there is no picture.
    ''' </summary>
    Private pbuf As IntPtr = IntPtr.Zero
    Private len, dwWidth, dwHeight As UInt32
    ''' <summary>
    ''' Set by each drawn frame and cleared when LeggiImmagine renders; it marks a frame not yet
    ''' turned into a bitmap.
    ''' </summary>
    Private immDispon As Boolean = False
    ''' <summary>
    ''' Bitmap header for pbuf. Play replaces it with an empty one, so the first frame of the next
    ''' file prepares it again for that file's size.
    ''' </summary>
    Dim dib As BITMAPINFO = Nothing

    Private rgbFrame As IntPtr
    Private vBuffer As IntPtr
    ''' <summary>
    ''' Set when a frame is handed on and cleared by the timer. While it is set, new frames are not
    ''' drawn, and during playback VideoUpdater asks the proxy with its skip flag.
    ''' </summary>
    Private waitDraw As Boolean = False
    ''' <summary>
    ''' Receives every frame VideoUpdater forwards. It returns at once after Dispose or during Stop,
    ''' so nothing touches the control or buffers being released.
    ''' </summary>
    Private Sub media_RawDataCallback(dwdataType As UInteger, ByVal vi As VideoInfo)
        If Me.disposedValue Then
            Return
        End If
        If Me._stopping Then
            Return
        End If

        Try
            If dwdataType = enDwdataType.vResolution Then
                len = vi.len
                dwWidth = vi.width
                dwHeight = vi.height
                ' Position and time are reported for every frame, whether or not it is drawn.
                RaiseEvent OnCurrentPos(Me, New CamPlayEventArgs(Me._beginTime, Me.EndTime, Me.CurrentTime, 0, vi.MediaLength, vi.CurrentPosition, Me.velocita, False))
                ' The first frame starts the refresh timer, which keeps running until FreeResource
                ' stops it.
                If Not Me.tmrRefreshPB.Enabled Then
                    Me.tmrRefreshPB.AutoReset = True
                    Me.tmrRefreshPB.Start()
                End If
                If Not Me.waitDraw AndAlso vi.vframe <> IntPtr.Zero Then
                    Me.waitDraw = True
                    ' A biSizeImage of zero marks a header not yet prepared for this file.
                    If Me.dib.bmiHeader.biSizeImage = 0 Then
                        Call Utility.mf_PrepareDibBuffer(Me.dib, CInt(Me.dwWidth), CInt(Me.dwHeight))
                    End If
                    ' Size of a BGR24 picture at three bytes per pixel: 640 by 480 gives 921600
                    ' bytes.
                    Me.dib.bmiHeader.biSizeImage = FFmpeg.avpicture_get_size(FFmpeg.PixelFormat.PIX_FMT_BGR24, CInt(Me.dwWidth), CInt(Me.dwHeight))

                    Me.pbuf = vi.vframe
                    Me.immDispon = True
                    Try
                        If Not Me._pb Is Nothing AndAlso Me._pb.Visible AndAlso Me.pbuf <> IntPtr.Zero Then
                            ' The control receives the frame pointer and its header rather than a
                            ' bitmap object.
                            Me._pb.hBMP = Me.pbuf
                            Me._pb.dib = Me.dib
                            Me._pb.OrgSize = New Size(Integer.Parse(Me.dwWidth), Integer.Parse(Me.dwHeight))
                            Me.RefreshPB()
                        End If
                    Catch ex As Exception
                        RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_RawDataCallback-per RefreshPB", 0))
                    End Try
                Else
                    ' Raw mode, chosen by passing True as the control. It is reached only when the
                    ' drawing branch above was skipped, because a draw is pending or the frame
                    ' pointer is zero. The packet bytes, len long, are copied so getFrame can hand
                    ' them out after the native buffer changes.
                    If TypeOf (Me._pbRet) Is Boolean AndAlso Me._pbRet = True Then
                        If vi.vPacket_data <> IntPtr.Zero Then
                            Dim data(CInt(Me.len) - 1) As Byte
                            Marshal.Copy(vi.vPacket_data, data, 0, data.Length)
                            Me.videoQueue.Clear()
                            Me.videoQueue.Add(New SVGlobali.VideoFrame(data, CInt(Me.dwWidth), CInt(Me.dwHeight), Me.CurrentTime.ToFileTime, Guid.Empty, Me.CurrentPosition))
                            Me.waitNewFrame.Set()

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-media_RawDataCallback", 0))
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the control's thread. When called from another thread, it re-invokes itself through
    ''' Invoke and waits for it.
    ''' </summary>
    Public Sub RefreshPB()
        Try
            If Not Me._pb Is Nothing Then
                If Me._pb.InvokeRequired Then
                    Me._pb.Invoke(New dgRefreshPB(AddressOf RefreshPB), Nothing)
                Else
                    Me._pb.TopText = Me._ip & IIf(Imposta.isDebug, " " & Me._fpath, String.Empty)
                    Dim testoVelocita As String = " "
                    ' The speed is shown only while a file is open and the rate differs from 1:
                    ' 0.25 gives " (X 1/4) " and 2 gives " (X 2) ".
                    If Me._playState.stato <> [enPlayState].disconnesso AndAlso Me._playState.stato <> [enPlayState].stop AndAlso Me.velocita <> 1 AndAlso Me.velocita > 0 Then
                        If Me.velocita < 1 Then
                            testoVelocita = " (X 1/" & (1 / Me.velocita).ToString & ") "
                        Else
                            testoVelocita = " (X " & Me.velocita.ToString & ") "
                        End If
                    End If
                    Me._pb.BMPadd1 = Utility.GetResImageP(Me._playState.stato)
                    If Me._textEnable Then
                        ' A year above 1900 means CurrentTime holds a real value; otherwise only
                        ' the caption and speed are shown.
                        Me._pb.Text = Me._testo & testoVelocita & IIf(Me.CurrentTime.Year > 1900, Me.CurrentTime.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)
                    Else
                        Me._pb.Text = String.Empty
                    End If
                    Me._pb.Refresh()
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-RefreshPB()", 0))
        End Try
    End Sub

    Private Delegate Sub dgRefreshPB()

    ''' <summary>
    ''' Stops the refresh timer and releases the native frame buffers. The pointers are zeroed, so a
    ''' second call frees nothing.
    ''' </summary>
    Private Sub FreeResource()
        Try
            If Not Me.tmrRefreshPB Is Nothing Then
                Me.tmrRefreshPB.AutoReset = False
                Me.tmrRefreshPB.Stop()
                Me.tmrRefreshPB.Enabled = False
            End If

            Try
                If Me.rgbFrame <> IntPtr.Zero Then
                    FFmpeg.av_free(Me.rgbFrame)
                End If
            Catch
            End Try
            Me.rgbFrame = IntPtr.Zero
            If Me.vBuffer <> IntPtr.Zero Then
                Marshal.FreeHGlobal(Me.vBuffer)
            End If
            Me.vBuffer = IntPtr.Zero
        Catch ex As Exception
            ' The pointers are zeroed even on failure, so later calls do not free them again.
            Me.rgbFrame = IntPtr.Zero
            Me.vBuffer = IntPtr.Zero

            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-FreeResource()", 0))
        End Try
    End Sub

    ''' <summary>
    ''' Passing -1 returns an empty frame at once. Otherwise it waits up to 10 seconds for
    ''' media_RawDataCallback to queue a frame; on timeout, the frame queued earlier, if any, is
    ''' returned again. When disconnected, the frame bytes are an empty array.
    ''' </summary>
    Public Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame Implements IPlayback.getFrame
        Dim ret As New SVGlobali.VideoFrame
        If Me._playState.stato <> [enPlayState].disconnesso Then
            If i <> -1 Then
                Me.waitNewFrame.WaitOne(10000)
                ' Reset after the wait, so the next call blocks until a newer frame arrives.
                Me.waitNewFrame.Reset()
                Try
                    If Me.videoQueue.Count > 0 Then
                        ret = CType(Me.videoQueue(0), SVGlobali.VideoFrame)
                    End If
                Catch ex As Exception

                End Try
            End If
        Else
            ret.Frame = New Byte() {}
        End If
        Return ret
    End Function

    Public Function LeggiImmagine(ByVal size As Size) As Drawing.Bitmap Implements IPlayback.LeggiImmagine
        Dim ret As Bitmap = Nothing
        ' A zero width or height asks for the native frame size.
        If size.Width = 0 OrElse size.Height = 0 Then
            size = New Size(CInt(Me.dwWidth), CInt(Me.dwHeight))
        End If

        Try
            SyncLock Me.CurrImage
                ' Nothing is rendered until a frame has arrived; before then len stays 0 and pbuf
                ' stays zero.
                If Me.len > 0 AndAlso Me.pbuf <> IntPtr.Zero Then
                    ' The cache entry keyed by id and width limits how often one width is
                    ' re-rendered. While it lives, or until a new frame arrives, the stored bitmap
                    ' for that size is returned.
                    If HttpRuntime.Cache(Me.id.ToString & size.Width) Is Nothing AndAlso Me.immDispon Then
                        ' immagine disponibile
                    ElseIf CurrImage.Item(size) IsNot Nothing Then
                        ' A size never rendered matches neither case, so it falls through and
                        ' renders.
                        GoTo _ritorno

                    End If

                    ' Only one bitmap per size is kept; the old one is disposed before rendering.
                    If Me.CurrImage.Item(size) IsNot Nothing Then
                        Me.CurrImage.Item(size).Dispose()
                        Me.CurrImage.Item(size) = Nothing
                    End If


                    Dim testoVelocita As String = " "
                    If Me.velocita <> 1 AndAlso Me.velocita > 0 Then
                        If Me.velocita < 1 Then
                            testoVelocita = " (X 1/" & CInt(1 / Me.velocita).ToString & ") "
                        Else
                            testoVelocita = " (X " & Me.velocita & ") "
                        End If
                    End If
                    Dim tdata As String = String.Empty
                    If Me._textEnable Then
                        tdata = Me._testo & testoVelocita & IIf(Me.CurrentTime.Year > 1900, Me.CurrentTime.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty)
                    End If
                    ' If the render slot is not free within a second, no bitmap is stored for this
                    ' size and the caller gets the 320 by 240 black image.
                    If Me.immInLettura.WaitOne(1000) Then
                        Me.immDispon = False
                        Try
                            Me.CurrImage.Item(size) = Utility.ResizeImageGDI(Me.pbuf, New Size(CInt(Me.dwWidth), CInt(Me.dwHeight)), size, tdata, Utility.GetResImageP(Me._playState.stato), CStr(IIf(Imposta.isDebug, Me._fpath, String.Empty)), Me.dib, &HFFFFFF)
                        Catch ex As Exception
                            ' A failed render clears pbuf, which skips rendering until a new frame
                            ' arrives, and the size gets a black bitmap.
                            Me.pbuf = IntPtr.Zero
                            Me.CurrImage.Item(size) = Utility.GetBmpBlack(size)
                        End Try
                        Me.immInLettura.Set()
                    End If
                    ' The throttle entry expires after GetMsFrameRate milliseconds, so re-renders
                    ' come less often under high CPU load. Its key uses only the width, so two
                    ' sizes with the same width share one entry.
                    HttpRuntime.Cache.Insert(Me.id.ToString & size.Width, Me.id.ToString, Nothing, Now.AddMilliseconds(Me.GetMsFrameRate()), TimeSpan.Zero)
_ritorno:
                    If Me.CurrImage.Item(size) IsNot Nothing Then
                        ' A clone is returned so the caller can dispose it while the stored bitmap
                        ' stays for the next call.
                        ret = CType(CType(Me.CurrImage.Item(size), Bitmap).Clone, Bitmap)
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-LeggiImmagine()", 0))
        End Try
        Try
            If ret Is Nothing Then
                ' Default black image when nothing could be rendered.
                Dim sizeDefault As New Size(320, 240)
                ret = Utility.GetBmpBlack(sizeDefault)
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-LeggiImmagine-vuota()", 0))
        End Try
        Return ret
    End Function

    Private _msFrameRate As Integer = 150
    ''' <summary>
    ''' Adapts the render interval to CPU load on each call. Under 97 percent it drops by 100 ms,
    ''' down to 150. Above 99 percent it grows by 50 ms while under 350, so from 150 it climbs
    ''' through 200, 250, 300 and 350. Between 97 and 99 it stays the same. The load is read
    ''' separately for each test.
    ''' </summary>
    Private Function GetMsFrameRate() As Integer
        Try
            If Utility.GetCPUload < 97 Then
                If Me._msFrameRate - 100 < 150 Then
                    Me._msFrameRate = 150
                Else
                    Me._msFrameRate -= 100
                End If
            Else
                If Utility.GetCPUload > 99 AndAlso Me._msFrameRate < 350 Then
                    Me._msFrameRate += 50
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-GetMsFrameRate()", 0))
        End Try
        Return Me._msFrameRate
    End Function

    Private _fpath As String = String.Empty
    Private _recid As Guid
    Private _inPlaying As New AutoResetEvent(True)

    ''' <summary>
    ''' Two paths. If a media is still open on the proxy and the state is not disconnesso, it only
    ''' restarts the player thread, which is how playback continues after Pause. Otherwise it stops
    ''' and opens the file again.
    ''' </summary>
    Public Function Play([fpath] As String, ByVal recid As Guid, Optional ByVal testo As String = Nothing) As Boolean Implements IPlayback.Play
        Try
            If Not String.IsNullOrEmpty(testo) Then
                Me._testo = testo
            End If
            Try
                ' A different non-empty path stops the current file first. This sets disconnesso
                ' and forces the reopening path below.
                If Not String.IsNullOrEmpty([fpath]) AndAlso [fpath] <> Me._fpath Then
                    Me.Stop()
                End If
            Catch
            End Try

            If Not SVGlobali.RemoteMediaFileProxy Is Nothing Then
                If True = If(Me._playState.stato = [enPlayState].disconnesso OrElse Me.mediaGuid = Guid.Empty OrElse Not SVGlobali.RemoteMediaFileProxy.MediaExists(Me.mediaGuid), False, True) Then
                    Me.PlayExecute()
                    Me._playState.stato = [enPlayState].play
                    Return True
                Else
                    Me.Stop()
                    ' The same event guards Disconnetti; if another open or close holds it, this
                    ' call gives up at once and returns False.
                    If Me._inPlaying.WaitOne(1) Then
                        Try
                            ' An empty path reopens the last file, as the restart in
                            ' VideoUpdaterThread does.
                            If String.IsNullOrEmpty([fpath]) Then
                                [fpath] = Me._fpath
                            End If
                            ' An empty record id keeps the previous one.
                            If recid <> Guid.Empty Then
                                Me._recid = recid
                            End If
                            Me._fpath = [fpath]
                            Me.velocita = 1

                            Try
                                Me.videoinfo = New String() {}
                                Me.videoinfoi = New Long() {}
                                ' The index file sits beside the media with the .idx extension.
                                ' Each carriage-return separated line belongs to the frame with
                                ' the same index and starts with its time in milliseconds. Lines
                                ' with an empty first token keep 0.
                                Dim fileName As String = Me._fpath.Replace(IO.Path.GetExtension(Me._fpath), ".idx")
                                If IO.File.Exists(fileName) Then
                                    Using fsLog As IO.StreamReader = IO.File.OpenText(fileName)
                                        Me.videoinfo = fsLog.ReadToEnd.Split(CChar(vbCr))
                                        fsLog.Close()
                                        Me.videoinfoi = New Long(Me.videoinfo.Length - 1) {}
                                        For i As Integer = 0 To Me.videoinfo.Length - 1
                                            Dim st As String = Me.videoinfo(i).Split(" "c)(0)
                                            If Not String.IsNullOrEmpty(st.Trim) Then
                                                Me.videoinfoi(i) = CLng(Val(st))
                                            End If
                                        Next
                                    End Using
                                End If
                            Catch ex As Exception
                                ' A failed read leaves both arrays empty, so time lookups fall
                                ' back to the timebase.
                                Me.videoinfo = New String() {}
                                Me.videoinfoi = New Long() {}
                            End Try

                            ' Whole seconds between BeginTime and a set RealEndTime, or 0
                            ' otherwise. Below 2, the player thread exits at once.
                            Me.duration = CLng(IIf(Me.RealEndTime.Year > 1990, DateDiff(Microsoft.VisualBasic.DateInterval.Second, Me.BeginTime, Me.RealEndTime), 0))

                            Me.dib = New BITMAPINFO
                            ' The proxy opens the file and returns the Guid that every later call
                            ' uses; the timebase read next sets the pace at speed 1.
                            Me.mediaGuid = SVGlobali.RemoteMediaFileProxy.ApriFile([fpath], Me.duration)
                            Me.realTimebase = SVGlobali.RemoteMediaFileProxy.videoTimebase(Me.mediaGuid)

                            Me.PlayExecute()
                            Me._playState.stato = [enPlayState].play
                        Catch ex As Exception
                            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Play()-media.Play()", 0))
                        End Try
                        ' Released whether or not opening succeeded; True is still returned once
                        ' the event was taken.
                        Me._inPlaying.Set()
                    Else
                        Return False
                    End If

                    Return True
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Play()", 0))
        End Try
        Return False
    End Function


    Private tPlayer As Thread = Nothing
    Private duration As Long = 0
    Private videoinfo As String() = New String() {}
    Private videoinfoi As Long() = New Long() {}
    ''' <summary>
    ''' Sets bplaying first so a running thread keeps looping. A new thread starts only when the
    ''' stored one is missing or has finished.
    ''' </summary>
    Private Sub PlayExecute()
        Try
            Me.bplaying = True
            If Me.tPlayer Is Nothing OrElse Not Me.tPlayer.IsAlive Then
                Me.tPlayer = New Thread(AddressOf Me.VideoUpdaterThread)
                Me.tPlayer.Name = "SorgenteVideo-MediaFile-Player"
                Me.tPlayer.IsBackground = True
                Me.tPlayer.Priority = ThreadPriority.BelowNormal
                Me.tPlayer.Start()
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "PlaybackCTL-PlayExecute()", 0))
        End Try
    End Sub

    ''' <summary>
    ''' True while the player thread should loop; Pause clears it to end the loop. The seek and step
    ''' methods draw frames themselves only when it is False.
    ''' </summary>
    Private bplaying As Boolean = False
    Private updateSynck As New Threading.ManualResetEvent(True)
    ''' <summary>
    ''' Last frame that carried pixel bytes. It is reused when an update returns none, so the
    ''' control keeps its last picture.
    ''' </summary>
    Private vi As VideoInfo
    ''' <summary>
    ''' Seconds per frame at the current rate: the proxy timebase divided by the play rate.
    ''' </summary>
    Private realTimebase As Double
    Private Sub VideoUpdaterThread()
        Try
            If Not SVGlobali.RemoteMediaFileProxy Is Nothing Then
                With SVGlobali.RemoteMediaFileProxy
                    ' A span under two seconds, including an unset RealEndTime, ends the thread
                    ' with no frames played.
                    If Me.duration < 2 Then
                        Me.bplaying = False
                        Exit Sub
                    ElseIf Not .HasAudio(Me.mediaGuid) AndAlso Not .HasVideo(Me.mediaGuid) Then
                        Me.bplaying = False
                        Me.media_FileCompleted()
                        Exit Sub
                    ElseIf Not .HasVideo(Me.mediaGuid) Then
                        Me.bplaying = False
                        Exit Sub
                    End If

                    Dim sw As New Stopwatch
                    Dim vTimebase As Double = .videoTimebase(Me.mediaGuid)
                    ' The Guid is copied so the loop ends once Disconnetti or a new Play changes
                    ' mediaGuid.
                    Dim mguid As Guid = Me.mediaGuid
                    While Me.bplaying AndAlso mguid = Me.mediaGuid
                        sw.Reset()
                        sw.Start()

                        Try
                            ' A failed probe switches to restart mode. Once the proxy answers
                            ' again, the file is reopened if needed and the saved position
                            ' sought; this thread ends only when a new media was opened.
                            SVGlobali.RemoteMediaFileProxy.TestConnection()
                            If Me.isInRestart Then
                                Me.Play(Me._fpath, Me._recid)
                                ' Re-seeks to the position saved before the drop, which
                                ' CurrentPosition left unchanged during the restart.
                                Me.CurrentPosition = Me._currentPosition
                                Me.isInRestart = False
                                If mguid <> Me.mediaGuid Then
                                    Exit Sub
                                End If
                            End If
                        Catch ex As Exception
                            Me.isInRestart = True
                        End Try

                        If Not Me.isInRestart Then
                            Try
                                Me.VideoUpdater()
                            Catch ex As Exception
                                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "PlaybackCTL-VideoUpdaterThread()-While bplaying-VideoUpdater()", 0))
                            End Try

                            ' With an .idx entry for this frame, the sleep is the time gap to the
                            ' previous entry, scaled by the rate, minus the time this pass took.
                            ' Entries 1000 and 1040 at speed 2 give 40 times 0.5, or 20 ms; after
                            ' 5 ms of work the thread sleeps 15 ms.
                            If Me.videoinfo IsNot Nothing AndAlso Me.videoinfo.Length > Me.CurrentPosition Then
                                Dim oldpos As Integer = 0
                                Try
                                    Dim i As Long = Me.CurrentPosition
                                    If i > 0 Then
                                        oldpos = CInt(i - 1)
                                    End If
                                    Dim p As Long
                                    p = CLng((CDbl(Me.videoinfo(CInt(i)).Split(" "c)(0)) - CDbl(Me.videoinfo(oldpos).Split(" "c)(0))) * Me.realTimebase / vTimebase - sw.ElapsedMilliseconds)
                                    ' More than 100 ms late widens the timer so fewer frames are
                                    ' drawn; more than 100 ms early narrows it.
                                    If p < -100 AndAlso Me.tmrRefreshPB.Interval < 200 Then
                                        Me.tmrRefreshPB.Interval += 10
                                    ElseIf p > 100 AndAlso Me.tmrRefreshPB.Interval > 60 Then
                                        Me.tmrRefreshPB.Interval -= 10
                                    End If
                                    If Imposta.isDebug Then
                                        Me._ip = CStr(p) & " - " & CStr(Me.tmrRefreshPB.Interval)
                                    End If

                                    ' The sleep is at least 1 ms, so a late frame still yields the
                                    ' processor.
                                    Thread.Sleep(CInt(Math.Max(p, 1)))
                                Catch
                                    ' A missing or non-numeric entry falls back to one frame
                                    ' period.
                                    Thread.Sleep(CInt(Math.Max(CInt(1000 * Me.realTimebase) - sw.ElapsedMilliseconds, 1)))
                                End Try

                                Continue While
                            End If

                            If Imposta.isDebug Then
                                Me._ip = CStr(CInt(1000 * Me.realTimebase) - sw.ElapsedMilliseconds)
                            End If
                            ' Without an index entry, the pace is one frame period at the current
                            ' rate minus the work time; 0.04 seconds at speed 1 is 40 ms.
                            Thread.Sleep(CInt(Math.Max(CInt(1000 * Me.realTimebase) - sw.ElapsedMilliseconds, 1)))
                        Else
                            ' While restarting, the connection is probed once a second.
                            Thread.Sleep(1000)
                        End If
                    End While
                End With
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "PlaybackCTL-VideoUpdaterThread()", 0))
        End Try
        Me.bplaying = False
    End Sub

    ''' <summary>
    ''' Advances one frame through the proxy and, when bRaise is True, forwards it to
    ''' media_RawDataCallback. Nothing runs during Stop or while restarting.
    ''' </summary>
    Private Sub VideoUpdater(Optional ByVal bRaise As Boolean = True)
        Try
            If Not SVGlobali.RemoteMediaFileProxy Is Nothing Then
                If Not Me._stopping AndAlso Me.updateSynck.WaitOne(1) Then
                    If Not Me.isInRestart Then
                        With SVGlobali.RemoteMediaFileProxy
                            ' The flag is True while a draw is pending during playback, or when
                            ' bRaise is False, that is, whenever this frame will not be drawn.
                            Dim vi As VideoInfo = .VideoFrameUpdate(Me.mediaGuid, (If(Me.waitDraw AndAlso Me.bplaying, 1, 0) Or If(bRaise, 0, 1)) <> 0)
                            If vi.FileCompleted Then
                                ' End of file goes to media_FileCompleted, which stops playback.
                                Me.media_FileCompleted()
                            ElseIf bRaise Then
                                If vi.vByte IsNot Nothing AndAlso vi.vByte.Length > 10 Then
                                    ' A result with more than 10 bytes gets a pointer to its byte
                                    ' array and is kept in Me.vi. Shorter results reuse the last
                                    ' kept frame, so the control is not blanked.
                                    vi.vframe = Win32.GDI.VarPtr(vi.vByte)
                                    Me.vi = vi
                                Else
                                    vi = Me.vi
                                End If
                                Me.media_RawDataCallback(enDwdataType.vResolution, vi)
                            End If
                        End With
                    End If
                    Me.updateSynck.Set()
                End If
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "PlaybackCTL-VideoUpdater()", 0))
        End Try
    End Sub

    Public Function Pause() As Boolean Implements IPlayback.Pause
        Try
            ' Clearing bplaying ends the player loop after its current pass; the media stays open
            ' so Play can resume it.
            Me._playState.stato = [enPlayState].pause
            Me.bplaying = False
            If Not Me._pb Is Nothing AndAlso Me._pb.Visible Then
                Me.RefreshPB()
            End If
            Return True
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-Pause()", 0))
        End Try
        Return False
    End Function

    Private velocita As Double = 1
    Public Function SetPlayRate(ByVal x As Double) As Boolean Implements IPlayback.SetPlayRate
        Try
            ' A zero or negative rate means normal speed.
            If x <= 0 Then x = 1
            ' Shortens the per-frame sleep: a timebase of 0.04 at x = 2 gives 0.02 seconds.
            Me.realTimebase = SVGlobali.RemoteMediaFileProxy.videoTimebase(Me.mediaGuid) / x
            Me.velocita = x
            Return True
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-SetPlayRate()", 0))
        End Try
        Return False
    End Function
    Public ReadOnly Property PlayRate() As Double Implements IPlayback.PlayRate
        Get
            Return Me.velocita
        End Get
    End Property

    Public Function StepAvanti() As Boolean Implements IPlayback.StepAvanti
        Try
            ' While playing, the thread advances frames itself, so a step is made only when
            ' bplaying is False.
            If Not Me.bplaying Then
                Me.VideoUpdater()
            End If
            Return True
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-StepAvanti()", 0))
        End Try
        Return False
    End Function

    Public Function StepIndietro() As Boolean Implements IPlayback.StepIndietro
        Try
            If Not Me.bplaying Then
                ' Uses the position setter's one-frame-back case, which seeks three frames earlier
                ' and decodes forward.
                Me.CurrentPosition -= 1
            End If
            Return True
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-StepIndietro()", 0))
        End Try
        Return False
    End Function

    Private _stopping As Boolean = False
    Public Function [Stop]() As Object Implements IPlayback.Stop
        Try
            ' While set, callbacks and VideoUpdater return at once as buffers and the media are
            ' released; it is cleared on both exits.
            Me._stopping = True
            Me.FreeResource()
            Me.Disconnetti()

            If Not Me._pb Is Nothing Then
                Me.RefreshPB()
            End If
            Me._stopping = False
            Return True
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-[Stop]()", 0))
        End Try
        Me._stopping = False
        Return False
    End Function

    ''' <summary>
    ''' Player threads awaiting shutdown, keyed by the media Guid they were playing.
    ''' </summary>
    Private playerChiusura As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Runs on its own thread. It waits up to 10 seconds for the old player loop to end before
    ''' disposing its media on the proxy, so the loop is not still calling the proxy with a released
    ''' Guid. Errors are ignored.
    ''' </summary>
    Private Sub ChiudiTh(ByVal mguid As Guid)
        Try
            Dim player As Thread = CType(Me.playerChiusura(mguid), Thread)
            Me.playerChiusura.Remove(mguid)
            If player IsNot Nothing AndAlso player.IsAlive Then
                player.Join(10000)
            End If
            If Not SVGlobali.RemoteMediaFileProxy Is Nothing Then
                SVGlobali.RemoteMediaFileProxy.Dispose(mguid)
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Hands the open media and its player to ChiudiTh and clears mediaGuid, which ends the player
    ''' loop, without waiting for it. The state becomes disconnesso even when _inPlaying cannot be
    ''' taken within a second.
    ''' </summary>
    Private Sub Disconnetti()
        If Me._inPlaying.WaitOne(1000) Then
            Try
                Me.pbuf = IntPtr.Zero
                Dim th As New Thread(AddressOf Me.ChiudiTh)
                th.Name = "PlaybackCTL-Disconnetti"
                th.IsBackground = True
                th.Priority = ThreadPriority.BelowNormal
                ' Registered before the closer starts, so ChiudiTh finds the player under the
                ' Guid.
                Me.playerChiusura(Me.mediaGuid) = Me.tPlayer
                th.Start(Me.mediaGuid)
                Me.mediaGuid = Guid.Empty

                Me.tPlayer = Nothing
                Me._playState.stato = [enPlayState].disconnesso
                If Not Me._pb Is Nothing Then
                    Me._pb.hBMP = IntPtr.Zero
                End If
                ' Leaves a one-element index with no entry, so CurrentTime uses the timebase until
                ' Play loads a new one.
                Me.videoinfo = New String(0) {}
            Catch ex As Exception
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "PlaybackCTL-Disconnetti()", 0))
            End Try
            Me._inPlaying.Set()
        End If
        Me._playState.stato = [enPlayState].disconnesso
    End Sub

    ''' <summary>
    ''' The pb argument picks the output. A DoubleBufferControl, or a window handle to one, draws on
    ''' screen; a Guid sets the cache key with no control; True selects raw packet mode for
    ''' getFrame.
    ''' </summary>
    Sub New(ByVal pb As Object)
        Try
            FFMPegUtils.Init()
            Me.id = Guid.NewGuid
            Me._playState.stato = [enPlayState].disconnesso
            Me._pbRet = pb

            If Not Me.SetControl(pb) Then
                Me._pb = Nothing
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-New()", 0))
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for Nothing, a zero handle or an unlisted type. For a handle, a control that
    ''' is not a DoubleBufferControl fails the cast, raises OnError and returns False.
    ''' </summary>
    Private Function SetControl(ByVal pb As Object) As Boolean
        Try
            If pb IsNot Nothing Then
                If TypeOf (pb) Is Guid Then
                    Me._pb = Nothing
                    Me.id = CType(pb, Guid)
                ElseIf TypeOf (pb) Is DoubleBufferControl Then
                    Me._pb = CType(pb, DoubleBufferControl)
                    ' A newly set control shows frames at native size.
                    Me._pb.ShowOrigSize = True
                Else
                    If TypeOf (pb) Is IntPtr AndAlso CType(pb, IntPtr) <> IntPtr.Zero Then
                        Me._pb = CType(Control.FromHandle(CType(pb, IntPtr)), DoubleBufferControl)
                    Else
                        Me._pb = Nothing
                        Return False
                    End If
                End If

                Return True
            End If
        Catch ex As Exception
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "Playback-SetControl()", 0))
        End Try
        Return False
    End Function

    Private _eventsRows As EventiRecs
    Public Property EventsRows() As EventiRecs Implements IPlayback.EventsRows
        Get
            Return Me._eventsRows
        End Get
        Set(ByVal value As EventiRecs)
            Me._eventsRows = value
        End Set
    End Property

    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue is set before teardown, so frames still arriving from the player make
        ' media_RawDataCallback return. Cached bitmaps are disposed under the same lock that
        ' LeggiImmagine takes.
        If Not Me.disposedValue Then
            Try
                Me._stopping = True
                Me.disposedValue = True
                Me.Disconnetti()
                Me.FreeResource()
                SyncLock Me.CurrImage
                    For Each b As Object In Me.CurrImage.Values
                        If b IsNot Nothing Then
                            DirectCast(b, IDisposable).Dispose()
                        End If
                    Next
                    Me.CurrImage.Clear()
                End SyncLock
            Catch ex As Exception
            End Try
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di ripulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
