Imports System.Drawing
Imports System.Reflection
Imports System.Threading
Imports AnalogCam
Imports AForge.Video.DirectShow
Imports Dalvidor.DB
Imports Dalvidor.SorgenteVideo

<Collection("Analogiche")>
Public Class AnalogCamTests
    ' One capture card for the stand-in, crossbar on: the provider puts one camera on each of its inputs.
    Private Function CamereSuUnaScheda(ByVal provider As AnalogCamProvider, ByVal n As Integer) As List(Of ICameraIP)
        Environment.SetEnvironmentVariable(FilterInfoCollection.DevicesVariable, "Scheda prova")
        AnalogCamProvider.TrovaCamere()
        AnalogCamProvider.AnalogIndex = 0
        AnalogCamProvider.SubAnalogIndex = 0
        Dim tab As New DataTable
        tab.Columns.Add("CAMERA_ID", GetType(Integer))
        tab.Columns.Add("CAMERA_NAME")
        Dim res As New List(Of ICameraIP)
        For i As Integer = 0 To n - 1
            res.Add(provider.CreateVideoSource(New Params(i, String.Empty, tab.Rows.Add(i + 1, "Analogica " & i), enRichiestaVd.unico, Nothing)))
        Next
        Return res
    End Function

    Friend Shared Sub Impostazione(ByVal campo As String, ByVal valore As Object)
        CType(GetType(Imposta).GetField("ds", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), DataSet).Tables(0).Rows(0)(campo) = valore
    End Sub

    ' Reads the camera's latest frame for at least 2 seconds: the centre of every frame must have the
    ' colour of the camera's own input (the stand-in fills each input's frames with its colour), and
    ' frames of the given size must come.
    Private Shared Function SoloIlSuoIngresso(ByVal cam As ICameraIP, ByVal ingresso As Integer, ByVal dimensione As Size) As Boolean
        Dim visto As Boolean = False
        For t As Integer = 1 To 100
            Using img As Bitmap = cam.LeggiImmagine()
                If img IsNot Nothing Then
                    If img.GetPixel(img.Width \ 2, img.Height \ 2).ToArgb <> VideoCaptureDevice.Palette(ingresso).ToArgb Then Return False
                    visto = img.Size = dimensione
                End If
            End Using
            If visto AndAlso t >= 20 Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub CrossbarOgniIngressoAbilitatoHaIPropriFotogrammi()
        Impostazione("crossbar", 1)
        Dim provider As New AnalogCamProvider
        Dim cams = CamereSuUnaScheda(provider, 5)
        Try
            ' Four inputs per card: a fifth camera finds no card left.
            Assert.Null(cams(4))
            cams(2).Comando("StopCamera")
            For Each i In {0, 1, 3}
                Assert.True(SoloIlSuoIngresso(cams(i), i, AnalogCamLiveJ._vSize), "ingresso " & i)
            Next
            Assert.Equal(enCamState.disconnesso, cams(2).camState.stato)
        Finally
            Impostazione("crossbar", 0)
            cams.ForEach(Sub(c) If c IsNot Nothing Then c.Dispose())
        End Try
    End Sub

    <Fact>
    Public Sub FormatoVideoERiavvioDiUnIngressoFermo()
        Impostazione("crossbar", 1)
        Dim provider As New AnalogCamProvider
        Dim cams = CamereSuUnaScheda(provider, 2)
        Dim dimensione As Size = AnalogCamLiveJ._vSize
        Try
            cams(1).Comando("StopCamera")
            ' The web server's video format 1 is the card's second frame size; the card restarts with it.
            cams(0).Comando(1)
            Assert.True(SoloIlSuoIngresso(cams(0), 0, New Size(640, 480)))
            cams(1).Comando("StartCamera")
            Assert.True(SoloIlSuoIngresso(cams(1), 1, New Size(640, 480)))
        Finally
            Impostazione("crossbar", 0)
            AnalogCamLiveJ._vSize = dimensione
            cams.ForEach(Sub(c) If c IsNot Nothing Then c.Dispose())
        End Try
    End Sub
End Class
