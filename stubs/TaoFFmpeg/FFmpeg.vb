' Stand-in for Tao.FFmpeg (the .NET binding of FFmpeg's libavformat, libavcodec and libswscale),
' which no registry serves. Only the members that Dalvidor.SorgenteVideo calls (FFMPegUtils, PlaybackCTL, Playback,
' MediaFile, MediaFileRTSP, RecodingVideo), over plain code: the input files are the recordings'
' AVI files, read through the AviFile stand-in (one video stream of JPEG pictures, a packet a
' frame); an address that is no such file (rtsp:// too) cannot be opened. The one decoder is MJPEG,
' giving YUV420P pictures (System.Drawing decodes the JPEG); swscale converts YUV420P to BGR24.
' Structures hold only the fields read, in memory taken from the unmanaged heap.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Tao.FFmpeg
    Public NotInheritable Class FFmpeg
        Public Enum CodecType
            VIDEO = 0
            AUDIO = 1
            DATA = 2
        End Enum

        Public Enum CodecID
            CODEC_ID_NONE = 0
            CODEC_ID_MJPEG = 8
        End Enum

        Public Enum PixelFormat
            PIX_FMT_YUV420P = 0
            PIX_FMT_BGR24 = 3
        End Enum

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVRational
            Public num As Integer
            Public den As Integer
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVFormatContext
            Public nb_streams As Integer
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Public streams() As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVStream
            Public index As Integer
            Public codec As IntPtr
            Public nb_frames As Long
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVCodecContext
            Public codec_type As CodecType
            Public codec_id As CodecID
            Public width As Integer
            Public height As Integer
            Public pix_fmt As PixelFormat
            ''' <summary>Seconds a frame: num / den.</summary>
            Public time_base As AVRational
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVCodec
            Public type As CodecType
            Public id As CodecID
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVPacket
            ''' <summary>The frame's number: the stream counts time in frames.</summary>
            Public pts As Long
            Public data As IntPtr
            Public size As Integer
            Public stream_index As Integer
            Public priv As IntPtr
        End Structure

        ''' <summary>A picture's planes and their line sizes (also the head of a decoded frame).</summary>
        <StructLayout(LayoutKind.Sequential)>
        Public Structure AVPicture
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public data() As IntPtr
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Public linesize() As Integer
        End Structure

        ''' <summary>An open input file: its reader, the next frame to read, its stream and codec context.</summary>
        Private Class Ingresso
            Public avi As AviFile.AviManager
            Public video As AviFile.VideoStream
            Public successivo As Integer
            Public stream As IntPtr
            Public codec As IntPtr
        End Class

        Private Shared ReadOnly ingressi As New Dictionary(Of IntPtr, Ingresso)
        ''' <summary>Each open decoder's picture buffer (the planes of the last frame decoded) and its size.</summary>
        Private Shared ReadOnly piani As New Dictionary(Of IntPtr, KeyValuePair(Of IntPtr, Integer))
        Private Shared mjpeg As IntPtr

        ''' <summary>Registers the formats and codecs: the ones here are always there.</summary>
        Public Shared Sub av_register_all()
        End Sub

        Private Shared Function Nuovo(ByVal valore As Object) As IntPtr
            Dim p As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(valore))
            Marshal.StructureToPtr(valore, p, False)
            Return p
        End Function

        Private Shared Function Trova(ByVal pFormatContext As IntPtr) As Ingresso
            SyncLock ingressi
                Dim i As Ingresso = Nothing
                ingressi.TryGetValue(pFormatContext, i)
                Return i
            End SyncLock
        End Function

        ''' <summary>
        ''' Opens an AVI file of JPEG pictures: a format context with one video stream (MJPEG,
        ''' time base one frame). Negative when the file cannot be read (-2) or is no such AVI (-6).
        ''' </summary>
        Public Shared Function av_open_input_file(ByRef pFormatContext As IntPtr, ByVal filename As String, ByVal pAVInputFormat As IntPtr, ByVal buf_size As Integer, ByVal pAVFormatParameters As IntPtr) As Integer
            Dim i As New Ingresso
            Try
                i.avi = New AviFile.AviManager(filename, True)
            Catch ex As Exception
                Return -2
            End Try
            Try
                i.video = i.avi.GetVideoStream()
            Catch ex As Exception
                i.avi.Close()
                Return -6
            End Try
            i.codec = Nuovo(New AVCodecContext With {.codec_type = CodecType.VIDEO, .codec_id = CodecID.CODEC_ID_MJPEG, .width = i.video.Width, .height = i.video.Height,
                                                     .pix_fmt = PixelFormat.PIX_FMT_YUV420P, .time_base = New AVRational With {.num = 1, .den = CInt(Math.Max(1, Math.Round(i.video.FrameRate)))}})
            i.stream = Nuovo(New AVStream With {.index = 0, .codec = i.codec, .nb_frames = i.video.CountFrames})
            Dim fc As New AVFormatContext With {.nb_streams = 1, .streams = New IntPtr(19) {}}
            fc.streams(0) = i.stream
            pFormatContext = Nuovo(fc)
            SyncLock ingressi
                ingressi(pFormatContext) = i
            End SyncLock
            Return 0
        End Function

        ''' <summary>The stream's details are read at opening: 0 for an open file.</summary>
        Public Shared Function av_find_stream_info(ByVal pFormatContext As IntPtr) As Integer
            Return If(Trova(pFormatContext) Is Nothing, -1, 0)
        End Function

        ''' <summary>Fills the packet at pAVPacket with the next frame's JPEG; negative past the last.</summary>
        Public Shared Function av_read_frame(ByVal pFormatContext As IntPtr, ByVal pAVPacket As IntPtr) As Integer
            Dim i As Ingresso = Trova(pFormatContext)
            If i Is Nothing Then Return -1
            SyncLock i
                If i.successivo >= i.video.CountFrames Then Return -1
                Dim dati() As Byte = i.video.Dati(i.successivo)
                Dim p As IntPtr = Marshal.AllocHGlobal(dati.Length)
                Marshal.Copy(dati, 0, p, dati.Length)
                Marshal.StructureToPtr(New AVPacket With {.pts = i.successivo, .data = p, .size = dati.Length}, pAVPacket, False)
                i.successivo += 1
            End SyncLock
            Return 0
        End Function

        ''' <summary>The next packet read is the frame timestamp (in frames), within the file.</summary>
        Public Shared Function av_seek_frame(ByVal pFormatContext As IntPtr, ByVal stream_index As Integer, ByVal timestamp As Long, ByVal flags As Integer) As Integer
            Dim i As Ingresso = Trova(pFormatContext)
            If i Is Nothing Then Return -1
            SyncLock i
                i.successivo = CInt(Math.Max(0, Math.Min(timestamp, i.video.CountFrames)))
            End SyncLock
            Return 0
        End Function

        ''' <summary>Frees the packet's data (not the packet).</summary>
        Public Shared Sub av_free_packet(ByVal pAVPacket As IntPtr)
            If pAVPacket = IntPtr.Zero Then Return
            Dim pk = CType(Marshal.PtrToStructure(pAVPacket, GetType(AVPacket)), AVPacket)
            If pk.data <> IntPtr.Zero Then Marshal.FreeHGlobal(pk.data)
            pk.data = IntPtr.Zero
            pk.size = 0
            Marshal.StructureToPtr(pk, pAVPacket, False)
        End Sub

        Public Shared Sub av_close_input_file(ByVal pFormatContext As IntPtr)
            Dim i As Ingresso = Trova(pFormatContext)
            If i Is Nothing Then Return
            SyncLock ingressi
                ingressi.Remove(pFormatContext)
            End SyncLock
            SyncLock i
                i.avi.Close()
                Marshal.FreeHGlobal(i.codec)
                Marshal.FreeHGlobal(i.stream)
                Marshal.FreeHGlobal(pFormatContext)
            End SyncLock
        End Sub

        ''' <summary>The MJPEG decoder; none for another codec.</summary>
        Public Shared Function avcodec_find_decoder(ByVal id As CodecID) As IntPtr
            If id <> CodecID.CODEC_ID_MJPEG Then Return IntPtr.Zero
            SyncLock piani
                If mjpeg = IntPtr.Zero Then mjpeg = Nuovo(New AVCodec With {.type = CodecType.VIDEO, .id = id})
            End SyncLock
            Return mjpeg
        End Function

        ''' <summary>Opens the decoder on the context: negative without one.</summary>
        Public Shared Function avcodec_open(ByVal avctx As IntPtr, ByVal codec As IntPtr) As Integer
            Return If(avctx = IntPtr.Zero OrElse codec = IntPtr.Zero, -1, 0)
        End Function

        ''' <summary>Closes the decoder: frees its picture buffer.</summary>
        Public Shared Function avcodec_close(ByVal avctx As IntPtr) As Integer
            SyncLock piani
                If piani.ContainsKey(avctx) Then
                    Marshal.FreeHGlobal(piani(avctx).Key)
                    piani.Remove(avctx)
                End If
            End SyncLock
            Return 0
        End Function

        ''' <summary>A frame with no picture yet (freed by av_free).</summary>
        Public Shared Function avcodec_alloc_frame() As IntPtr
            Return Nuovo(New AVPicture With {.data = New IntPtr(3) {}, .linesize = New Integer(3) {}})
        End Function

        ''' <summary>
        ''' Decodes the JPEG of buf into the frame: YUV420P planes (full-range YCbCr, as JPEG keeps
        ''' them) in the decoder's buffer, valid until its next picture. Returns the bytes used, with
        ''' got_picture 1; negative when buf is no picture.
        ''' </summary>
        Public Shared Function avcodec_decode_video(ByVal pAVCodecContext As IntPtr, ByVal pAVFrame As IntPtr, ByRef got_picture_ptr As Integer, ByVal buf As IntPtr, ByVal buf_size As Integer) As Integer
            got_picture_ptr = 0
            If buf = IntPtr.Zero OrElse buf_size <= 0 Then Return -1
            Dim jpeg(buf_size - 1) As Byte
            Marshal.Copy(buf, jpeg, 0, buf_size)
            Dim w, h, stride As Integer
            Dim bgr() As Byte
            Try
                Using ms As New IO.MemoryStream(jpeg), img As Image = Image.FromStream(ms), bmp As New Bitmap(img)
                    w = bmp.Width
                    h = bmp.Height
                    Dim d As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, Imaging.PixelFormat.Format24bppRgb)
                    stride = d.Stride
                    ReDim bgr(stride * h - 1)
                    Marshal.Copy(d.Scan0, bgr, 0, bgr.Length)
                    bmp.UnlockBits(d)
                End Using
            Catch ex As ArgumentException
                Return -1
            End Try
            Dim cw As Integer = (w + 1) \ 2, ch As Integer = (h + 1) \ 2
            Dim yuv(w * h + 2 * cw * ch - 1) As Byte
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    Dim o As Integer = y * stride + x * 3
                    yuv(y * w + x) = Limita(0.299 * bgr(o + 2) + 0.587 * bgr(o + 1) + 0.114 * bgr(o))
                Next
            Next
            For y As Integer = 0 To ch - 1
                For x As Integer = 0 To cw - 1
                    ' The mean of the 2 x 2 pixels the chroma sample covers.
                    Dim r As Double = 0, g As Double = 0, b As Double = 0, n As Integer = 0
                    For Each py As Integer In {2 * y, Math.Min(2 * y + 1, h - 1)}
                        For Each px As Integer In {2 * x, Math.Min(2 * x + 1, w - 1)}
                            Dim o As Integer = py * stride + px * 3
                            b += bgr(o) : g += bgr(o + 1) : r += bgr(o + 2) : n += 1
                        Next
                    Next
                    r /= n : g /= n : b /= n
                    yuv(w * h + y * cw + x) = Limita(128 - 0.168736 * r - 0.331264 * g + 0.5 * b)
                    yuv(w * h + cw * ch + y * cw + x) = Limita(128 + 0.5 * r - 0.418688 * g - 0.081312 * b)
                Next
            Next
            Dim p As IntPtr
            SyncLock piani
                Dim vecchio As KeyValuePair(Of IntPtr, Integer)
                If piani.TryGetValue(pAVCodecContext, vecchio) AndAlso vecchio.Value = yuv.Length Then
                    p = vecchio.Key
                Else
                    If vecchio.Key <> IntPtr.Zero Then Marshal.FreeHGlobal(vecchio.Key)
                    p = Marshal.AllocHGlobal(yuv.Length)
                    piani(pAVCodecContext) = New KeyValuePair(Of IntPtr, Integer)(p, yuv.Length)
                End If
                Marshal.Copy(yuv, 0, p, yuv.Length)
            End SyncLock
            avpicture_fill(pAVFrame, p, PixelFormat.PIX_FMT_YUV420P, w, h)
            got_picture_ptr = 1
            Return buf_size
        End Function

        Private Shared Function Limita(ByVal v As Double) As Byte
            Return CByte(Math.Max(0, Math.Min(255, Math.Round(v))))
        End Function

        ''' <summary>
        ''' Bytes of a picture: 0 is YUV420P (chroma halved both ways), 2 and 3 are RGB24 and BGR24.
        ''' </summary>
        Public Shared Function avpicture_get_size(ByVal pix_fmt As PixelFormat, ByVal width As Integer, ByVal height As Integer) As Integer
            Select Case pix_fmt
                Case PixelFormat.PIX_FMT_YUV420P
                    Return width * height + 2 * (((width + 1) \ 2) * ((height + 1) \ 2))
                Case 2, 3
                    Return width * height * 3
            End Select
            Return -1
        End Function

        ''' <summary>Points the picture's planes into ptr, laid out one after the other; returns its size.</summary>
        Public Shared Function avpicture_fill(ByVal picture As IntPtr, ByVal ptr As IntPtr, ByVal pix_fmt As PixelFormat, ByVal width As Integer, ByVal height As Integer) As Integer
            Dim pic As New AVPicture With {.data = New IntPtr(3) {}, .linesize = New Integer(3) {}}
            pic.data(0) = ptr
            If pix_fmt = PixelFormat.PIX_FMT_YUV420P Then
                Dim cw As Integer = (width + 1) \ 2
                pic.linesize(0) = width
                pic.linesize(1) = cw
                pic.linesize(2) = cw
                pic.data(1) = IntPtr.Add(ptr, width * height)
                pic.data(2) = IntPtr.Add(pic.data(1), cw * ((height + 1) \ 2))
            Else
                pic.linesize(0) = width * 3
            End If
            Marshal.StructureToPtr(pic, picture, False)
            Return avpicture_get_size(pix_fmt, width, height)
        End Function

        ''' <summary>
        ''' A conversion from YUV420P to BGR24 of the same size, the one there is (Zero for another):
        ''' the context holds the width and height.
        ''' </summary>
        Public Shared Function sws_getContext(ByVal srcW As Integer, ByVal srcH As Integer, ByVal srcFormat As PixelFormat, ByVal dstW As Integer, ByVal dstH As Integer, ByVal dstFormat As PixelFormat, ByVal flags As Integer, ByVal srcFilter As IntPtr, ByVal dstFilter As IntPtr, ByVal param As IntPtr) As IntPtr
            If srcFormat <> PixelFormat.PIX_FMT_YUV420P OrElse dstFormat <> PixelFormat.PIX_FMT_BGR24 OrElse srcW <> dstW OrElse srcH <> dstH Then Return IntPtr.Zero
            Dim ctx As IntPtr = Marshal.AllocHGlobal(8)
            Marshal.WriteInt32(ctx, srcW)
            Marshal.WriteInt32(ctx, 4, srcH)
            Return ctx
        End Function

        ''' <summary>Converts the rows srcSliceY to srcSliceY + srcSliceH - 1; returns how many.</summary>
        Public Shared Function sws_scale(ByVal context As IntPtr, ByVal src() As IntPtr, ByVal srcStride() As Integer, ByVal srcSliceY As Integer, ByVal srcSliceH As Integer, ByVal dst() As IntPtr, ByVal dstStride() As Integer) As Integer
            Dim w As Integer = Marshal.ReadInt32(context)
            Dim cw As Integer = (w + 1) \ 2
            Dim yr(w - 1), ur(cw - 1), vr(cw - 1), riga(w * 3 - 1) As Byte
            For y As Integer = srcSliceY To srcSliceY + srcSliceH - 1
                Marshal.Copy(IntPtr.Add(src(0), y * srcStride(0)), yr, 0, w)
                Marshal.Copy(IntPtr.Add(src(1), (y \ 2) * srcStride(1)), ur, 0, cw)
                Marshal.Copy(IntPtr.Add(src(2), (y \ 2) * srcStride(2)), vr, 0, cw)
                For x As Integer = 0 To w - 1
                    Dim l As Double = yr(x), u As Double = ur(x \ 2) - 128.0, v As Double = vr(x \ 2) - 128.0
                    riga(3 * x) = Limita(l + 1.772 * u)
                    riga(3 * x + 1) = Limita(l - 0.344136 * u - 0.714136 * v)
                    riga(3 * x + 2) = Limita(l + 1.402 * v)
                Next
                Marshal.Copy(riga, 0, IntPtr.Add(dst(0), y * dstStride(0)), riga.Length)
            Next
            Return srcSliceH
        End Function

        Public Shared Sub sws_freeContext(ByVal context As IntPtr)
            If context <> IntPtr.Zero Then Marshal.FreeHGlobal(context)
        End Sub

        ''' <summary>Frees memory this binding allocated, taken from the unmanaged heap.</summary>
        Public Shared Sub av_free(ByVal ptr As IntPtr)
            If ptr <> IntPtr.Zero Then Marshal.FreeHGlobal(ptr)
        End Sub
    End Class
End Namespace
