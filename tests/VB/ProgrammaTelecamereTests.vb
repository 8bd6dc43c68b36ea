Imports System.Drawing
Imports AForge.Video.DirectShow
Imports Camere
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

''' <summary>The capture cards of the stand-in are a process-wide variable: their tests run one at a time.</summary>
<CollectionDefinition("Analogiche")>
Public Class AnalogicheCollection
End Class

''' <summary>
''' The program's start in server mode (IpCameraInit, Accesso -1) in its own application domain, on its
''' own database: the rows it inserts for the capture devices are the only changes there.
''' </summary>
Public Class AvvioConAnalogiche
    Inherits MarshalByRefObject
    Private init As IpCameraInit

    Public Function Avvia(ByVal crossbar As Integer) As String()
        ServerDiProva.Avvia("AnalogicheProva.db")
        AnalogCamTests.Impostazione("crossbar", crossbar)
        CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Esistente"}, {"PRODUCT_ID", "Analog"}, {"TipoConnessione", 1}})
        CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Rete"}, {"PRODUCT_ID", "rtsp"}, {"TipoConnessione", 1}})
        init = New IpCameraInit(AppDomain.CurrentDomain.BaseDirectory, -1)
        Dim limite = Now.AddSeconds(30)
        While IpCameraInit.bInInitCam AndAlso Now < limite
            Threading.Thread.Sleep(100)
        End While
        Return Righe()
    End Function

    ''' <summary>The scan again, with the same devices.</summary>
    Public Function Riscansione() As String()
        init.GetCamereIP()
        Return Righe()
    End Function

    Private Shared Function Righe() As String()
        Return CamereManager.GetIPCamereFromNVRdb().Tables(0).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("CAMERA_NAME"), r("MAC"), r("PRODUCT_ID"))).ToArray()
    End Function
End Class

<Collection("Analogiche")>
Public Class ProgrammaTelecamereTests
    Public Sub New()
        ' started first, so that its own scan of the capture cards is over
        ProgrammaDiProva.Avvia()
    End Sub

    <Fact>
    Public Sub AllAvvioLeSchedeTrovateDiventanoRighe()
        Dim prima = Environment.GetEnvironmentVariable(FilterInfoCollection.DevicesVariable)
        Environment.SetEnvironmentVariable(FilterInfoCollection.DevicesVariable, "Scheda A;Acquisizione video USB")
        Try
            Dim schede As New FilterInfoCollection(FilterCategory.VideoInputDevice)
            Dim a = "|" & schede(0).MonikerString & "|Analog", b = "|" & schede(1).MonikerString & "|Analog"
            Dim dominio = AppDomain.CreateDomain("Analogiche", Nothing, AppDomain.CurrentDomain.SetupInformation)
            Dim avvio = CType(dominio.CreateInstanceAndUnwrap(GetType(AvvioConAnalogiche).Assembly.FullName, GetType(AvvioConAnalogiche).FullName), AvvioConAnalogiche)
            ' crossbar 1: four slots a card; the analog row already there takes the first, a name is cut to
            ' 13 characters before its suffix (card + input * 10), the MAC is the card's Version
            Dim attese = {"Esistente||Analog", "Rete||rtsp",
                "Scheda A11" & a, "Scheda A21" & a, "Scheda A31" & a,
                "Acquisizione 2" & b, "Acquisizione 12" & b, "Acquisizione 22" & b, "Acquisizione 32" & b}
            Assert.Equal(attese, avvio.Avvia(1))
            Assert.Equal(attese, avvio.Riscansione())
        Finally
            Environment.SetEnvironmentVariable(FilterInfoCollection.DevicesVariable, prima)
        End Try
    End Sub

    <Fact>
    Public Sub PresetEMovimentiDalWebServerArrivanoAllaTelecamera()
        Dim id = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Cancello"}, {"PRODUCT_ID", "acm4200"}, {"SERVER_IP", "127.0.0.1"}, {"HTTP_PORT", 80}, {"CHANNEL_NO", 1}, {"TipoConnessione", 1}})
        Testo("?insertCam=1&camid=" & id)
        Dim cam = CType(IpCameraInit.IPCamere(id), ICameraIP)
        Dim limite = Now.AddSeconds(10)
        While cam.camState.stato <> enCamState.play AndAlso Now < limite
            Threading.Thread.Sleep(100)
        End While
        Dim centro = Function()
                         Using img = cam.LeggiImmagine(New Size(352, 288))
                             Return img.GetPixel(176, 144)
                         End Using
                     End Function
        Dim partenza = centro()
        Testo("?presetset=1&camid=" & id & "&pnome=Cancello")
        Assert.Contains("PTZ_PRESET_GET='1,Cancello'", Testo("?cnd=4&info=presetlist&camid=" & id))
        Testo("?presetset=2&camid=" & id & "&pnome=" & Uri.EscapeDataString("Porta & uscita"))
        Assert.Contains("PTZ_PRESET_GET='2,Porta & uscita'", Testo("?cnd=4&info=presetlist&camid=" & id))
        Testo("?moveptz=" & iPTZ.PTZ_MOVE_OPERATION.RIGHT & "&camid=" & id)
        Threading.Thread.Sleep(1000)
        Testo("?moveptz=" & iPTZ.PTZ_MOVE_OPERATION.STOP & "&camid=" & id)
        Threading.Thread.Sleep(300)
        Assert.NotEqual(partenza, centro())
        Testo("?presetgo=1&camid=" & id)
        Threading.Thread.Sleep(300)
        Assert.Equal(partenza, centro())
        CamereManager.DeleteIPCamera(New Hashtable From {{"CAMERA_ID", id}})
        Testo("?deleteCam=1&camid=" & id)
    End Sub
End Class
