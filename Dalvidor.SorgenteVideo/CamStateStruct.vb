' Serializable value that carries an enCamState, a frame rate, the milliseconds between frames and
' an ImmLength, all four set together by the constructor.
Imports System
<Serializable()> _
Public Structure CamStateStruct
    Public stato As enCamState
    Public framerate As Integer
    Public msFrameEvery As Double
    Public ImmLength As Int64
    Public Sub New(ByVal _stato As enCamState, ByVal _framerate As Integer, ByVal _msFrameEvery As Double, ByVal _ImmLength As Int64)

        stato = _stato
        framerate = _framerate
        msFrameEvery = _msFrameEvery
        ImmLength = _ImmLength
    End Sub
End Structure
