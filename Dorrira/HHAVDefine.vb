''' <summary>
''' Audio/video definitions of the HHNet SDK that HHNetInterface uses: the encoding type of a
''' stream and the audio/video format of a server or an open channel. HHAV_INFO is embedded by
''' value in HH_CHANNEL_INFO, HH_VIEWPUSH_INFO and HHOPEN_VIEWPUSH_INFO, MAX_AUDIO_NUM times in
''' HH_SERVER_INFO, and passed ByRef to ChannelStreamCallback: seven UInt32 fields, 28 bytes.
''' </summary>
Public Class HHAVDefine
    <Serializable()> _
    Public Enum ENCODE_VIDEO_TYPE
        EV_TYPE_NONE = 0
    End Enum

    Public Structure HHAV_INFO
        Public nVideoEncodeType As UInt32
        Public nVideoHeight As UInt32
        Public nVideoWidth As UInt32
        Public nAudioEncodeType As UInt32
        Public nAudioChannels As UInt32
        Public nAudioBits As UInt32
        Public nAudioSamples As UInt32
    End Structure
End Class
