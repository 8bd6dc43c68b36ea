''' <summary>
''' Enumerations for a clip's media kind and a player's playback state.
''' </summary>
Friend Enum ClipType
    None
    AudioVideo
    VideoOnly
    AudioOnly
End Enum
Public Enum PlayState
    Init
    Stopped
    Paused
    Running
End Enum
