' Re-encodes a recorded AVI into a new AVI whose frames carry the camera name and a timestamp.
' Avvia opens the source and plays it. Each NewFrame callback clones the frame and stamps it into
' the shared img. The first frame also starts a background thread that opens an AVIWriter and
' appends img at a fixed pace. The two threads hand img and the frame size over through the
' immInLettura event. Construct first, because the constructor derives the output path, then call
' Avvia; the run ends when the player stops or Annulla is called, and both paths Dispose and raise
' Disposing.
Imports AviFile
Imports System.Threading
Imports Tao.FFmpeg
Imports Dalvidor.SorgenteVideo.SVGlobali
Imports Dalvidor.DB.Globali
Imports System.Drawing
Imports System.Drawing.Imaging
Imports AForge.Video.VFW
Public Class RecodingVideo
    Implements IDisposable

    ''' <summary>
    ''' Reports progress as (file, current position, last position); Avvia sends 0 of 1 before
    ''' anything is opened.
    ''' </summary>
    Public Event OnChangeState(ByVal sender As Object, ByVal e As RecodingEventArgs)
    Public Event Disposing(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Starts signalled. Whichever side takes it, frame callback or writer thread, owns img and the
    ''' frame size until it calls Set, so img is not replaced or disposed while it is being written.
    ''' </summary>
    Private immInLettura As New AutoResetEvent(True)
    Private WithEvents videoSource1 As AviFile.AviPlayer


    Public stre As AviFile.VideoStream
    Private fil As AviFile.AviManager

    Private _fname As String
    Private _cameraname As String
    Private _begintime As DateTime
    Private _start As Integer
    Private _end As Integer
    Private dwWidth As Integer
    Private dwHeight As Integer

    Private _codecID As FFmpeg.CodecID = FFmpeg.CodecID.CODEC_ID_MJPEG
    ''' <summary>
    ''' Lines of the .idx file beside the source; the first space-separated token of line n is frame
    ''' n's offset in milliseconds from _begintime. Stays empty when there is no index.
    ''' </summary>
    Private videoinfo() As String = New String() {}
    Private objlock As New Object
    Public ReadOnly Property FileName() As String
        Get
            Return _fname
        End Get
    End Property
    Public ReadOnly Property CameraName() As String
        Get
            Return _cameraname
        End Get
    End Property
    Public ReadOnly Property BeginTime() As DateTime
        Get
            Return _begintime
        End Get
    End Property
    Public ReadOnly Property Start() As Integer
        Get
            Return _start
        End Get
    End Property
    Public ReadOnly Property [End]() As Integer
        Get
            Return _end
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return dwHeight
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return Me.dwWidth
        End Get
    End Property
    Public ReadOnly Property CodecID() As FFmpeg.CodecID
        Get
            Return Me._codecID
        End Get
    End Property
    Public ReadOnly Property NewFileName() As String
        Get
            Return f
        End Get
    End Property

    Public Sub Avvia()
        Try
            RaiseEvent OnChangeState(Me, New RecodingEventArgs(_fname, 0, 1))
            If (Not String.IsNullOrEmpty(_fname)) AndAlso IO.File.Exists(_fname) Then
                fil = New AviFile.AviManager(_fname, True)
                stre = fil.GetVideoStream
                Try
                    videoinfo = New String() {}
                    ' The index path is the source path with its extension replaced, e.g. cam1.avi
                    ' gives cam1.idx.
                    Dim info As String = _fname.Replace(IO.Path.GetExtension(_fname), ".idx")
                    If IO.File.Exists(info) Then
                        Using s As IO.StreamReader = IO.File.OpenText(info)
                            videoinfo = s.ReadToEnd.Split(New Char() {vbCrLf})
                            s.Close()
                        End Using
                    End If
                Catch ex As Exception
                    ' An unreadable index counts as absent, so timestamps fall back to position
                    ' times frame duration.
                    videoinfo = New String() {}
                End Try
                videoSource1 = New AviFile.AviPlayer(stre, Nothing, Nothing, videoinfo)
                videoSource1.Start()
            End If
        Catch ex As Exception
            ShowInLog("RecodingVideoAvvia()", ex, "Sistema", "Demo")
        End Try
    End Sub
    Public Sub Annulla()
        Try
            StopCamera()
            ' During this pause the writer thread, whose loop lasts about 125 ms, can see the
            ' cleared flag and close its file before Dispose runs.
            Thread.Sleep(1000)
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clears the recording flag, then stops the player and closes the stream and the AVI file,
    ''' each in its own Try so a failure in one step does not skip the next.
    ''' </summary>
    Private Sub StopCamera()
        Try
            StopRec()
            If videoSource1 IsNot Nothing Then
                Try
                    videoSource1.Stop()
                    stre.Close()
                Catch ex As Exception
                End Try
                Try
                    If fil IsNot Nothing Then
                        fil.Close()
                    End If
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            ShowInLog("RecodingVideoStopCamera()", ex, "Sistema", "Demo")
        End Try
    End Sub
    Public Sub New(ByVal filename As String, ByVal cameraname As String, ByVal start As Integer, ByVal [end] As Integer, ByVal begintime As DateTime, ByVal rfilename As String)
        Try
            _fname = filename
            _cameraname = cameraname
            _start = start
            _end = [end]
            _begintime = begintime

            ' Without a separate name the output is named after the source: cam1.avi becomes
            ' cam1_<yyyyMMdd-HHmmssff>W.avi in the source folder.
            If String.IsNullOrEmpty(rfilename) Then
                rfilename = filename
            End If
            Dim dir As String = IO.Path.GetDirectoryName(filename)
            ' f stays empty when the source is missing or has no folder, and AvviaRec then starts
            ' no recording.
            If (Not String.IsNullOrEmpty(dir)) AndAlso (Not String.IsNullOrEmpty(_fname)) AndAlso IO.File.Exists(_fname) Then
                f = IO.Path.Combine(dir, IO.Path.GetFileNameWithoutExtension(rfilename) & "_" & Now.ToString("yyyyMMdd-HHmmssff") & "W.avi")
            End If

        Catch ex As Exception
            ShowInLog("RecodingVideoNew()", ex, "Sistema", "Demo")
        End Try
    End Sub

    Private Sub videoSource1_Stopped(ByVal sender As Object, ByVal e As EventArgs) Handles videoSource1.Stopped
        Try
            StopRec()
            ' Waits for thRecF to close the writer before Disposing is raised.
            If thRec IsNot Nothing AndAlso thRec.IsAlive Then
                thRec.Join()
            End If
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub videoSource1_NewFrame(ByVal sender As Object, ByVal Frame As System.Drawing.Bitmap) Handles videoSource1.NewFrame
        ' After Dispose, frames still delivered by the player are ignored.
        If disposedValue Then
            Return
        End If
        Try
            Dim nFrame As Drawing.Bitmap = Frame.Clone
            ' Waits at most 30 ms for the shared state; if the writer thread holds it, this frame
            ' is dropped and disposed in the Else branch.
            If nFrame IsNot Nothing AndAlso immInLettura.WaitOne(30) Then
                Dim oWidth As Integer = dwWidth
                dwWidth = nFrame.Size.Width
                dwHeight = nFrame.Size.Height
                ' A previous width of 0 marks the first frame. The writer starts only now, because
                ' AVIWriter.Open needs the frame size.
                If oWidth = 0 Then
                    AvviaRec()
                End If
                Try
                    If (img IsNot Nothing) Then
                        img.Dispose()
                    End If
                    img = Nothing
                    Dim dat As DateTime = _begintime
                    Try
                        ' Index entry if one exists for this position, else frame-rate time.
                        ' Example: position 10 with index line "1520 ..." gives _begintime + 1520
                        ' ms; without an index and 40 ms per frame it gives _begintime + 400 ms.
                        If (videoinfo IsNot Nothing) AndAlso videoinfo.Length > videoSource1.CurrentPosition Then
                            dat = _begintime.AddMilliseconds(CDbl(videoinfo(videoSource1.CurrentPosition).Split(New Char() {" "c})(0)))
                        Else
                            dat = _begintime.AddMilliseconds(videoSource1.CurrentPosition * videoSource1.millisecondsPerFrame)
                        End If
                    Catch ex2 As Exception
                        dat = _begintime.AddMilliseconds(videoSource1.CurrentPosition * videoSource1.millisecondsPerFrame)
                    End Try
                    ' The result becomes img, the frame the writer thread keeps adding until the
                    ' next one replaces it.
                    img = Utility.ResizeImageGDI(nFrame, dwWidth, dwHeight, _cameraname & " " & dat.ToString("dd/MM/yyyy HH:mm:ss"), Nothing, String.Empty, vbWhite)
                    nFrame.Dispose()
                    RaiseEvent OnChangeState(Me, New RecodingEventArgs(_fname, videoSource1.CurrentPosition, videoSource1.LastPosition))
                Catch ex As Exception
                    Try
                        If nFrame IsNot Nothing Then
                            nFrame.Dispose()
                        End If
                    Catch ex3 As Exception
                    End Try
                    ' The event is released on the failure path too; otherwise both threads would
                    ' stall waiting for it.
                    immInLettura.Set()
                    Return
                End Try
                immInLettura.Set()
            Else
                If nFrame IsNot Nothing Then
                    nFrame.Dispose()
                End If
            End If
        Catch ex As Exception
            ShowInLog("RecodingVideovideoSource1_NewFrame()", ex, "Sistema", "Demo")
        End Try
    End Sub
    Dim img As Bitmap = Nothing
    Dim _fpath As String = Nothing
    Dim WithEvents writer As AVIWriter = Nothing
    Dim f As String = String.Empty
    ''' <summary>
    ''' Returns True once the writer thread is started; returns False when disposed, when the player
    ''' is not running, or when there is no output path.
    ''' </summary>
    Private Function AvviaRec() As Boolean
        If disposedValue Then Return False
        If videoSource1 IsNot Nothing AndAlso Not videoSource1.IsRunning Then Return False
        Dim ris As Boolean = False
        Try
            If Not String.IsNullOrEmpty(f) Then
                ' The writer is created inside thRecF, on the recording thread.
                writer = Nothing

                If disposedValue = False Then
                    bRecording = True
                    thRec = New Threading.Thread(AddressOf thRecF)
                    thRec.Name = "RecodingVideoAvviaRec"
                    ' A background thread does not keep the process alive if shutdown skips
                    ' StopRec.
                    thRec.IsBackground = True
                    thRec.Start()
                End If
                ris = True
            End If
        Catch ex As Exception
            ShowInLog("RecodingVideoAvviaRec()-" & "Codec " & codec, ex, "Sistema", "Demo")
        End Try
        Return ris
    End Function
    Private Function StopRec()
        Try
            StopRecCmd()
        Catch ex As Exception
            ShowInLog("RecodingVideoStopRec()", ex, "Sistema", "Demo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Stopping is cooperative: clearing bRecording ends the writer loop at its next check, and
    ''' that thread closes the file itself.
    ''' </summary>
    Private Function StopRecCmd()
        Try
            bRecording = False
            If thRec IsNot Nothing AndAlso thRec.IsAlive Then
            End If
        Catch ex As Exception
            ShowInLog("RecodingVideoStopRec()", ex, "Sistema", "Demo")
        End Try
        Return Nothing
    End Function
    Private thRec As Threading.Thread
    Private bRecording As Boolean = False
    ''' <summary>
    ''' Writer period in ms: 125 gives FrameRate 1000 \ 125 = 8 frames per second.
    ''' </summary>
    Private tRecms As Integer = 125

    ''' <summary>
    ''' Each period writes the latest img, so source frames arriving faster are dropped and slower
    ''' ones are repeated, keeping the output at a constant rate.
    ''' </summary>
    Private Sub thRecF()
        Try
            Dim tRecVer As New Stopwatch
            writer = New AVIWriter(codec)
            writer.Quality = 90
            If tRecms <= 0 Then
                tRecms = 125
            End If
            writer.FrameRate = (1000 \ tRecms)
            writer.Open(f, dwWidth, dwHeight)

            While bRecording
                tRecVer.Reset()
                tRecVer.Start()
                ' Waits up to half a period (125 \ 2 = 62 ms). On timeout a blank frame of the
                ' current size is written instead, so the output timeline keeps its pace.
                If (immInLettura.WaitOne(tRecms \ 2)) Then
                    If img IsNot Nothing Then
                        Try
                            If writer IsNot Nothing Then
                                writer.AddFrame(img)
                            End If
                        Catch exw As Exception
                            ShowInLog("RecodingVideotRecVer_Elapsed()-thRecF-Savataggio frame", exw, "Sistema", "Demo")
                            Try
                                ' If img cannot be added, a blank frame of the same size takes its
                                ' place.
                                Using nFrame As New Drawing.Bitmap(dwWidth, dwHeight)
                                    If writer IsNot Nothing Then
                                        writer.AddFrame(nFrame)
                                    End If
                                End Using
                            Catch exw2 As Exception
                                ShowInLog("RecodingVideotRecVer_Elapsed()-thRecF-Frame ALTERNATIVO!", exw2, "Sistema", "Demo")
                            End Try
                        End Try
                    End If
                    immInLettura.Set()
                Else
                    Try
                        Using nFrame As New Drawing.Bitmap(dwWidth, dwHeight)
                            writer.AddFrame(nFrame)
                        End Using
                    Catch exw2 As Exception
                        ShowInLog("RecodingVideo-tRecVer_Elapsed()-thRecF-Frame ALTERNATIVO!", exw2, "Sistema", "Demo")
                    End Try
                End If
                ' Sleeps for the rest of the period, at least 1 ms: a pass that took 30 ms sleeps
                ' 95.
                Thread.Sleep(CInt(Math.Max(tRecms - tRecVer.ElapsedMilliseconds, 1L)))
            End While
            bRecording = False
            ' The output file is finalised here, only after the loop has exited.
            If writer IsNot Nothing Then
                writer.Close()
                writer.Dispose()
                writer = Nothing
            End If
        Catch ex As Exception
            Try
                ' On an unexpected error the writer is closed as far as possible and the flag
                ' cleared.
                If writer IsNot Nothing Then
                    writer.Close()
                End If
            Catch ex2 As Exception
            End Try
            bRecording = False
        End Try
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Set before StopCamera so NewFrame and AvviaRec refuse new work during shutdown.
            Me.disposedValue = True
            Try
                StopCamera()
            Catch ex As Exception
                ShowInLog("RecodingVideoDispose()", ex, "Sistema", "Demo")
            End Try
        End If
        disposedValue = True
        ' Disposing is raised on every call, repeated ones included.
        RaiseEvent Disposing(Me, EventArgs.Empty)
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
