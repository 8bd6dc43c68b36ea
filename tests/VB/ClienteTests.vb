Imports System.Drawing
Imports Camere
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

''' <summary>
''' A client as its start would make it, in its own application domain (its own IpCameraInit and
''' Globali): ServerData a Server_Configuration row with the web address of the program of
''' ProgrammaDiProva, the channel, a user who may see that program's Demo camera only, and
''' IpCameraInit in client mode (Accesso 0).
''' </summary>
Public Class Cliente
    Inherits MarshalByRefObject
    Private init As IpCameraInit

    Public Sub Avvia(ByVal cs As String, ByVal porta As Integer, ByVal codice As String)
        AccessoDati.cs = cs
        Dim id = ServerManager.InsertServer(New Hashtable From {{"Nome", "Server"}, {"SERVER_IP", "127.0.0.1"}, {"HTTP_PORT", porta}})
        Dalvidor.DB.Globali.ServerData = ServerManager.GetServer(id).Tables(0).Rows(0)
        Dalvidor.DB.Globali.AccDatiHTTP = New AccessoDatiHTTP With {.Utente = Dalvidor.DB.Globali.Utente}
        Dalvidor.DB.Globali.AutenticaUtenteP(codice)
        init = New IpCameraInit(AppDomain.CurrentDomain.BaseDirectory, 0)
        Dim limite = Now.AddSeconds(30)
        While IpCameraInit.bInInitCam AndAlso Now < limite
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Public Sub Ferma()
        init.Dispose()
    End Sub

    Public Function Telecamere() As Integer()
        Return IpCameraInit.IPCamere.Keys.Cast(Of Object).Select(Function(k) CInt(k)).ToArray()
    End Function

    ''' <summary>The camera's state and picture (PNG) once it has one from the server.</summary>
    Public Function Immagine(ByVal camid As Integer, ByRef stato As enCamState) As Byte()
        Dim cam = CType(IpCameraInit.IPCamere(camid), ICameraIP)
        Dim limite = Now.AddSeconds(20)
        While cam.camState.stato <> enCamState.playS AndAlso Now < limite
            Threading.Thread.Sleep(100)
        End While
        stato = cam.camState.stato
        Using img = cam.LeggiImmagine(New Size(400, 300)), ms As New MemoryStream
            img.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function
End Class

Public Class ClienteDiProva
    Implements IDisposable
    Public ReadOnly Cliente As Cliente
    Public ReadOnly Vietata As Integer

    Public Sub New()
        ProgrammaDiProva.Avvia()
        Vietata = CamereManager.InsertIPCameraOnly(New Hashtable From {{"CAMERA_NAME", "Vietata"}, {"PRODUCT_ID", "Demo"}, {"TipoConnessione", 1}})
        UtentiManager.GetUtentiList() ' the default users come first: with another user enabled none would be made
        UtentiManager.InsertUtente(New Hashtable From {{"ShortName", "cliente"}, {"LongName", "Cliente"}, {"Codice", "246810"}, {"n", 4}, {"Telecamere", 0}, {"TelecamereID", ProgrammaDiProva.Demo & ";"}, {"abilitato", True}})
        Dim dominio = AppDomain.CreateDomain("Cliente", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Cliente = CType(dominio.CreateInstanceAndUnwrap(GetType(Cliente).Assembly.FullName, GetType(Cliente).FullName), Cliente)
        Cliente.Avvia(AccessoDati.cs, New Uri(ProgrammaDiProva.Url).Port, "246810")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cliente.Ferma()
    End Sub
End Class

Public Class ClienteTests
    Implements IClassFixture(Of ClienteDiProva)
    Private ReadOnly prova As ClienteDiProva

    Public Sub New(ByVal prova As ClienteDiProva)
        Me.prova = prova
    End Sub

    <Fact>
    Public Sub IlClienteMostraIFotogrammiDelServer()
        Dim stato As enCamState
        Using img As New Bitmap(New MemoryStream(prova.Cliente.Immagine(ProgrammaDiProva.Demo, stato)))
            Assert.Equal(enCamState.playS, stato)
            Assert.Equal(New Size(400, 300), img.Size)
            ' the Demo camera's drawn frame, not the blue error picture
            Dim p = img.GetPixel(2, 2)
            Assert.True(p.G > 20 AndAlso p.B < 200)
        End Using
    End Sub

    <Fact>
    Public Sub UnUtenteSenzaDirittiNonHaLaTelecamera()
        Assert.Contains(ProgrammaDiProva.Demo, prova.Cliente.Telecamere())
        Assert.DoesNotContain(prova.Vietata, prova.Cliente.Telecamere())
    End Sub
End Class
