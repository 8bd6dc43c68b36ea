''' <summary>
''' An error raised by a camera, a player or the disk watcher (OnError).
''' </summary>
<Serializable()> _
Public Class CamErrorEventArgs
    Inherits EventArgs

    Public ReadOnly Errore As Exception
    Public ReadOnly Sorgente As String
    Public ReadOnly Codice As Integer

    Public Sub New(ByVal ex As Exception, ByVal sorgente As String, ByVal codice As Integer)
        Me.Errore = ex
        Me.Sorgente = sorgente
        Me.Codice = codice
    End Sub
End Class

''' <summary>
''' A log line raised by a camera, a player or the disk watcher (OnLog), with the same parts as
''' Globali.ShowInLog plus the event-log entry type.
''' </summary>
<Serializable()> _
Public Class CamLogEventArgs
    Inherits EventArgs

    Public ReadOnly Titolo As String
    Public ReadOnly Descrizione As String
    Public ReadOnly Codice As Integer
    Public ReadOnly IsDebug As Boolean
    Public ReadOnly Tipo As EventLogEntryType

    Public Sub New(ByVal titolo As String, ByVal descrizione As String, ByVal codice As Integer, ByVal isDebug As Boolean, ByVal tipo As EventLogEntryType)
        Me.Titolo = titolo
        Me.Descrizione = descrizione
        Me.Codice = codice
        Me.IsDebug = isDebug
        Me.Tipo = tipo
    End Sub
End Class

''' <summary>
''' Raised by a camera when a new image is ready (OnImgCallback).
''' </summary>
<Serializable()> _
Public Class ImgCallbackEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' Position of a player (OnCurrentPos): times for video playback, positions in the media for
''' both video and audio. PlayComplete is set by the player when the end is reached.
''' </summary>
<Serializable()> _
Public Class CamPlayEventArgs
    Inherits EventArgs

    Public BeginTime, EndTime, CurrentTime As Date
    Public Start, Length, Position As Long
    Public PlayRate As Double
    Public PlayComplete As Boolean

    Public Sub New(ByVal beginTime As Date, ByVal endTime As Date, ByVal currentTime As Date, ByVal start As Long, ByVal length As Long, ByVal position As Long, ByVal playRate As Double, ByVal playComplete As Boolean)
        Me.New(start, length, position, playRate, playComplete)
        Me.BeginTime = beginTime
        Me.EndTime = endTime
        Me.CurrentTime = currentTime
    End Sub

    Public Sub New(ByVal start As Long, ByVal [stop] As Long, ByVal current As Long, ByVal playRate As Double, ByVal playComplete As Boolean)
        Me.Start = start
        Me.Length = [stop]
        Me.Position = current
        Me.PlayRate = playRate
        Me.PlayComplete = playComplete
    End Sub
End Class

''' <summary>
''' Kind of data handed to a frame callback (media_RawDataCallback): 1 is a decoded picture.
''' </summary>
Public Enum enDwdataType As UInteger
    vResolution = 1
End Enum
