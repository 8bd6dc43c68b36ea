' Stand-in for Tao.FFmpeg (the .NET binding of FFmpeg's libavcodec), which no registry serves.
' Only the members that the built files of 015 call (FFMPegUtils, PlaybackCTL). No decoder is
' linked in: the remote media server decodes, so opening a codec here reports that none exists.
Imports System.Runtime.InteropServices

Namespace Tao.FFmpeg
    Public NotInheritable Class FFmpeg
        ''' <summary>Registers the linked codecs: there are none.</summary>
        Public Shared Sub av_register_all()
        End Sub

        ''' <summary>Opens a decoder on the context: none is linked, so it fails (negative).</summary>
        Public Shared Function avcodec_open(ByVal avctx As IntPtr, ByVal codec As IntPtr) As Integer
            Return -1
        End Function

        Public Shared Function avcodec_close(ByVal avctx As IntPtr) As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Bytes of a picture: 0 is YUV420P (chroma halved both ways), 2 and 3 are RGB24 and BGR24.
        ''' </summary>
        Public Shared Function avpicture_get_size(ByVal pix_fmt As Integer, ByVal width As Integer, ByVal height As Integer) As Integer
            Select Case pix_fmt
                Case 0
                    Return width * height + 2 * (((width + 1) \ 2) * ((height + 1) \ 2))
                Case 2, 3
                    Return width * height * 3
            End Select
            Return -1
        End Function

        ''' <summary>Frees memory this binding allocated, taken from the unmanaged heap.</summary>
        Public Shared Sub av_free(ByVal ptr As IntPtr)
            If ptr <> IntPtr.Zero Then Marshal.FreeHGlobal(ptr)
        End Sub
    End Class
End Namespace
