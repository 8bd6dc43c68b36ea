''' <summary>
''' Serializable pair of an enPlayState value and a PlayRate, set together.
''' </summary>
<Serializable()> _
Public Structure PlayStateStruct
    Public stato As enPlayState

    Public PlayRate As Double

    Public Sub New(ByVal _stato As enPlayState, ByVal _playRate As Double)
        stato = _stato
        PlayRate = _playRate

    End Sub

End Structure
