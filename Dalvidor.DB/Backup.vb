Imports System.Threading
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo

''' <summary>
''' Shared events and entry points for backup and restore; each event is raised on the thread
''' running the method that raises it, which for RestoreBackup is a background thread.
''' </summary>
Public Class Backup
    Public Shared Event BackupConcluso(ByVal e As BackupEventArgs)
    Public Shared Event BackupProgress(ByVal e As PercentCompleteEventArgs)
    Public Shared Event RipristinoConcluso(ByVal e As BackupEventArgs)
    Public Shared Event RipristinoProgress(ByVal e As PercentCompleteEventArgs)
    ''' <summary>
    ''' Implicit values run nop=0 to avviato=4, and FireClientBackupEvent reads received status
    ''' bytes by these numbers, so reordering the members changes what each byte means.
    ''' </summary>
    Public Enum StatoBackup
        nop
        nobackup
        successo
        errore
        avviato
    End Enum
    ''' <summary>
    ''' Announces avviato to local handlers, then sends bck=1 with the user code, or an empty code
    ''' when not authenticated, and returns without waiting for the outcome.
    ''' </summary>
    Public Shared Sub CreateBackup()
        RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.avviato, "Backup avviato...", Nothing))

        Dim codice As String = String.Empty

        If IsAutenticato() Then
            codice = Utente.Codice
        End If
        AccDatiHTTP.InvioComando("bck=1", codice)
    End Sub

    ''' <summary>
    ''' The server's side of bck=1: the database of the connection backed up into a new .bak of
    ''' BackupFolder, with the server's progress and the outcome as events.
    ''' </summary>
    Public Shared Sub CreateBackupTh()
        Try
            ' Without a folder no file is attempted and the outcome is nobackup, not errore.
            If String.IsNullOrEmpty(BackupFolder) Then
                RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.nobackup, "Percorso di backup non definito", Nothing))
                Exit Sub
            End If
            IO.Directory.CreateDirectory(BackupFolder)
            ' The name is stamped to the second, e.g. a start at 14:05:09 gives a name ending
            ' _140509.bak; the full path goes to the SQL Server instance, which opens the file
            ' itself.
            Dim percorso As String = IO.Path.GetFullPath(IO.Path.Combine(BackupFolder, String.Format("Backup_{0:yyyyMMdd_HHmmss}.bak", Now)))
            ' STATS = 10 makes the server report about every ten percent, so handlers see 10, 20
            ' and so on up to 100.
            EseguiSuDisco("BACKUP DATABASE @db TO DISK = @percorso WITH INIT, STATS = 10", percorso, Sub(p) RaiseEvent BackupProgress(New PercentCompleteEventArgs(p, Nothing)))
            ShowInLog("BACKUP", "Backup concluso: " & percorso, "Sistema", "Recordia", False)
            RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.successo, "Backup concluso con successo", Nothing))
        Catch ex As Exception
            ShowInLog("BACKUP", "BACKUP FALLITO!", "Sistema", "Recordia", False)
            RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.errore, "BACKUP FALLITO: Si è verificato un errore!", ex))
        End Try
    End Sub
    Private Shared Sub ProgressEventHandler(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs)
        RaiseEvent BackupProgress(New PercentCompleteEventArgs(e.Percent, Nothing))
    End Sub


    ''' <summary>
    ''' Returns at once; a background thread does not keep the process alive, so exiting the program
    ''' stops a running restore.
    ''' </summary>
    Public Shared Sub RestoreBackup(ByVal rip As String)
        Dim th As New Thread(AddressOf RestoreBackupSync)
        th.IsBackground = True
        th.Start(rip)
    End Sub
    ''' <summary>
    ''' Blocking restore from rip, a path as the SQL Server instance sees it; WITH REPLACE
    ''' overwrites the existing database of that name.
    ''' </summary>
    Public Shared Sub RestoreBackupSync(ByVal rip As String)
        Try
            EseguiSuDisco("RESTORE DATABASE @db FROM DISK = @percorso WITH REPLACE, STATS = 10", rip, Sub(p) RaiseEvent RipristinoProgress(New PercentCompleteEventArgs(p, Nothing)))
            ShowInLog("RIPRISTINO BACKUP", "Ripristino concluso: " & rip, "Sistema", "Recordia", False)
            RaiseEvent RipristinoConcluso(New BackupEventArgs(StatoBackup.successo, "Ripristino concluso con successo", Nothing))
        Catch ex As Exception
            ShowInLog("RIPRISTINO BACKUP", "RIPRISTINO BACKUP FALLITO: " & rip, "Sistema", "Recordia", False)
            ShowInLog("RIPRISTINO BACKUP", ex, "Sistema", "Recordia")
            RaiseEvent RipristinoConcluso(New BackupEventArgs(StatoBackup.errore, "RIPRISTINO BACKUP FALLITO: Si è verificato un errore!", ex))
        End Try
    End Sub
    Private Shared Sub ProgressEventHandlerR(ByVal sender As Object, ByVal e As Microsoft.SqlServer.Management.Smo.PercentCompleteEventArgs)
        RaiseEvent RipristinoProgress(New PercentCompleteEventArgs(e.Percent, Nothing))
    End Sub


    ''' <summary>
    ''' Runs a BACKUP or RESTORE (@db, @percorso) of the database of AccessoDati.cs from master; the
    ''' server's "n percent processed." messages (3211, WITH STATS) go to progresso.
    ''' </summary>
    Private Shared Sub EseguiSuDisco(ByVal sql As String, ByVal percorso As String, ByVal progresso As Action(Of Integer))
        Dim ad As New AccessoDati ' sets AccessoDati.cs
        Dim csb As New SqlConnectionStringBuilder(AccessoDati.cs)
        ' The name is read before the catalog becomes master, e.g. Initial Catalog X sends @db =
        ' X; working from master keeps this connection off the database being restored.
        Dim nomeDb As String = csb.InitialCatalog
        csb.InitialCatalog = "master"
        Using cn As New SqlConnection(csb.ConnectionString), cmd As New SqlCommand(sql, cn)
            ' Only message 3211 carries progress; its text starts with the number, so Val("30
            ' percent processed.") gives 30, and every other message is ignored.
            AddHandler cn.InfoMessage, Sub(s, e)
                                           For Each msg As SqlError In e.Errors
                                               If msg.Number = 3211 Then progresso(CInt(Val(msg.Message)))
                                           Next
                                       End Sub
            ' Zero means no client timeout, as a backup or restore can outlast the 30-second
            ' default.
            cmd.CommandTimeout = 0
            ' BACKUP and RESTORE accept variables for the database name and disk path, so neither
            ' value is spliced into the SQL text.
            cmd.Parameters.AddWithValue("@db", nomeDb)
            cmd.Parameters.AddWithValue("@percorso", percorso)
            cn.Open()
            ' Blocks until the server finishes; a server error arrives as an exception in the
            ' caller's Catch.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' An exception from a handler is swallowed, which also skips any handlers after it.
    ''' </summary>
    Public Shared Sub FireRipristinoConcluso(ByVal e As BackupEventArgs)
        Try
            RaiseEvent RipristinoConcluso(e)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns received bytes into local events: byte 0 picks a StatoBackup by number, byte 1 is a
    ''' progress percent, zero bytes are skipped and bytes past index 1 are ignored; e.g. {2, 0}
    ''' raises only successo and {0, 40} only progress 40.
    ''' </summary>
    Public Shared Sub FireClientBackupEvent(ByVal stato As Byte())
        Try
            'stato(0)=1 nobackup, stato(0)=2 successo, stato(0)=3 errore, stato(0)=4 avviato
            'stato(1)=progress del backup/restore
            If stato IsNot Nothing Then
                For I As Integer = 0 To stato.Length - 1
                    If stato(I) > 0 Then
                        Select Case I
                            Case 0
                                Select Case stato(I)
                                    Case StatoBackup.avviato
                                        ' The "noclient" exception marks events built from
                                        ' received bytes, so even successo and avviato carry a
                                        ' non-null exception.
                                        RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.avviato, "Backup avviato...", New Exception("noclient")))
                                    Case StatoBackup.errore
                                        RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.errore, "BACKUP FALLITO: Si è verificato un errore!", New Exception("noclient")))
                                    Case StatoBackup.nobackup
                                        RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.nobackup, "Percorso di backup non definito", New Exception("noclient")))
                                    Case StatoBackup.successo
                                        RaiseEvent BackupConcluso(New BackupEventArgs(StatoBackup.successo, "Backup concluso con successo", New Exception("noclient")))
                                End Select
                            Case 1
                                RaiseEvent BackupProgress(New PercentCompleteEventArgs(stato(I), Nothing))
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
