''' <summary>
''' Pan, tilt and zoom of a camera, offered by the panel that the provider's GetPnlPTZ returns.
''' The operation values travel over HTTP (moveptz=, zoomptz=): 0-8 follow the camera SDK's order,
''' and SCAN, a start/stop toggle, is 100.
''' </summary>
Public Interface iPTZ
    Enum PTZ_MOVE_OPERATION
        UP = 0
        DOWN = 1
        LEFT = 2
        RIGHT = 3
        UPLEFT = 4
        UPRIGHT = 5
        DOWNLEFT = 6
        DOWNRIGHT = 7
        [STOP] = 8
        SCAN = 100
    End Enum

    Enum PTZ_ZOOM_OPERATION
        ZOOM_TELE = 0
        ZOOM_WIDE = 1
        [STOP] = 2
    End Enum

    ReadOnly Property MaxPresetNum() As Integer
    ReadOnly Property MaxSpeedPan() As Integer
    ReadOnly Property MaxSpeedTilt() As Integer
    ReadOnly Property PresetList() As SortedList
    ReadOnly Property PresetListWeb() As String
    Property SpeedPan() As Integer
    Property SpeedTilt() As Integer
    Property SpeedZoom() As Integer

    Function MovePTZ(ByVal cmd As PTZ_MOVE_OPERATION, ByVal speedPan As Integer, ByVal speedTilt As Integer) As Boolean
    Function MoveHome() As Boolean
    Function PresetGo(ByVal key As String) As Object
    Function PresetSet(ByVal key As String, ByVal nome As String) As Object
    Function Zoom(ByVal cmd As PTZ_ZOOM_OPERATION, ByVal speed As Integer) As Boolean
End Interface
