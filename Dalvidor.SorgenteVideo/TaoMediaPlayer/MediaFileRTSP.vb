' Wraps a Tao.FFmpeg input (file or RTSP stream) and reads its first decodable video stream. The
' constructor opens the input under a shared lock, records the video stream's size, pixel format
' and timebase, and opens its decoder. Play starts a background thread that runs
' VideoUpdaterThread, and ReadPacket pulls packets into a queue that owns their unmanaged memory.
' Dispose sets disposedValue first and then, under the same locker used by ReadPacket, frees the
' frame, the queued packets, the codec and the input. The constructor and ReadPacket check
' disposedValue between steps, so a Dispose from another thread makes them stop early.
Imports Tao.FFmpeg
Imports System.Threading
Imports System.Runtime.InteropServices

Namespace TaoMediaPlayer

    Partial Public Class MediaFileRTSP
        Implements IDisposable

        Public Event RawDataCallback(ByVal dwdataType As UInt32, ByVal avPacket As FFmpeg.AVPacket, ByVal vFrame As IntPtr)
        Public Event StreamLost()

        ''' <summary>
        ''' Starts signaled, so the first constructor goes straight through; every later one waits
        ''' until the previous one calls Set. Opening and probing inputs is thus serialized across
        ''' all instances.
        ''' </summary>
        Private Shared streamOpen As New AutoResetEvent(True)
        ''' <summary>
        ''' Runs once per type before any instance is built; an Init failure is swallowed, so
        ''' construction still goes ahead.
        ''' </summary>
        Shared Sub New()
            Try
                FFMPegUtils.Init()
            Catch ex As Exception

            End Try
        End Sub
        Private pFormatContext As IntPtr
        Private videoPacketQueue As New Queue
        Private vPacket As FFmpeg.AVPacket
        Private vFrame As IntPtr

        Private m_hasVideo As Boolean
        Public ReadOnly Property HasVideo() As Boolean
            Get
                Return m_hasVideo
            End Get
        End Property

        Private m_width As Integer
        Public ReadOnly Property Width() As Integer
            Get
                Return m_width
            End Get
        End Property

        Private m_height As Integer
        Public ReadOnly Property Height() As Integer
            Get
                Return m_height
            End Get
        End Property
        Private videoTimebase As Double

        Private _originalVideoFormat As FFmpeg.PixelFormat
        Public ReadOnly Property OriginalVideoFormat() As FFmpeg.PixelFormat
            Get
                Return _originalVideoFormat
            End Get
        End Property

        Dim locker As New Object()
        Private formatContext As FFmpeg.AVFormatContext
        Private m_Codec_ID As FFmpeg.CodecID = FFmpeg.CodecID.CODEC_ID_NONE

        ''' <summary>
        ''' Holds whatever the constructor assigned last, which is the codec id of the last stream
        ''' in the input that has a decoder, not necessarily the video stream.
        ''' </summary>
        Public ReadOnly Property Codec_ID() As FFmpeg.CodecID
            Get
                Return m_Codec_ID
            End Get
        End Property
        ''' <summary>
        ''' Turns the enum name into readable text: CODEC_ID_PCM_S16LE gives "PCM S16LE".
        ''' </summary>
        Public ReadOnly Property Codec_Name() As String
            Get
                Return m_Codec_ID.ToString.Replace("CODEC_ID_", String.Empty).Replace("_", " ")
            End Get
        End Property


        Public Sub New(ByVal filename As String)
            ' Every exit path, including the early Exit Sub branches, calls Set. Calling Set on an
            ' already signaled AutoResetEvent leaves it signaled, so the extra Set in Finally does
            ' no harm.
            streamOpen.WaitOne()
            Try
                ' Set when opening, probing or codec setup fails. Exceptions are caught and never
                ' passed to the caller, so a failed open leaves an object with HasVideo False.
                Dim badFile As Boolean = False
                Try

                    If disposedValue Then
                        streamOpen.Set()
                        Exit Sub
                    End If
                    If FFmpeg.av_open_input_file(pFormatContext, filename, IntPtr.Zero, 0, IntPtr.Zero) < 0 Then
                        Throw New Exception("Unable to open stream")
                    End If
                    If FFmpeg.av_find_stream_info(pFormatContext) < 0 Then
                        badFile = True
                    End If
                Catch ex As Exception
                    badFile = True
                End Try
                If Not badFile Then
                    Try
                        Dim formatContext = PtrToStructure(Of FFmpeg.AVFormatContext)(pFormatContext)
                        If disposedValue Then
                            streamOpen.Set()
                            Exit Sub
                        End If

                        ' With zero streams the range runs from 0 to -1, so the loop body never
                        ' executes.
                        For index As Integer = 0 To formatContext.nb_streams - 1
                            If disposedValue Then
                                streamOpen.Set()
                                Exit Sub
                            End If
                            Dim pStream As IntPtr = formatContext.streams(index)
                            Dim stream = PtrToStructure(Of FFmpeg.AVStream)(pStream)
                            Dim pCodecContext = stream.codec
                            Dim codecContext = PtrToStructure(Of FFmpeg.AVCodecContext)(pCodecContext)
                            Dim pCodec = FFmpeg.avcodec_find_decoder(codecContext.codec_id)
                            ' If no decoder exists, pCodec is zero and the helper's catch returns
                            ' a default structure, so the zero check that follows still decides
                            ' whether the stream is skipped.
                            Dim codec = PtrToStructure(Of FFmpeg.AVCodec)(pCodec)

                            If pCodec = IntPtr.Zero Then
                                Continue For
                            End If

                            Dim open As Boolean = False
                            ' Only video is acted on. DATA and AUDIO streams leave open False, and
                            ' the m_hasVideo guard makes only the first video stream count.
                            Select Case (codecContext.codec_type)
                                Case FFmpeg.CodecType.DATA
                                Case FFmpeg.CodecType.AUDIO

                                Case FFmpeg.CodecType.VIDEO
                                    If (Not m_hasVideo) Then
                                        m_hasVideo = True
                                        m_width = codecContext.width
                                        m_height = codecContext.height
                                        videoStream = stream
                                        _originalVideoFormat = codecContext.pix_fmt
                                        ' Seconds per timebase tick, for example num 1 and den 25
                                        ' give 0.04.
                                        videoTimebase = codecContext.time_base.num / CDbl(codecContext.time_base.den)
                                        open = True
                                    End If
                            End Select


                            ' Copies the managed copy back into the native codec context without
                            ' freeing the old native contents. This runs for every stream with a
                            ' decoder, not only the one that gets opened.
                            Marshal.StructureToPtr(codecContext, stream.codec, False)

                            m_Codec_ID = codecContext.codec_id

                            If open Then
                                ' A failure here throws into the outer catch, which marks the
                                ' input as bad.
                                If (FFMPegUtils.avcodec_open(stream.codec, pCodec) < 0) Then
                                    Throw New Exception("Unable to open codec")
                                End If
                            End If
                        Next

                    Catch ex As Exception
                        badFile = True
                    End Try
                End If

                If Not badFile Then
                    If (Not m_hasVideo) Then

                    End If
                End If

            Catch ex As Exception
            Finally
                streamOpen.Set()
            End Try

        End Sub

        Private tPlayer As Thread = Nothing
        Private bplaying As Boolean = False
        Public Sub Play()
            Try
                ' A new thread starts only if none exists or the last one has ended. Calling Play
                ' while the thread is still alive changes nothing, including bplaying.
                If tPlayer Is Nothing OrElse Not tPlayer.IsAlive Then
                    tPlayer = New Thread(AddressOf VideoUpdaterThread)
                    tPlayer.Name = "SorgenteVideo-MediaFile-Player"
                    tPlayer.IsBackground = True
                    tPlayer.Priority = ThreadPriority.BelowNormal
                    bplaying = True
                    tPlayer.Start()
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Only clears the flag that Play set; it neither waits for nor ends the player thread.
        ''' </summary>
        Public Sub [Stop]()
            Try
                bplaying = False
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Returns True for any packet read, even one that is dropped because it is not video. It
        ''' returns False at end of input, on a read error, after disposal or on an exception.
        ''' Holding locker keeps Chiudi from closing pFormatContext during the read.
        ''' </summary>
        Private Function ReadPacket() As Boolean

            Try
                SyncLock locker
                    If disposedValue Then
                        Return False
                    End If
                    Dim packet As FFmpeg.AVPacket
                    Dim pPacket = Allocate(Of FFmpeg.AVPacket)()
                    If (FFmpeg.av_read_frame(pFormatContext, pPacket) < 0) Then
                        Marshal.FreeHGlobal(pPacket)
                        Return False
                    End If
                    If disposedValue Then
                        FFmpeg.av_free_packet(pPacket)
                        Marshal.FreeHGlobal(pPacket)
                        Return False
                    End If

                    packet = PtrToStructure(Of FFmpeg.AVPacket)(pPacket)
                    ' Saves the unmanaged block's address inside the queued copy, so whoever
                    ' dequeues it can call av_free_packet and FreeHGlobal on it later.
                    packet.priv = pPacket

                    If disposedValue Then
                        FFmpeg.av_free_packet(pPacket)
                        Marshal.FreeHGlobal(pPacket)
                        Return False
                    End If

                    ' A queued packet keeps its unmanaged memory alive; every other packet is
                    ' released at once.
                    If (m_hasVideo AndAlso packet.stream_index = videoStream.index) Then
                        videoPacketQueue.Enqueue(packet)
                    Else
                        FFmpeg.av_free_packet(pPacket)
                        Marshal.FreeHGlobal(pPacket)
                    End If
                    Return True
                End SyncLock

            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the type's default value instead of throwing when marshaling fails.
        ''' </summary>
        Private Shared Function PtrToStructure(Of T)(ByVal pointer As IntPtr) As T
            Try
                Return CType(Marshal.PtrToStructure(pointer, GetType(T)), T)
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns IntPtr.Zero if allocation throws.
        ''' </summary>
        Private Shared Function Allocate(Of T)() As IntPtr
            Try
                Return Marshal.AllocHGlobal(Marshal.SizeOf(GetType(T)))
            Catch ex As Exception
            End Try
            Return IntPtr.Zero
        End Function

        ''' <summary>
        ''' Releases both the FFmpeg packet data and the HGlobal block of each queued packet before
        ''' emptying the queue. Without this, every packet still in the queue would leak its
        ''' unmanaged memory.
        ''' </summary>
        Protected Sub SvuotaCoda()
            Try
                For Each p In videoPacketQueue
                    Dim packet As FFmpeg.AVPacket = p
                    FFmpeg.av_free_packet(packet.priv)
                    Marshal.FreeHGlobal(packet.priv)
                Next
                videoPacketQueue.Clear()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Frees the decoded frame, the queued packets and the codec, then closes the input in a
        ''' separate Try so that it is attempted even if the earlier steps fail.
        ''' </summary>
        Protected Sub Chiudi()
            Try
                If vFrame <> IntPtr.Zero Then
                    FFmpeg.av_free(vFrame)
                End If
                SvuotaCoda()

                If videoStream.codec <> IntPtr.Zero Then
                    FFMPegUtils.chiudi_codec(videoStream.codec)
                    ' Zeroing the pointer keeps a later call from closing the same codec twice.
                    videoStream.codec = IntPtr.Zero
                End If

            Catch ex As Exception
                Try
                    videoStream.codec = IntPtr.Zero
                Catch exx As Exception
                End Try
            End Try
            Try
                FFmpeg.av_close_input_file(pFormatContext)
            Catch ex As Exception
            End Try
        End Sub

        Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                ' Set before taking the lock, so a ReadPacket or constructor running on another
                ' thread sees it at its next check and stops. The lock then waits for any read in
                ' progress to finish before Chiudi runs.
                Me.disposedValue = True
                SyncLock locker
                    Chiudi()
                End SyncLock
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class
End Namespace
