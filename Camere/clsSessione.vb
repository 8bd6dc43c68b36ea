' Manages one playback session for a stored recording, keyed by session ID in a shared Hashtable,
' with the same one-shot inactivity timer as the image cache. Registering a key disposes any
' different session already stored under it. AvviaPlayback loads the recording row for RecID,
' configures and starts a PlaybackCTL, then attaches the camera and the events in the recording's
' time span. DisegnaRisultati then draws those events once into a 500×10 timeline bitmap. Timer
' expiry or Dispose stops playback, detaches handlers and removes the table entry.
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB
Public Class clsSessione
    Implements IDisposable

    Public Event Session_End(sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Declared WithEvents, so the Handles methods below attach whenever it is assigned, in
    ''' addition to the handlers InitPlayback adds.
    ''' </summary>
    Public WithEvents PlaybackCam As IPlayback = Nothing
    Public SessionID As String = Nothing
    Public RecID As String = String.Empty
    Public dati As Dati
    Private WithEvents close As New Timers.Timer(60000)
    Private Sessioni As Hashtable = Nothing
    Public PlayCom As Integer = 0
    Public PlayComplete As Boolean = False
    Public PassString As String = String.Empty
    ''' <summary>
    ''' Remembered so AvviaPlayback can recreate the player in the same mode after ChiudiPlayback.
    ''' </summary>
    Private _onlystream As Boolean = False

    Public Sub New(ByVal sessionID As String, ByRef sessioni As Hashtable)
        Call Nuovo(sessionID, sessioni)
    End Sub

    Public Sub New(ByVal sessionID As String, ByRef sessioni As Hashtable, secTimeout As Integer)
        ' Seconds become milliseconds before Nuovo starts the timer, e.g. 120 gives 120000.
        close.Interval = secTimeout * 1000
        Call Nuovo(sessionID, sessioni)
    End Sub


    Public Sub Nuovo(ByVal sessionID As String, ByRef sessioni As Hashtable)
        Try
            Me.SessionID = sessionID
            Me.Sessioni = sessioni
            If sessioni IsNot Nothing Then
                ' TryCast yields Nothing for a missing or foreign entry, so nothing is disposed
                ' then; the old session's Dispose removes its own entry before this one is stored.
                Dim vecchia As clsSessione = TryCast(sessioni(sessionID), clsSessione)
                If vecchia IsNot Nothing AndAlso vecchia IsNot Me Then vecchia.Dispose()
                sessioni(sessionID) = Me
            End If
            close.AutoReset = False

            close.Start()
        Catch ex As Exception
            Call ShowInLog("HttpCameraListener:clsSessione:New", ex, "Sistema", "Camere Service")
        End Try
    End Sub

    Public Sub RestartTimer()
        close.Stop()
        ' The timer is disposed in Dispose, so this check keeps a closed session from being
        ' restarted.
        If disposedValue Then Exit Sub
        close.Start()
    End Sub

    Private Sub timer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles close.Elapsed
        Try
            ' Raised before Dispose so listeners see the session while it is still in the table;
            ' exceptions are discarded.
            RaiseEvent Session_End(Me, EventArgs.Empty)
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PlaybackCam_OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Handles PlaybackCam.OnError
    End Sub

    Private Sub PlaybackCam_OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Handles PlaybackCam.OnLog

    End Sub

    ''' <summary>
    ''' Removes the four handlers added in InitPlayback before disposing the player; a cast or
    ''' dispose failure is logged, and the field is cleared either way.
    ''' </summary>
    Public Sub ChiudiPlayback()
        If PlaybackCam IsNot Nothing Then
            Try
                RemoveHandler PlaybackCam.OnLog, AddressOf OnLog
                RemoveHandler PlaybackCam.OnError, AddressOf OnError
                RemoveHandler PlaybackCam.OnCurrentPos, AddressOf OnCurrentPos
                RemoveHandler PlaybackCam.OnFilePlayComplete, AddressOf OnFilePlayComplete
                CType(PlaybackCam, IDisposable).Dispose()
            Catch ex As Exception
                Call ShowInLog("HttpCameraListener:clsSessione:ChiudiPlayback", ex, "Sistema", "Camere Service")
            End Try
            PlaybackCam = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates a player only when none exists; an existing one is just stopped and reused, so a new
    ''' onlyStream value only takes effect on the next creation.
    ''' </summary>
    Public Sub InitPlayback(onlyStream As Boolean)
        _onlystream = onlyStream
        If PlaybackCam Is Nothing Then
            Try
                PlaybackCam = New PlaybackCTL(onlyStream)
                AddHandler PlaybackCam.OnLog, AddressOf OnLog
                AddHandler PlaybackCam.OnError, AddressOf OnError
                AddHandler PlaybackCam.OnCurrentPos, AddressOf OnCurrentPos
                AddHandler PlaybackCam.OnFilePlayComplete, AddressOf OnFilePlayComplete
            Catch ex As Exception
                Call ShowInLog("HttpCameraListener:clsSessione:InitPlayback", ex, "Sistema", "Camere Service")
            End Try
        Else
            Try
                PlaybackCam.Stop()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub AvviaPlayback()
        Try
            InitPlayback(_onlystream)

            ' RecID must be a GUID string; an empty or malformed value throws, is logged below,
            ' and nothing plays.
            Dim rid As Guid = New Guid(RecID)
            Using ds As DataSet = CamereManager.GetRecordingEx(rid)
                ' Only the first LOG_RECORDING row is used; a missing table or zero rows leaves
                ' the player idle.
                If ds IsNot Nothing AndAlso ds.Tables("LOG_RECORDING") IsNot Nothing AndAlso ds.Tables("LOG_RECORDING").Rows.Count > 0 Then
                    Dim r As DataRow = ds.Tables("LOG_RECORDING").Rows(0)
                    Dim filename As String = CNullS(r("FILELOCATION"))
                    PlaybackCam.SetPlayRate(1)
                    PlaybackCam.BeginTime = CNullD(r("STARTTIME"))
                    PlaybackCam.RealEndTime = CNullD(r("ENDTIME"))

                    ' Reset before Play so events from a previous recording are not drawn; camera
                    ' and events are filled in only after Play succeeds.
                    PlaybackCam.EventsRows = New EventiRecs
                    If PlaybackCam.Play(filename, rid, CNullS(r("CAMERA_NAME"))) Then
                        Try
                            Dim e As EventiRecs = PlaybackCam.EventsRows
                            ' Failures while loading the camera or events are ignored, so playback
                            ' continues without a timeline.
                            e.ipcam = CType(IpCameraInit.IPCamere(CNullI(r("CAMERA_ID"))), ICameraIP)
                            e.EventsRows = LogCentraleManager.GetEventiLim(PlaybackCam.BeginTime, PlaybackCam.RealEndTime)
                            PlaybackCam.EventsRows = e
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End Using
        Catch ex As Exception
            Call ShowInLog("HttpCameraListener:clsSessione:AvviaPlayback", ex, "Sistema", "Camere Service")
        End Try
    End Sub

    Public Sub OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)
    End Sub

    Public Sub OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
    End Sub

    Public Sub OnCurrentPos(ByVal sender As Object, ByVal e As CamPlayEventArgs)

    End Sub

    Public Sub DisegnaRisultati()
        Try
            With PlaybackCam
                ' Draws only once per recording: img stays set until EventsRows is replaced, and a
                ' Nothing result from drawing lets a later call retry.
                If PlaybackCam IsNot Nothing AndAlso .EventsRows IsNot Nothing AndAlso .EventsRows.EventsRows IsNot Nothing AndAlso .EventsRows.ipcam IsNot Nothing AndAlso .EventsRows.img Is Nothing Then
                    .EventsRows.img = CreaBitmapRisultati(PlaybackCam)
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Maps seconds from BeginTime to x pixels: np is the BeginTime–EndTime span, rp is pixels per
    ''' second. For 1000 s, rp = 0.5 and an event 300 s in lands at x = 150; a zero span becomes 10
    ''' s, giving 50 px per second.
    ''' </summary>
    Private Function CreaBitmapRisultati(playb As IPlayback) As Drawing.Bitmap
        Try
            Dim sampleWidth As Integer = 500
            Dim sampleHeight As Integer = 10
            Dim result As Drawing.Bitmap = Nothing
            Dim np As Int64 = Math.Abs(DateDiff(DateInterval.Second, playb.BeginTime, playb.EndTime))
            If np <= 0 Then np = 10
            Dim rp As Decimal = Decimal.Divide(sampleWidth, np)
            result = New Drawing.Bitmap(sampleWidth, sampleHeight, Drawing.Imaging.PixelFormat.Format24bppRgb)

            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(result)
                ' Fallback brush for event IDs beyond the EventBrush array.
                Dim br As Drawing.Brush = EventBrush(0)
                g.Clear(sfondo)
                g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
                g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.Default
                Dim events As DataRowCollection = playb.EventsRows.EventsRows
                If events IsNot Nothing Then
                    Dim cam As ICameraIP = playb.EventsRows.ipcam
                    If cam IsNot Nothing AndAlso events.Count > 0 Then
                        For Each ev As DataRow In events
                            Dim dt As DateTime = CNullD(ev("DataOraEv"))
                            Dim ide As Integer = CNullI(ev("EventoID"))
                            Dim idz As Integer = CNullI(ev("ID"))
                            If cam IsNot Nothing Then
                                Dim cAree As Long = -1
                                Dim areeCamera As Long = CNullL(cam.CameraRow("AreeAssoc"))
                                Dim zoneCamera As Long = CNullL(cam.CameraRow("ZoneAssoc"))

                                ' Chooses the bitmask to test: alarm and tamper events use the
                                ' camera's AreeAssoc, other non-motion events use ZoneAssoc, and
                                ' motion events instead match the camera ID below.
                                Select Case ide
                                    Case Eventi.Motion
                                        cAree = 0
                                    Case Eventi.Manomissione, Eventi.Allarme
                                        cAree = areeCamera
                                    Case Else
                                        cAree = zoneCamera
                                End Select
                                Dim show As Boolean = False
                                If ide = Eventi.Motion Then
                                    If cam.CameraID = idz Then show = True
                                Else
                                    ' Tests bit idz of the mask: idz = 3 gives 8, and a mask of 10
                                    ' (binary 1010) And 8 = 8, so the event is shown; Long shift
                                    ' counts use only their low six bits.
                                    If (cAree And (CLng(1) << idz)) = (CLng(1) << idz) Then show = True
                                End If
                                If show Then
                                    Dim jx As Integer = 0
                                    Dim pixels As Int64 = Math.Abs(DateDiff(DateInterval.Second, playb.BeginTime, dt))
                                    ' Floor of seconds × rp; rectangles starting past 500 px fall
                                    ' outside the bitmap and do not appear.
                                    Dim ix As Integer = Math.Floor(CDec(pixels) * rp)
                                    If EventBrush.Length > ide Then
                                        ' Each event is an 8-pixel-wide bar spanning the full
                                        ' height, coloured by its event ID.
                                        g.FillRectangle(EventBrush(ide), ix, jx, 8, sampleHeight)
                                    Else
                                        g.FillRectangle(br, ix, jx, 8, sampleHeight)
                                    End If
                                    ' Manual log entries get a white outline to set them apart;
                                    ' all other bars get black.
                                    If ide = Eventi.LogManuali Then
                                        g.DrawRectangle(Drawing.Pens.White, ix, jx, 8, sampleHeight)
                                    Else
                                        g.DrawRectangle(Drawing.Pens.Black, ix, jx, 8, sampleHeight)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End Using

            Return result
        Catch ex3 As Exception
        End Try
        ' Any drawing error yields Nothing.
        Return Nothing
    End Function

    Public Sub OnFilePlayComplete(ByVal sender As Object)
        PlayComplete = True
    End Sub


    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                ' Set first so a re-entrant call, e.g. from Elapsed while disposing, returns at
                ' once.
                Me.disposedValue = True
                close.Stop()
                close.Enabled = False
                ' Disposing the timer means RestartTimer can never revive this session.
                close.Dispose()
                Call ChiudiPlayback()
                If Sessioni IsNot Nothing AndAlso Sessioni(SessionID) Is Me Then
                    Sessioni.Remove(SessionID)
                End If
            Catch ex As Exception
                Call ShowInLog("HttpCameraListener:clsSessione:Dispose", ex, "Sistema", "Camere Service")
            End Try
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
