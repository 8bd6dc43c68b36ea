Imports System.Runtime.InteropServices
Imports System.Timers
Imports System.IO
Imports Dalvidor.SorgenteVideo

Imports DirectShowLib

''' <summary>
''' Plays one audio file at a time through a DirectShow filter graph that is rebuilt for each new
''' file. A timer polls the playback position and the class raises progress and completion events.
''' </summary>
Public Class AudioPlayer
    Private clipFile As String
    Private firstActive As Boolean
    Private clipType As ClipType
    ''' <summary>
    ''' The Play toggle reads this state. CloseInterfaces leaves it at Init, PlayClip sets Running,
    ''' and Stop sets Stopped.
    ''' </summary>
    Private _playState As PlayState = PlayState.Init
    Private fullScreen As Boolean

    Private graphBuilder As IGraphBuilder

    Private mediaCtrl As IMediaControl

    Private mediaEvt As IMediaEventEx

    Private mediaSeek As IMediaSeeking

    Private mediaPos As IMediaPosition

    Private basicAudio As IBasicAudio

    ''' <summary>
    ''' Last volume on the 0–100 scale. GetInterfaces reapplies it to every new graph, so the level
    ''' survives a change of file.
    ''' </summary>
    Private savedVolume As Integer = 50

    ''' <summary>
    ''' Level on the 0–100 scale that Mute restores when it is called while the volume is already at
    ''' the minimum.
    ''' </summary>
    Private savedMute As Integer = 50

    Private drainWin As IntPtr

    Private Const WM_GRAPHNOTIFY As Integer = &H8001

    Public Event OnCurrentPos(ByVal sender As Object, ByVal e As CamPlayEventArgs)
    Public Event OnFilePlayComplete(ByVal sender As Object)

    ''' <summary>
    ''' Polls the graph every 300 ms. PlayClip turns AutoReset off, so each tick restarts the timer
    ''' only while the clip is mid-play. Elapsed is raised on a thread-pool thread.
    ''' </summary>
    Private WithEvents tmr As New Timers.Timer(300)

    ''' <summary>
    ''' Current and stop positions in DirectShow reference-time units of 100 ns, last sampled by
    ''' tmr_Elapsed. CurrentPosition, EndPosition and CurrentTime read these cached values, not the
    ''' graph.
    ''' </summary>
    Private pcur As Long
    Private pstop As Long

    ''' <summary>
    ''' Reports Init whenever no graph exists, whatever _playState holds.
    ''' </summary>
    Public ReadOnly Property Play_State() As PlayState
        Get
            If mediaCtrl Is Nothing Then
                _playState = PlayState.Init
            End If
            Return _playState
        End Get
    End Property

    ''' <summary>
    ''' Builds a graph for clipFile and casts it to every interface the class uses. Any exception
    ''' makes it return False.
    ''' </summary>
    Private Function GetInterfaces() As Boolean
        Dim rtn As Integer = 0

        Dim t As Type = Nothing

        Dim source As Object = Nothing
        Try
            Dim CLSID_FilterGraph As New Guid(&HE436EBB3UI, &H524F, &H11CE, &H9F, &H53, &H0, &H20, &HAF, &HB, &HA7, &H70)
            t = GetType(FilterGraph)
            If t Is Nothing Then
                Throw New NotSupportedException("DirectX (8.1 or higher) not installed?")
            End If
            source = Activator.CreateInstance(t)
            graphBuilder = DirectCast(source, IGraphBuilder)
            source = Nothing
            ' cast to graph builder
            ' Have the graph builder construct its the appropriate graph automatically
            rtn = graphBuilder.RenderFile(clipFile, Nothing)
            ' RenderFile signals failure with a negative HRESULT. ThrowExceptionForHR turns that
            ' into an exception, which the Catch maps to False.
            If rtn < 0 Then
                Marshal.ThrowExceptionForHR(rtn)
            End If
            ' Get the media control interface
            mediaCtrl = DirectCast(graphBuilder, IMediaControl)
            ' Get the media event interface
            mediaEvt = DirectCast(graphBuilder, IMediaEventEx)

            ' Get the media seeking interface
            mediaSeek = DirectCast(graphBuilder, IMediaSeeking)

            ' Get the media positioning interface
            mediaPos = DirectCast(graphBuilder, IMediaPosition)

            ' Query for audio interfaces
            basicAudio = TryCast(graphBuilder, IBasicAudio)

            ' Pushes the remembered 0–100 volume into the newly built graph.
            Volume = savedVolume
            Return True
        Catch ex As Exception
            Return False

        Finally
            If Not (source Is Nothing) Then
                Marshal.ReleaseComObject(source)
            End If
            source = Nothing
        End Try
    End Function

    ''' <summary>
    ''' With the same file and an existing graph, this acts as a pause/resume toggle. A different
    ''' non-empty file rebuilds the graph through PlayClip. An empty string only toggles whatever is
    ''' loaded, and returns False when nothing is loaded.
    ''' </summary>
    Public Function Play(ByVal faudio As String) As Boolean
        If clipFile = faudio AndAlso Not mediaCtrl Is Nothing Then
            'continue
        ElseIf Not String.IsNullOrEmpty(faudio) Then
            clipFile = faudio
            Return Me.PlayClip()
        End If

        If mediaCtrl Is Nothing Then
            Return False
        End If

        If _playState = PlayState.Paused OrElse _playState = PlayState.Stopped Then
            If mediaCtrl.Run() >= 0 Then
                ' Each resume resets any ModifyRate change back to normal speed.
                PlayRate = 1
                ' pcur equals pstop after the previous run reached its end, so resuming then
                ' restarts from 0. Otherwise playback continues from the position the timer last
                ' sampled, because Stop rewinds the graph itself to the start.
                If pcur = pstop Then
                    pcur = 0
                End If
                CurrentPosition = pcur
                tmr.Start()
                _playState = PlayState.Running
                Return True
            End If
        ElseIf _playState = PlayState.Running Then
            ' Only a return of 0 counts as paused here. Any other value leaves _playState as
            ' Running and the call returns False.
            If mediaCtrl.Pause() = 0 Then
                _playState = PlayState.Paused
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The order matters. The old graph is released first, then the new one is built and checked
    ''' for audio, then it is run. Only a successful Run resets the position and starts polling.
    ''' </summary>
    Private Function PlayClip() As Boolean
        Try
            ' Clean up any leftovers
            Me.CloseInterfaces()

            ' Set up filter graph, and get interfaces
            If Not Me.GetInterfaces() Then
                Return False
            End If

            Me.CheckClipType()

            ' Perform additional setup depending on clip type, if any
            If clipType = ClipType.None Then
                ' A graph without IBasicAudio is rejected, so a file that renders with no audio
                ' path returns False.
                Return False
            End If

            ' Initialize video window
            InitPlayerWindow()


            ' Have the graph start playing
            Dim rtn As Integer = mediaCtrl.Run()
            If rtn >= 0 Then
                Me.CurrentPosition = 0
                ' With AutoReset off the timer fires once, and tmr_Elapsed restarts it while the
                ' clip is still playing.
                tmr.AutoReset = False
                tmr.Start()
                _playState = PlayState.Running
            End If

            Return rtn >= 0

        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' There are two outcomes: None when the graph exposes no IBasicAudio, otherwise AudioOnly.
    ''' </summary>
    Private Sub CheckClipType()
        If basicAudio Is Nothing Then
            clipType = ClipType.None
        Else
            clipType = ClipType.AudioOnly
        End If
    End Sub

    ''' <summary>
    ''' Succeeds only from the Paused or Running state.
    ''' </summary>
    Public Function [Stop]() As Boolean
        If mediaCtrl Is Nothing OrElse mediaSeek Is Nothing Then
            Return False
        End If
        If _playState <> PlayState.Paused AndAlso _playState <> PlayState.Running Then
            Return False
        End If

        Dim hr As Integer = mediaCtrl.Stop()
        _playState = PlayState.Stopped

        Dim dsLong As New DsLong(0)
        ' Seeks back to the start and then pauses. This leaves the graph cued at position 0 while
        ' _playState reads Stopped, so the next Play takes the resume branch and calls Run.
        hr = mediaSeek.SetPositions(dsLong, AMSeekingSeekingFlags.AbsolutePositioning, Nothing, AMSeekingSeekingFlags.NoPositioning)
        hr = mediaCtrl.Pause()
        ' The result reflects only the Pause call, because its HRESULT overwrites the one from
        ' Stop.
        Return hr >= 0
    End Function

    Private Function InitPlayerWindow() As Boolean
        Return True 'audio ONLY
    End Function

    ''' <summary>
    ''' Drains queued graph events without waiting (timeout 0) until GetEvent fails. Each event's
    ''' parameters are freed, and a Complete event stops the clip.
    ''' </summary>
    Private Sub OnGraphNotify()
        Dim c As EventCode
        Dim p1, p2 As IntPtr
        Dim hr As Integer = 0

        Do
            hr = mediaEvt.GetEvent(c, p1, p2, 0)

            If hr < 0 Then
                Exit Do
            End If

            hr = mediaEvt.FreeEventParams(c, p1, p2)

            ' If this is the end of the clip, reset to beginning
            If c = DirectShowLib.EventCode.Complete Then
                Me.OnClipCompleted()
            End If
        Loop While hr = 0
    End Sub


    ''' <summary>
    ''' Get returns the cached pcur. Set seeks the graph directly, and pcur does not change until
    ''' the next timer tick.
    ''' </summary>
    Public Property CurrentPosition() As Long
        Get
            Try
                If Not (mediaCtrl Is Nothing) Then
                    Return pcur
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
        Set(ByVal value As Long)
            Try
                If Not (mediaCtrl Is Nothing) Then
                    Dim hr As Integer
                    Dim pCurrent As New DsLong(value)
                    Dim stopPos As New DsLong(0)

                    ' NoPositioning leaves the stop position unchanged, so only the current
                    ' position moves.
                    hr = mediaSeek.SetPositions(pCurrent, AMSeekingSeekingFlags.AbsolutePositioning, stopPos, AMSeekingSeekingFlags.NoPositioning)
                End If
            Catch ex As Exception

            End Try
        End Set
    End Property

    Public ReadOnly Property EndPosition() As Long
        Get
            If Not (mediaCtrl Is Nothing) Then
                Return pstop
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Converts the cached pcur to milliseconds relative to the earliest seekable position. For
    ''' example, pcur 25,000,000 with an available start of 0 gives 2.5 s, which is 2,500 ms.
    ''' </summary>
    Public Overridable Property CurrentTime() As TimeSpan
        Get
            If ((mediaCtrl Is Nothing) Or (mediaSeek Is Nothing)) Then
                Return New TimeSpan()

            End If
            Dim pCurDouble As Double = pcur
            pCurDouble = pCurDouble / 10000000
            Dim plStart As Long, plStop As Long
            mediaSeek.GetAvailable(plStart, plStop)
            Dim dbStart As Double = plStart

            dbStart = dbStart / 10000000
            pCurDouble -= dbStart
            Return New TimeSpan(0, 0, 0, 0, Math.Truncate(pCurDouble * 1000))
        End Get
        Set(ByVal value As TimeSpan)
            If ((mediaCtrl Is Nothing) Or (mediaSeek Is Nothing)) Then
                Return
            End If

            Dim dblValue As Double, dbLStop As Double

            ' A paused or stopped graph is first resumed through Play(String.Empty), so setting
            ' the time also starts playback.
            If Me._playState <> PlayState.Running Then
                Me.Play(String.Empty)
            End If

            ' The following only applies to files

            If mediaSeek Is Nothing Then
                Return
            End If
            ' Convert time passed to the function in # of seconds
            ' to position within file
            dblValue = value.TotalSeconds
            ' Converts seconds to reference-time units, where 1 s is 10,000,000 units.
            dblValue = dblValue * 10000000

            ' Set to position requested, but make sure we stay within the current clip
            Dim hr As Integer
            Dim pStart As Long, pLStop As Long
            mediaSeek.GetAvailable(pStart, pLStop)
            Dim dblStart As Double

            dbLStop = pLStop
            dblStart = pStart

            dblValue += dblStart
            ' Clamps to the end of the seekable range. Asking for 90 s in a 60 s clip that starts
            ' at 0 seeks to 600,000,000 units.
            If dblValue > dbLStop Then
                dblValue = dbLStop
            End If
            Dim pCurrent As New DsLong(CLng(dblValue))
            Dim pStopP As New DsLong(0)

            hr = mediaSeek.SetPositions(pCurrent, AMSeekingSeekingFlags.AbsolutePositioning, pStopP, AMSeekingSeekingFlags.NoPositioning)
        End Set
    End Property
    ''' <summary>
    ''' Length of the seekable range in milliseconds. A range from 0 to 1,800,000,000 units gives
    ''' 180,000 ms, which is three minutes.
    ''' </summary>
    Public ReadOnly Property EndTime() As TimeSpan
        Get
            If ((mediaCtrl Is Nothing) Or (mediaSeek Is Nothing)) Then
                Return New TimeSpan()

            End If
            Dim pStart As Long, pLStop As Long
            mediaSeek.GetAvailable(pStart, pLStop)
            Dim dbStart As Double = pStart
            Dim dbStop As Double = pLStop
            dbStart = dbStart / 10000000
            dbStop = dbStop / 10000000
            dbStop -= dbStart
            Return New TimeSpan(0, 0, 0, 0, Math.Truncate(dbStop * 1000))
        End Get
    End Property
    ''' <summary>
    ''' Every tick refreshes pcur and pstop, but progress events are raised only while the graph is
    ''' Running. When the position equals the stop position the clip counts as finished: a final
    ''' progress event with PlayComplete set, then Stop, then OnFilePlayComplete.
    ''' </summary>
    Private Sub tmr_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles tmr.Elapsed
        Try
            If (Not mediaCtrl Is Nothing) And (Not mediaSeek Is Nothing) Then
                Dim state As FilterState
                ' Waits up to 100 ms for a pending state change before reading the state.
                mediaCtrl.GetState(100, state)
                mediaSeek.GetPositions(pcur, pstop)


                If state = FilterState.Running Then
                    Dim cpe As New CamPlayEventArgs(0, pstop, pcur, _playRate, False)

                    If pcur <> pstop Then
                        cpe.PlayComplete = False
                        RaiseEvent OnCurrentPos(Me, cpe)
                        ' Rearms the one-shot timer. The finished branch does not rearm it, so
                        ' polling ends with the clip.
                        tmr.Start()
                    Else
                        cpe.PlayComplete = True
                        RaiseEvent OnCurrentPos(Me, cpe)

                        Me.OnClipCompleted()


                        RaiseEvent OnFilePlayComplete(Me)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Completion is handled by Stop, which rewinds the graph to position 0.
    ''' </summary>
    Private Sub OnClipCompleted()
        Me.Stop()
    End Sub

    ''' <summary>
    ''' Volume is kept on a 0–100 scale and mapped to DirectShow attenuation, in hundredths of a
    ''' decibel, by 1000·log10(v²/10000). So 100 gives 0 (full volume), 50 gives −602 and 10 gives
    ''' −2000.
    ''' </summary>
    Public Property Volume() As Integer
        Get
            ' Unfortunately, the video renderer doesn't implement
            ' basic audio so this isn't likely to work if playing
            ' a video clip
            If Not (basicAudio Is Nothing) Then
                Dim hr As Integer
                Dim dsVolume As Integer
                hr = basicAudio.get_Volume(dsVolume)
                ' Inverse of the setter's mapping: −602 gives √(10^−0.602 · 10000), which is about
                ' 50.
                savedVolume = Math.Sqrt(Math.Pow(10, dsVolume / 1000.0F) * 10000)
            End If


            Return savedVolume
        End Get
        Set(ByVal value As Integer)
            ' If this was really a slider control, we could set TickFrequency
            ' to 1000 to match the steps in a DirectSound volume control.
            ' However, since it is a Trackbar, we'll have to map the values
            ' between Trackbar.Minimum and Trackbar.Maximum to between
            ' DirectShowVolume.VOLUME_MIN and DirectShowVolume.VOLUME_MAX
            Dim dsValue As Integer

            ' Clamp the value between 0 and 100
            Dim newVolume As Double = value
            If newVolume > 100 Then
                newVolume = 100
            End If
            If newVolume < 0 Then
                newVolume = 0
            End If

            ' If the slider is all the way down, use the minimum setting;
            ' otherwise scale the slider range in the same proportions.
            dsValue = DirectShowVolume.VOLUME_MIN
            savedVolume = 0

            ' Zero, or any value clamped to zero, stays at the minimum, because log10(0) is
            ' undefined.
            If newVolume > 0 Then
                Dim mb As Single
                Dim min As Single = CSng(Math.Pow(newVolume, 2)) * 0.0001F
                mb = CSng(Math.Log10(min))

                dsValue = Math.Truncate(mb * 1000)
                savedVolume = newVolume
            End If

            ' Set the new value

            If Not (basicAudio Is Nothing) Then basicAudio.put_Volume(dsValue)
        End Set
    End Property
    ''' <summary>
    ''' Toggles between silence and a remembered level. At −602 it records 50 in savedMute and drops
    ''' to the minimum. Called again at the minimum, it restores −602 from that 50.
    ''' </summary>
    Public Sub Mute()
        Try
            If (Me.graphBuilder Is Nothing) OrElse (basicAudio Is Nothing) Then
                Return
            End If

            Dim dsVolume As Integer
            Dim hr As Integer = basicAudio.get_Volume(dsVolume)
            ' If the current volume cannot be read, the method returns without changing anything.
            If (hr <> 0) Then
                Return
            End If

            If (dsVolume <> DirectShowVolume.VOLUME_MIN) Then
                savedMute = Math.Sqrt(Math.Pow(10, dsVolume / 1000.0F) * 10000)
                dsVolume = DirectShowVolume.VOLUME_MIN
            Else
                Dim mb As Single
                Dim min As Single = CSng(savedMute ^ 2) * 0.0001F
                mb = CSng(Math.Log10(min))

                dsVolume = Math.Truncate(mb * 1000)
            End If

            hr = basicAudio.put_Volume(dsVolume)
        Catch ex As Exception

        End Try
    End Sub

    Private _playRate As Double
    ''' <summary>
    ''' The getter reads the rate from the graph and returns −1 when there is no graph. The setter
    ''' stores the value even when no graph can take it.
    ''' </summary>
    Public Property PlayRate() As Double
        Get
            If Not mediaPos Is Nothing Then
                ' Get the rate from the media positioning control
                Dim rate As Double
                Dim hr As Integer = mediaPos.get_Rate(rate)
                _playRate = rate
                Return rate
            End If
            Return -1
        End Get
        Set(ByVal value As Double)
            SetRate(value)
            _playRate = value
        End Set
    End Property

    ''' <summary>
    ''' Adds to the graph's current rate, so 1.0 with an adjustment of 0.5 becomes 1.5. With no
    ''' graph nothing changes.
    ''' </summary>
    Public Sub ModifyRate(ByVal rateAdjust As Double)
        If Not mediaPos Is Nothing Then
            ' If the adjustment is zero, or we can't get a previous
            ' rate, then don't make any adjustment
            If rateAdjust = 0 Then
                Return
            End If
            Dim rate As Double
            Dim hr As Integer = mediaPos.get_Rate(rate)
            If hr < 0 Then
                Return
            End If
            rate += rateAdjust
            hr = mediaPos.put_Rate(rate)
        End If
    End Sub

    Private Sub SetRate(ByVal newRate As Double)
        If mediaPos Is Nothing Then
            Return
        End If
        Dim hr As Integer
        hr = mediaPos.put_Rate(newRate)
    End Sub

    ''' <summary>
    ''' DirectShow's IGraphBuilder object is actually
    ''' a COM aggregation of many different interfaces.
    ''' Accordingly, the Marshal.ReleaseComObject method
    ''' decrements the reference count thus destroying the
    ''' whole object when then all of the interface have
    ''' been released.  Therefore, you are releasing all
    ''' of the interfaces from one object, in essence,
    ''' when you release only the IGraphBuilder interface.
    ''' </summary>
    Private Sub CloseInterfaces()

        Try
            Dim hr As Integer
            If Not (mediaCtrl Is Nothing) Then
                ' Stop the graph
                hr = mediaCtrl.StopWhenReady()
                mediaCtrl = Nothing
            End If
            _playState = PlayState.Stopped
            If Not (mediaEvt Is Nothing) Then
                ' Detaches any notification window from the event interface before that interface
                ' is dropped.
                hr = mediaEvt.SetNotifyWindow(IntPtr.Zero, WM_GRAPHNOTIFY, IntPtr.Zero)
                mediaEvt = Nothing
            End If


            mediaSeek = Nothing

            mediaPos = Nothing

            basicAudio = Nothing

            If Not (graphBuilder Is Nothing) Then
                Marshal.ReleaseComObject(graphBuilder)
            End If
            graphBuilder = Nothing

            ' Ends in Init, so Play_State and the Play toggle treat the object as having no clip
            ' until PlayClip succeeds.
            _playState = PlayState.Init
        Catch generatedExceptionName As Exception
        End Try
    End Sub

End Class
