Imports System.IO
Imports System.Threading
Imports AForge.Video.VFW
Imports Dalvidor.DB

''' <summary>
''' The recording of one camera, the same for every camera class: its AvviaRec calls Avvia, its
''' StopRec calls Ferma, its camState passes through Stato. Every tRecms a picture from the camera's
''' LeggiImmagine goes into an AVI under RecDirectory (AVIWriter with SVGlobali.codec, 8 frames a
''' second as RecodingVideo writes) and a line into the .idx beside it: the milliseconds from
''' STARTTIME, the first field PlaybackCTL reads. Closing a file stores its LOG_RECORDING row, whose
''' FILELOCATION is the full path that VerificaSpazioDisco reports when it deletes the file. DurataRec
''' of the camera row (minutes) bounds a file: the recording goes on in a new one.
''' </summary>
Public Class Registrazione
    Private ReadOnly _cam As ICameraIP
    Private thRec As Thread
    Private bRecording As Boolean = False
    Private tRecms As Integer = 125
    Private objlock As New Object

    Public Sub New(ByVal cam As ICameraIP)
        _cam = cam
    End Sub

    ''' <summary>
    ''' The camera's state with the rec flag set while recording and cleared otherwise.
    ''' </summary>
    Public Function Stato(ByVal s As CamStateStruct) As CamStateStruct
        If bRecording Then
            s.stato = s.stato Or enCamState.rec
        Else
            s.stato = s.stato And Not enCamState.rec
        End If
        Return s
    End Function

    ''' <summary>
    ''' False without RecDirectory; a recording already running goes on.
    ''' </summary>
    Public Function Avvia() As Boolean
        SyncLock objlock
            If bRecording Then Return True
            If String.IsNullOrEmpty(CStr(Imposta.Item("RecDirectory"))) Then Return False
            bRecording = True
            thRec = New Thread(AddressOf thRecF) With {.Name = "Registrazione-" & _cam.CameraID, .IsBackground = True}
            thRec.Start()
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Returns once the file is closed and its row stored.
    ''' </summary>
    Public Function Ferma() As Object
        SyncLock objlock
            bRecording = False
            If thRec IsNot Nothing AndAlso thRec IsNot Thread.CurrentThread Then thRec.Join(10000)
            thRec = Nothing
        End SyncLock
        Return Nothing
    End Function

    Private Sub thRecF()
        Dim writer As AVIWriter = Nothing
        Dim idx As StreamWriter = Nothing
        Dim fileRec As String = String.Empty
        Dim idRec As Guid
        Dim dimensione As Size
        Dim inizio, ultimo As Date
        Dim separatore As String = String.Empty
        Dim sw As New Stopwatch
        While bRecording
            sw.Restart()
            Try
                Using img As Bitmap = _cam.LeggiImmagine()
                    If img IsNot Nothing Then
                        ultimo = Now
                        If writer Is Nothing Then
                            ' The first picture fixes the size of the file.
                            Dim cartella As String = Path.GetFullPath(CStr(Imposta.Item("RecDirectory")))
                            Directory.CreateDirectory(cartella)
                            inizio = ultimo
                            idRec = Guid.NewGuid
                            _cam.RECORDING_ID = idRec
                            fileRec = Path.Combine(cartella, String.Format("{0}_{1:yyyyMMdd-HHmmssff}.avi", _cam.CameraID, inizio))
                            dimensione = img.Size
                            writer = New AVIWriter(SVGlobali.codec) With {.Quality = 90, .FrameRate = 1000 \ tRecms}
                            writer.Open(fileRec, dimensione.Width, dimensione.Height)
                            idx = New StreamWriter(Path.ChangeExtension(fileRec, ".idx"))
                            separatore = String.Empty
                        End If
                        If img.Size = dimensione Then
                            writer.AddFrame(img)
                        Else
                            Using nFrame As New Bitmap(img, dimensione)
                                writer.AddFrame(nFrame)
                            End Using
                        End If
                        ' Lines apart by CR LF, with none after the last: PlaybackCTL splits on CR and
                        ' searches the times in order.
                        idx.Write(separatore & CLng((ultimo - inizio).TotalMilliseconds))
                        separatore = vbCrLf
                        Dim durata As Integer = 0
                        Try
                            durata = TypeCheck.CNullI(_cam.CameraRow("DurataRec"))
                        Catch ex As Exception
                        End Try
                        If durata > 0 AndAlso (ultimo - inizio).TotalMinutes >= durata Then
                            Chiudi(writer, idx, fileRec, idRec, inizio, ultimo)
                            writer = Nothing
                        End If
                    End If
                End Using
            Catch ex As Exception
                Globali.ShowInLog("Registrazione-thRecF() " & fileRec, ex, "Sistema", "Registrazione")
            End Try
            Thread.Sleep(CInt(Math.Max(tRecms - sw.ElapsedMilliseconds, 1L)))
        End While
        If writer IsNot Nothing Then Chiudi(writer, idx, fileRec, idRec, inizio, ultimo)
    End Sub

    Private Sub Chiudi(ByVal writer As AVIWriter, ByVal idx As StreamWriter, ByVal fileRec As String, ByVal idRec As Guid, ByVal inizio As Date, ByVal fine As Date)
        Try
            writer.Close()
            idx.Close()
            CamereManager.InsertRecording(New Hashtable From {{"RECORDING_ID", idRec}, {"CAMERA_ID", _cam.CameraID}, {"STARTTIME", inizio}, {"ENDTIME", fine}, {"CREATEDATETIME", Now}, {"FILELOCATION", fileRec}, {"EVENT_ID", 0}})
        Catch ex As Exception
            Globali.ShowInLog("Registrazione-Chiudi() " & fileRec, ex, "Sistema", "Registrazione")
        End Try
    End Sub
End Class
