Imports Dalvidor.DB
Imports System.Data.SqlClient

''' <summary>
''' Starts the SQL Server stand-in once per run on a new data file. The shipped ConnectionString is used
''' with a free port in place of its fixed one, so that runs on one machine don't meet.
''' </summary>
Friend Module ServerDiProva
    Private ReadOnly blocco As New Object
    Private server As Object
    ''' <summary>The first read of the users, on the new data file: it seeds the default ones.</summary>
    Public UtentiIniziali As DataSet

    Sub Avvia(Optional ByVal dati As String = "DatiProva.db")
        SyncLock blocco
            If server Is Nothing Then
                Dim libera As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                libera.Start()
                Dim porta = CType(libera.LocalEndpoint, Net.IPEndPoint).Port
                libera.Stop()
                Dim cs As New SqlConnectionStringBuilder(CStr(Imposta.Item("ConnectionString"))) With {.DataSource = "127.0.0.1," & porta}
                AccessoDati.cs = cs.ConnectionString
                If File.Exists(dati) Then File.Delete(dati)
                server = SqlServer.TdsServer.Start(porta, dati)
                UtentiIniziali = UtentiManager.GetUtentiList()
            End If
        End SyncLock
    End Sub
End Module

Public Class DatiTests
    Public Sub New()
        ServerDiProva.Avvia()
    End Sub

    <Fact>
    Public Sub TelecameraInseritaTornaConIlSuoId()
        Dim id = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Ingresso"}, {"PRODUCT_ID", "Analog"}, {"HTTP_PORT", 80}, {"TipoConnessione", 1}})
        Assert.True(id > 0)
        Dim riga = CamereManager.GetIPCamereFromNVRdb().Tables(0).Select("CAMERA_ID=" & id).Single()
        ' IpCameraInit keys the cameras by the boxed CAMERA_ID: it must be an Integer
        Assert.IsType(Of Integer)(riga("CAMERA_ID"))
        Assert.Equal("Ingresso", riga("CAMERA_NAME"))
        Assert.Equal(True, riga("inCiclico"))
        Assert.Equal(-1, riga("Zona_ID"))
    End Sub

    <Fact>
    Public Sub RegistrazioneTrovataDalCalendario()
        Dim cam = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Cortile"}})
        Dim rec = Guid.NewGuid()
        Dim inizio As New Date(2021, 3, 14, 10, 0, 0)
        CamereManager.InsertRecording(New Hashtable From {{"RECORDING_ID", rec}, {"CAMERA_ID", cam}, {"STARTTIME", inizio}, {"ENDTIME", inizio.AddMinutes(30)}, {"FILELOCATION", "a.avi"}, {"EVENT_ID", 3}})

        Assert.Contains(2021, CamereManager.GetYearRecCamere().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("STARTRECYEAR"))))
        Dim mese = CamereManager.GetRecCameraListMin(cam, 2021).Tables(0).Rows.Cast(Of DataRow).Single()
        Assert.Equal(14, mese("STARTRECDAY"))
        Assert.Equal(3, mese("STARTRECMONTH"))
        Dim giorno = CamereManager.GetRecCameraListDay(cam, New Date(2021, 3, 14)).Tables(0).Rows.Cast(Of DataRow).Single()
        Assert.Equal(rec, giorno("RECORDING_ID"))
        Assert.Equal(inizio, giorno("STARTTIME"))
        Assert.Empty(CamereManager.GetRecCameraListDay(cam, New Date(2021, 3, 16)).Tables(0).Rows)
        Assert.Equal(rec, CamereManager.GetFirstRecCameraAfter(cam, inizio, -1).Tables(0).Rows(0)("RECORDING_ID"))
        Assert.Equal("Cortile", CamereManager.GetRecordingEx(rec).Tables(0).Rows(0)("CAMERA_NAME"))
    End Sub

    <Fact>
    Public Sub UtentiPredefinitiCreatiETrovatiDalCodice()
        ' The read that seeded them shows their codes plain too
        Assert.Contains("123456", ServerDiProva.UtentiIniziali.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Codice"))))
        Dim master = UtentiManager.GetUtente("123456").Tables(0).Rows(0)
        Assert.Equal("Master", master("ShortName"))
        Assert.Equal(2, master("n"))
        Assert.Equal("Tecnico", UtentiManager.GetUtente("000000").Tables(0).Rows(0)("ShortName"))
        ' FillSchema gives Codice its declared length (over 100): codes are kept encoded and read plain
        Dim codici = UtentiManager.GetUtentiList().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Codice")))
        Assert.True(UtentiManager.isCodeCrypt)
        Assert.Contains("123456", codici)
    End Sub

    <Fact>
    Public Sub ShowInLogScriveNelLogLocale()
        Dim testo = "Prova " & Guid.NewGuid().ToString()
        Globali.ShowInLog("Prova", testo, "Sistema", "Test")
        Dim righe = New AccessoDatiLoc().LeggiDati("SELECT * FROM Log_Eventi WHERE Descrizione=@d", {New SQLite.SQLiteParameter("@d", testo)}).Tables(0).Rows
        Assert.Equal(1, righe.Count)
        Assert.Equal("Test", righe(0)("Applicazione"))
    End Sub

    <Fact>
    Public Sub IstruzioneErrataDaIlValoreDiFallimento()
        Assert.Equal(-1, CamereManager.InsertIPCameraOnly(New Hashtable From {{"NON_ESISTE", 1}}))
        Assert.IsType(Of SqlException)(New AccessoDati().ExecuteScalar("SELECT NON_ESISTE FROM CAMERA_CONFIGURATION", New IDbDataParameter() {}))
    End Sub
End Class
