Imports Tao.FFmpeg
Imports System.Threading
Imports System.Runtime.InteropServices

Namespace TaoMediaPlayer

    ''' <summary>
    ''' A recorded file played in this process through FFmpeg (the media of Playback): its video
    ''' stream is decoded frame by frame to YUV420P and each frame goes to RawDataCallback
    ''' (enDwdataType.vResolution, the frame's AVPicture and its packet), on a player thread paced by
    ''' the stream's time base and the play rate. Positions count frames as the remote media server
    ''' does: CurrentPosition is the last frame decoded, setting it makes that frame the next one
    ''' (shown at once when not playing); FileCompleted comes past the last frame.
    ''' </summary>
    Public Class MediaFile

        Public Event RawDataCallback(ByVal dwdataType As UInteger, ByRef avPacket As FFmpeg.AVPacket, ByRef vFrame As IntPtr, ByVal len As Integer)
        Public Event FileCompleted()
        Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
        Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)

        Private pFormatContext As IntPtr
        Private pCodecContext As IntPtr
        Private videoIndex As Integer
        Private vFrame As IntPtr
        Private _width, _height As Integer
        Private _codecID As FFmpeg.CodecID
        Private _length As Long
        Private _durata As Long
        ''' <summary>Seconds a frame.</summary>
        Private timebase As Double
        Private successivo As Long
        Private velocita As Double = 1
        Private bplaying As Boolean = False
        Private tPlayer As Thread
        ''' <summary>One frame decoded at a time, and none while the file closes.</summary>
        Private locker As New Object

        ''' <summary>durata: the recording's seconds (0 when unknown).</summary>
        Public Sub New(ByVal path As String, ByVal durata As Long)
            FFMPegUtils.Init()
            If FFmpeg.av_open_input_file(pFormatContext, path, IntPtr.Zero, 0, IntPtr.Zero) < 0 Then
                Throw New IO.IOException("Impossibile aprire " & path)
            End If
            If FFmpeg.av_find_stream_info(pFormatContext) >= 0 Then
                Dim fc = CType(Marshal.PtrToStructure(pFormatContext, GetType(FFmpeg.AVFormatContext)), FFmpeg.AVFormatContext)
                For i As Integer = 0 To fc.nb_streams - 1
                    Dim stream = CType(Marshal.PtrToStructure(fc.streams(i), GetType(FFmpeg.AVStream)), FFmpeg.AVStream)
                    Dim cc = CType(Marshal.PtrToStructure(stream.codec, GetType(FFmpeg.AVCodecContext)), FFmpeg.AVCodecContext)
                    If cc.codec_type = FFmpeg.CodecType.VIDEO AndAlso FFMPegUtils.avcodec_open(stream.codec, FFmpeg.avcodec_find_decoder(cc.codec_id)) >= 0 Then
                        pCodecContext = stream.codec
                        videoIndex = stream.index
                        _width = cc.width
                        _height = cc.height
                        _codecID = cc.codec_id
                        _length = stream.nb_frames
                        timebase = cc.time_base.num / CDbl(cc.time_base.den)
                        Exit For
                    End If
                Next
            End If
            If pCodecContext = IntPtr.Zero Then
                FFmpeg.av_close_input_file(pFormatContext)
                Throw New IO.InvalidDataException("Nessun video decodificabile in " & path)
            End If
            vFrame = FFmpeg.avcodec_alloc_frame()
            _durata = durata
        End Sub

        Public ReadOnly Property Width() As Integer
            Get
                Return _width
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return _height
            End Get
        End Property

        Public ReadOnly Property Codec_ID() As FFmpeg.CodecID
            Get
                Return _codecID
            End Get
        End Property

        ''' <summary>Frames.</summary>
        Public ReadOnly Property Length() As Long
            Get
                Return _length
            End Get
        End Property

        ''' <summary>Seconds: the recording's duration given at opening, else frames by time base.</summary>
        Public ReadOnly Property LengthTime() As Long
            Get
                If _durata > 0 Then Return _durata
                Return CLng(_length * timebase)
            End Get
        End Property

        Public Property CurrentPosition() As Long
            Get
                Return Math.Max(0, successivo - 1)
            End Get
            Set(ByVal value As Long)
                SyncLock locker
                    successivo = Math.Max(0, Math.Min(value, _length))
                    FFmpeg.av_seek_frame(pFormatContext, videoIndex, successivo, 0)
                End SyncLock
                If Not bplaying Then StepAvanti()
            End Set
        End Property

        ''' <summary>Seconds from the start.</summary>
        Public Property CurrentTime() As Double
            Get
                Return CurrentPosition * timebase
            End Get
            Set(ByVal value As Double)
                CurrentPosition = CLng(Math.Floor(value / timebase))
            End Set
        End Property

        ''' <summary>
        ''' Plays from the next frame. The packets go with every decoded frame, so rawPackets (the
        ''' caller keeps them for getFrame) asks nothing more.
        ''' </summary>
        Public Sub Play(ByVal rawPackets As Boolean)
            bplaying = True
            If tPlayer Is Nothing OrElse Not tPlayer.IsAlive Then
                tPlayer = New Thread(AddressOf VideoUpdaterThread)
                tPlayer.Name = "SorgenteVideo-MediaFile-Player"
                tPlayer.IsBackground = True
                tPlayer.Priority = ThreadPriority.BelowNormal
                tPlayer.Start()
            End If
        End Sub

        ''' <summary>The player thread ends after its current frame.</summary>
        Public Sub Pausa()
            bplaying = False
        End Sub

        Public Sub SetPlayRate(ByVal x As Double)
            velocita = x
        End Sub

        ''' <summary>The next frame, when not playing.</summary>
        Public Sub StepAvanti()
            If Not bplaying AndAlso Not Decodifica() Then RaiseEvent FileCompleted()
        End Sub

        ''' <summary>The frame before the current one, when not playing.</summary>
        Public Sub StepIndietro()
            If Not bplaying Then CurrentPosition -= 1
        End Sub

        ''' <summary>Stops the player and closes the file.</summary>
        Public Sub StopEChiudi()
            bplaying = False
            SyncLock locker
                If pFormatContext = IntPtr.Zero Then Return
                FFmpeg.av_free(vFrame)
                FFMPegUtils.chiudi_codec(pCodecContext)
                FFmpeg.av_close_input_file(pFormatContext)
                vFrame = IntPtr.Zero
                pCodecContext = IntPtr.Zero
                pFormatContext = IntPtr.Zero
            End SyncLock
        End Sub

        Private Sub VideoUpdaterThread()
            Try
                Dim sw As New Stopwatch
                While bplaying
                    sw.Restart()
                    If Not Decodifica() Then
                        bplaying = False
                        RaiseEvent FileCompleted()
                        Exit While
                    End If
                    Thread.Sleep(CInt(Math.Max(1000 * timebase / velocita - sw.ElapsedMilliseconds, 1)))
                End While
            Catch ex As Exception
                bplaying = False
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "MediaFile-VideoUpdaterThread()", 0))
            End Try
        End Sub

        ''' <summary>Decodes the next frame of the video stream and hands it on; False past the last.</summary>
        Private Function Decodifica() As Boolean
            SyncLock locker
                If pFormatContext = IntPtr.Zero Then Return False
                Dim pPacket As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(FFmpeg.AVPacket)))
                Try
                    While FFmpeg.av_read_frame(pFormatContext, pPacket) >= 0
                        Dim packet = CType(Marshal.PtrToStructure(pPacket, GetType(FFmpeg.AVPacket)), FFmpeg.AVPacket)
                        Dim got As Integer = 0
                        If packet.stream_index = videoIndex Then FFmpeg.avcodec_decode_video(pCodecContext, vFrame, got, packet.data, packet.size)
                        If got <> 0 Then
                            successivo = packet.pts + 1
                            RaiseEvent RawDataCallback(enDwdataType.vResolution, packet, vFrame, packet.size)
                        End If
                        FFmpeg.av_free_packet(pPacket)
                        If got <> 0 Then Return True
                    End While
                    Return False
                Finally
                    Marshal.FreeHGlobal(pPacket)
                End Try
            End SyncLock
        End Function
    End Class
End Namespace
