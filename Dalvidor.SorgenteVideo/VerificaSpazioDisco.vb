' Keeps a recording drive and a backup folder from filling up, driven by a 60-second timer. On
' each tick, under a shared lock, it deletes the oldest files in the watched folder until free
' space on its drive is back above the minimum. It then deletes the files listed in the shared
' SVGlobali.DelRecs queue. Every 61st tick it also prunes old .bak files in Globali.BackupFolder.
' Results are reported through OnDelete, OnLog, OnError and Globali.ShowInLog, and the timer
' starts only when the constructor receives a non-empty path.
Imports System.Threading
Imports System.Timers
Imports System.IO
Imports Dalvidor.DB
Imports Dalvidor.DB.TypeCheck

Public Class VerificaSpazioDisco
    ''' <summary>
    ''' System.Timers.Timer fires on a thread-pool thread, so event handlers run off the UI thread
    ''' and must marshal before touching controls.
    ''' </summary>
    Private WithEvents tCheck As New Timers.Timer(60000)
    Private _path4check As String = "c"
    ''' <summary>
    ''' 512 MiB = 536,870,912 bytes; the constructor treats this as a floor.
    ''' </summary>
    Private _minSpace As Long = 1024 * 1024 * 512
    Public Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
    Public Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)
    Public Event OnDelete(ByVal sender As Object, ByVal e As FileDelEventArgs)
    ''' <summary>
    ''' Lock object that serializes a disk pass with VerificaSpazioBackup and with a later tick that
    ''' fires while a slow pass is still running.
    ''' </summary>
    Private obj As New Object

    ''' <summary>
    ''' Lowers the thread's priority for the pass and restores it in Finally, because the pool
    ''' thread is reused afterwards.
    ''' </summary>
    Private Sub tCheck_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tCheck.Elapsed
        SyncLock obj
            Dim prioritaPrecedente As ThreadPriority = Thread.CurrentThread.Priority
            Try
                Thread.CurrentThread.Priority = ThreadPriority.Lowest
                Thread.CurrentThread.IsBackground = True
                Dim dInfo As New DriveInfo(Path.GetFullPath(_path4check))

                Dim hddError As Boolean = False
                ' Both cleanup stages need the drive to be ready; the queued deletions below run
                ' on every ready tick, not only when space is low.
                If dInfo.IsReady() Then
                    If dInfo.TotalFreeSpace() < _minSpace Then
                        Dim dirInfo As New DirectoryInfo(_path4check)
                        Dim filesFINAL As New Collections.SortedList
                        Dim files As FileInfo()
                        Dim f As FileInfo
                        ' On a listing failure, files becomes a one-element array holding Nothing,
                        ' which the loop skips, and hddError suppresses the queued deletions for
                        ' this tick.
                        Try
                            files = dirInfo.GetFiles("*.*")
                        Catch ex As Exception
                            hddError = True
                            ReDim files(0)

                            If Not Globali.inChkdsk AndAlso Globali.isHddFault Then
                                Dim th As New Thread(AddressOf Globali.Chkdsk)
                                th.Name = "Chkdsk"
                                th.IsBackground = True
                                th.Priority = ThreadPriority.BelowNormal
                                th.Start()
                            End If

                            If Imposta.isDebug Then
                                Globali.ShowInLog("Disk fault! Impossibile cancellare le registrazioni!", ex, "Sistema", "VerificaSpazioDisco")
                            Else
                                Globali.ShowInLog("Disk fault!", "Il disco è danneggiato! Impossibile cancellare le registrazioni!", "Sistema", "VerificaSpazioDisco", False)
                            End If
                        End Try

                        ' Keys are CreationTime plus i milliseconds, with i cycling 1 to 99, so
                        ' files with equal creation times still get distinct SortedList keys. For
                        ' example, two files both created at 10:00:00.000 get .001 and .002. If
                        ' Add still collides, a random 1 to 98 ms offset is tried once; if that
                        ' also collides, the file is left out of this pass. The offset can reorder
                        ' files created within about 0.1 s of each other.
                        Dim i As Integer = 0
                        For Each f In files
                            If f Is Nothing Then Continue For
                            i += 1
                            If i = 100 Then i = 1
                            Try
                                filesFINAL.Add(f.CreationTime.AddMilliseconds(i), f)
                            Catch ex As Exception
                                i += 1
                                Try
                                    filesFINAL.Add(f.CreationTime.AddMilliseconds(New Random().Next(1, 99)), f)
                                Catch ex2 As Exception

                                End Try
                            End Try
                        Next

                        ' Space is short but nothing can be deleted, so an error is raised instead
                        ' of entering the loop.
                        If dInfo.TotalFreeSpace() < _minSpace AndAlso filesFINAL.Count = 0 Then
                            'Non ci sono file da cancellare.... disk fault?
                            Dim exErr = New Exception("Disk fault!")
                            Globali.ShowInLog("tCheck_Elapsed(ERRORE!!!)", exErr, "Sistema", "VerificaSpazioDisco")
                            RaiseEvent OnError(Me, New CamErrorEventArgs(exErr, "fault", 0))

                        Else
                            ' TotalFreeSpace is re-read on every iteration, so deletion stops as
                            ' soon as the minimum is reached. Example: with a 512 MiB minimum, 400
                            ' MiB free and oldest files of 50 MiB each, three deletions bring free
                            ' space to 550 MiB and the loop ends.
                            While dInfo.IsReady AndAlso dInfo.TotalFreeSpace() < _minSpace AndAlso filesFINAL.Count > 0
                                Dim fileDaCancellare As FileInfo = CType(filesFINAL.GetByIndex(0), FileInfo)
                                Dim eliminato As Boolean = False
                                Try
                                    fileDaCancellare.Delete()
                                    eliminato = True
                                    Thread.Sleep(30)
                                Catch ex As Exception
                                    Globali.ShowInLog("tCheck_Elapsed(Salto per errore!)" & fileDaCancellare.FullName, ex, "Sistema", "VerificaSpazioDisco")
                                    RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "tCheck_Elapsed(Salto per errore!)", 0))
                                End Try
                                ' The head entry is removed whether or not the delete worked, so a
                                ' locked file is skipped rather than retried forever.
                                filesFINAL.RemoveAt(0)
                                If Not eliminato Then Continue While
                                Try
                                    RaiseEvent OnDelete(Me, New FileDelEventArgs(fileDaCancellare.FullName))
                                    Globali.ShowInLog("tCheck_Elapsed", _
                                                      "Controllo disco pieno: File n. " & filesFINAL.Count & " - " & fileDaCancellare.Name & " ELIMINATO! Disponibile(Byte): " & dInfo.TotalFreeSpace, _
                                                      "Sistema", "VerificaSpazioDisco", False)
                                    RaiseEvent OnLog(Me, New CamLogEventArgs("tCheck_Elapsed", "File " & fileDaCancellare.Name & " ELIMINATO! Disponibile(Byte): " & dInfo.TotalFreeSpace, 0, True, EventLogEntryType.Information))
                                Catch ex As Exception

                                End Try
                                If filesFINAL.Count = 0 Then Exit While
                            End While
                        End If

                        Try
                            Array.Clear(files, 0, files.Length)
                            filesFINAL.Clear()
                        Catch ex As Exception

                        End Try

                    End If

                    ' The queue is copied and cleared under SyncRoot so other threads can keep
                    ' adding entries while the slow deletions run outside that lock. Entries leave
                    ' the queue before deletion, so a failed one is reported and not retried.
                    If Not hddError AndAlso SVGlobali.DelRecs IsNot Nothing AndAlso SVGlobali.DelRecs.Count > 0 Then
                        Dim copiacancellazioni As ArrayList
                        SyncLock SVGlobali.DelRecs.SyncRoot
                            copiacancellazioni = CType(SVGlobali.DelRecs.Clone, ArrayList)
                            SVGlobali.DelRecs.Clear()
                        End SyncLock

                        Dim fileDaCancellare As String
                        ' Each queue entry is a DataRowCollection whose rows give the path in the
                        ' FILELOCATION column.
                        For Each RsRecs As DataRowCollection In copiacancellazioni
                            For Each rw As DataRow In RsRecs
                                fileDaCancellare = CNullS(rw("FILELOCATION"))
                                Dim cancellato As Boolean = False
                                Try
                                    If IO.File.Exists(fileDaCancellare) Then
                                        IO.File.Delete(fileDaCancellare)
                                        Thread.Sleep(30)
                                    End If
                                    ' A file that is already missing counts as deleted, so
                                    ' OnDelete is still raised for it.
                                    cancellato = True
                                Catch ex As Exception
                                    Globali.ShowInLog("tCheck_Elapsed(Salto per errore!) " & fileDaCancellare, ex, "Sistema", "VerificaSpazioDisco")
                                    RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "tCheck_Elapsed(Salto per errore!)", 0))
                                End Try
                                If Not cancellato Then Continue For

                                Try
                                    RaiseEvent OnDelete(Me, New FileDelEventArgs(fileDaCancellare))
                                    Globali.ShowInLog("tCheck_Elapsed", _
                                                      "Controllo disco pieno: " & fileDaCancellare & " ELIMINATO! Disponibile(Byte): " & dInfo.TotalFreeSpace, _
                                                      "Sistema", "VerificaSpazioDisco", False)
                                    RaiseEvent OnLog(Me, New CamLogEventArgs("tCheck_Elapsed", "File " & fileDaCancellare & " ELIMINATO! Disponibile(Byte): " & dInfo.TotalFreeSpace, 0, True, EventLogEntryType.Information))
                                Catch ex As Exception

                                End Try
                            Next
                        Next
                    End If

                End If
            Catch ex As Exception
                Globali.ShowInLog("tCheck_Elapsed(ERRORE!!!)", ex, "Sistema", "VerificaSpazioDisco")
                RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "tCheck_Elapsed", 0))
            Finally
                Thread.CurrentThread.Priority = prioritaPrecedente
            End Try
        End SyncLock

        ' This uses the class field i, not the loop counters, and runs after the lock is released,
        ' even when an error was caught above. Ticks 1 to 60 raise it to 60. Tick 61 exceeds 60
        ' and resets it to 0, so backups are pruned about every 61 minutes, first about 61 minutes
        ' after start.
        i += 1
        If i > 60 Then i = 0
        If i = 0 Then VerificaSpazioBackup()
    End Sub
    ''' <summary>
    ''' Tick counter for the backup schedule; inside the methods, local counters with the same name
    ''' hide it.
    ''' </summary>
    Dim i As Integer = 0

    ''' <summary>
    ''' Can also be called directly; it takes the same lock as the timer pass, so it waits for a
    ''' running disk check.
    ''' </summary>
    Public Sub VerificaSpazioBackup()
        Try
            SyncLock obj
                If Not String.IsNullOrEmpty(Globali.BackupFolder) Then
                    Dim dirInfo As New DirectoryInfo(Globali.BackupFolder)
                    Dim filesFINAL As New Collections.SortedList
                    Dim files As FileInfo()
                    ' An unreadable or missing folder leaves only a Nothing entry, so nothing is
                    ' deleted.
                    Try
                        files = dirInfo.GetFiles("*.bak")
                    Catch ex As Exception
                        ReDim files(0)
                    End Try

                    ' Same unique creation-time ordering as the disk check, oldest first.
                    Dim i As Integer = 0
                    For Each f In files
                        If f Is Nothing Then Continue For
                        i += 1
                        If i = 100 Then i = 1
                        Try
                            filesFINAL.Add(f.CreationTime.AddMilliseconds(i), f)
                        Catch ex As Exception
                            i += 1
                            Try
                                filesFINAL.Add(f.CreationTime.AddMilliseconds(New Random().Next(1, 99)), f)
                            Catch ex2 As Exception

                            End Try
                        End Try
                    Next

                    ' Number of newest backups to keep: 0 becomes 20 and anything below 10 becomes
                    ' 10. Example: 25 backups with BackupCount 20 delete the 5 oldest; with
                    ' BackupCount 5 the limit becomes 10 and 15 are deleted.
                    Dim numfilesToKeep As Integer = CStrI(Imposta.Item("BackupCount"))
                    If numfilesToKeep = 0 Then numfilesToKeep = 20
                    If numfilesToKeep < 10 Then numfilesToKeep = 10

                    While filesFINAL.Count > numfilesToKeep
                        Dim fileDaCancellare As FileInfo = CType(filesFINAL.GetByIndex(0), FileInfo)
                        Try
                            fileDaCancellare.Delete()
                        Catch ex As Exception
                            Globali.ShowInLog("VerificaSpazioBackup(Salto per errore!)", ex, "Sistema", "VerificaSpazioDisco")
                            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "VerificaSpazioBackup(Salto per errore!)", 0))
                        End Try
                        ' Removed from the list whatever the delete result, so the loop always
                        ' ends.
                        filesFINAL.RemoveAt(0)
                        Try
                            RaiseEvent OnDelete(Me, New FileDelEventArgs(fileDaCancellare.FullName))
                            Globali.ShowInLog("VerificaSpazioBackup", _
                                              "Rimozione backup obsoleti: File n. " & filesFINAL.Count & " - " & fileDaCancellare.Name & " ELIMINATO!", _
                                              "Sistema", "VerificaSpazioDisco", False)
                            RaiseEvent OnLog(Me, New CamLogEventArgs("VerificaSpazioBackup", "File " & fileDaCancellare.Name & " ELIMINATO!", 0, True, EventLogEntryType.Information))
                        Catch ex As Exception

                        End Try
                        If filesFINAL.Count = 0 Then Exit While
                    End While

                    Try
                        Array.Clear(files, 0, files.Length)
                        filesFINAL.Clear()
                    Catch ex As Exception

                    End Try
                End If
            End SyncLock
        Catch ex As Exception
            Globali.ShowInLog("VerificaSpazioBackup(ERRORE!!!)", ex, "Sistema", "VerificaSpazioDisco")
            RaiseEvent OnError(Me, New CamErrorEventArgs(ex, "VerificaSpazioBackup", 0))
        End Try
    End Sub

    ''' <summary>
    ''' An empty path returns before the timer starts, so the instance never checks anything.
    ''' minSpace is accepted only above 512 MiB; smaller values keep the default. The first check
    ''' runs one interval (60 s) after construction.
    ''' </summary>
    Public Sub New(ByVal path4check As String, ByVal minSpace As Long)
        If String.IsNullOrEmpty(path4check) Then Exit Sub
        _path4check = path4check
        If minSpace > 1024 * 1024 * 512 Then _minSpace = minSpace
        tCheck.AutoReset = True
        tCheck.Start()
    End Sub

End Class
