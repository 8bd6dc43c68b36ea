Imports Tao.FFmpeg
Imports System.Threading
Imports System.Runtime.InteropServices

Namespace TaoMediaPlayer

    ''' <summary>
    ''' The other half of MediaFileRTSP: the video stream the constructor chose and the player thread
    ''' that Play starts.
    ''' </summary>
    Partial Public Class MediaFileRTSP
        Private videoStream As FFmpeg.AVStream

        ''' <summary>
        ''' While playing: reads the next packet (ReadPacket queues the video ones), decodes each
        ''' queued packet into vFrame and hands it to RawDataCallback (1, a decoded frame), then frees
        ''' it; paced by the stream's time base. A read that fails (the stream is gone, or the file
        ''' has ended) raises StreamLost and ends the thread.
        ''' </summary>
        Private Sub VideoUpdaterThread()
            Try
                If vFrame = IntPtr.Zero Then vFrame = FFmpeg.avcodec_alloc_frame()
                Dim sw As New Stopwatch
                While bplaying AndAlso Not disposedValue
                    sw.Restart()
                    If Not ReadPacket() Then
                        bplaying = False
                        If Not disposedValue Then RaiseEvent StreamLost()
                        Exit While
                    End If
                    While videoPacketQueue.Count > 0 AndAlso Not disposedValue
                        Dim packet As FFmpeg.AVPacket = CType(videoPacketQueue.Dequeue(), FFmpeg.AVPacket)
                        Dim got As Integer = 0
                        If FFmpeg.avcodec_decode_video(videoStream.codec, vFrame, got, packet.data, packet.size) >= 0 AndAlso got <> 0 Then
                            RaiseEvent RawDataCallback(enDwdataType.vResolution, packet, vFrame)
                        End If
                        FFmpeg.av_free_packet(packet.priv)
                        Marshal.FreeHGlobal(packet.priv)
                    End While
                    Thread.Sleep(CInt(Math.Max(1000 * videoTimebase - sw.ElapsedMilliseconds, 1)))
                End While
            Catch ex As Exception
                bplaying = False
            End Try
        End Sub
    End Class
End Namespace
