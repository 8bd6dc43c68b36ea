''' <summary>
''' Camera state bits as the web server tests them against CamStateStruct.stato: REC is the camera's
''' own recording, SCANSIONE the recording reported by the server (a remote camera's state).
''' </summary>
<Flags()> _
Public Enum StatoIcone
    REC = enCamState.rec
    SCANSIONE = enCamState.recS
End Enum

''' <summary>
''' Player state as compared with PlayStateStruct.stato: above Ferma the player is playing or paused.
''' </summary>
Public Enum StatoIPlayback
    Ferma = enPlayState.stop
End Enum

''' <summary>
''' Event ids of the event tables (EventoID), one band each in the calendar and the event strip, as
''' clsSessione numbers them: 1 is matched on the camera id, 2 and 3 on the camera's areas, the
''' others on its zones; 5 is outlined in white.
''' </summary>
Public Enum Eventi
    Motion = 1
    Manomissione = 2
    Allarme = 3
    LogManuali = 5
End Enum
