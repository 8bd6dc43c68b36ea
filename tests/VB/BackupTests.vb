Imports Dalvidor.DB

''' <summary>A restore replaces the database the other tests use: these run alone, after them.</summary>
<CollectionDefinition("Backup", DisableParallelization:=True)>
Public Class BackupCollection
End Class

''' <summary>
''' Backup and restore on the program of ProgrammaDiProva: bck=1 reaches its web server through the
''' HTTP command channel of a client (ServerData a Server_Configuration row with its address).
''' </summary>
<Collection("Backup")>
Public Class BackupTests
    ''' <summary>
    ''' Every test in this class needs the program's web server and database running; Avvia starts
    ''' them only on its first call, so each new test instance pays nothing after that.
    ''' </summary>
    Public Sub New()
        ProgrammaDiProva.Avvia()
    End Sub

    ''' <summary>
    ''' Returns the newest .bak in the backup folder by last write time, or Nothing when the folder
    ''' holds no .bak file.
    ''' </summary>
    Private Shared Function UltimoBak() As FileInfo
        Return New DirectoryInfo(Globali.BackupFolder).GetFiles("*.bak").OrderBy(Function(f) f.LastWriteTime).LastOrDefault()
    End Function

    <Fact>
    Public Sub Bck1DalCanaleFaIlBackupDelServer()
        ' progresso keeps the highest percent reported, so a late event with a lower value cannot
        ' pull it back below the 100 the test expects.
        Dim esiti As New List(Of Backup.StatoBackup), progresso As Integer = 0
        Dim concluso As Backup.BackupConclusoEventHandler = Sub(e) esiti.Add(e.Stato)
        Dim avanza As Backup.BackupProgressEventHandler = Sub(e) progresso = Math.Max(progresso, e.Percent)
        AddHandler Backup.BackupConcluso, concluso
        AddHandler Backup.BackupProgress, avanza
        Dim porta = New Uri(ProgrammaDiProva.Url).Port
        ' A server row pointing at the test program's own web port, so bck=1 travels over HTTP to
        ' the program that ProgrammaDiProva started.
        Dim id = ServerManager.InsertServer(New Hashtable From {{"Nome", "Server"}, {"SERVER_IP", "127.0.0.1"}, {"HTTP_PORT", porta}})
        Try
            Globali.ServerData = ServerManager.GetServer(id).Tables(0).Rows(0)
            Globali.AccDatiHTTP = New AccessoDatiHTTP
            ' One second of slack below the start time lets the new .bak pass the >= check below
            ' even if its recorded time falls just before Now.
            Dim inizio = Now.AddSeconds(-1)
            Backup.CreateBackup()
            ' This is checked right after the call, so the test relies on CreateBackup raising
            ' both events, started and then success, before it returns.
            Assert.Equal(New Backup.StatoBackup() {Backup.StatoBackup.avviato, Backup.StatoBackup.successo}, esiti.ToArray())
            Assert.Equal(100, progresso)
            Assert.True(UltimoBak().LastWriteTime >= inizio)
        Finally
            ' Later tests run with no server channel, and the handlers are removed so later
            ' backups no longer add to this test's lists.
            Globali.ServerData = Nothing
            Globali.AccDatiHTTP = Nothing
            RemoveHandler Backup.BackupConcluso, concluso
            RemoveHandler Backup.BackupProgress, avanza
        End Try
    End Sub

    <Fact>
    Public Sub RipristinoRiportaUnaRigaCancellata()
        Dim id = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Da ripristinare"}, {"PRODUCT_ID", "Demo"}})
        ' The backup is taken while the row exists; deleting the row afterwards makes the restore
        ' the only way it can return.
        Backup.CreateBackupTh()
        CamereManager.DeleteIPCamera(New Hashtable From {{"CAMERA_ID", id}})
        Assert.Empty(CamereManager.GetIPCameraFromNVRdb(id).Tables(0).Rows)
        Dim esito As BackupEventArgs = Nothing
        Dim concluso As Backup.RipristinoConclusoEventHandler = Sub(e) esito = e
        AddHandler Backup.RipristinoConcluso, concluso
        ' esito is read after this call, so RestoreBackupSync must raise RipristinoConcluso before
        ' it returns.
        Backup.RestoreBackupSync(UltimoBak().FullName)
        RemoveHandler Backup.RipristinoConcluso, concluso
        Assert.Equal(Backup.StatoBackup.successo, esito.Stato)
        Assert.Equal("Da ripristinare", CamereManager.GetIPCameraFromNVRdb(id).Tables(0).Rows(0)("CAMERA_NAME"))
    End Sub
End Class
