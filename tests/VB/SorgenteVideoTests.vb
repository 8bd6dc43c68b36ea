Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Messaging
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.SorgenteVideo.Win32

''' <summary>
''' Covers loading providers from a folder, the camera list's keys and positions, and the GDI
''' resizing of live and playback frames with a caption.
''' </summary>
Public Class SorgenteVideoTests

    Private Shared Function CartellaNuova() As String
        ' The "N" format gives 32 hex digits with no hyphens, so each call gets a folder no other
        ' run shares.
        Dim d As String = Path.Combine(Path.GetTempPath(), "sv" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub LoadTrovaIlProviderNellaCartella()
        ' A provider compiled into its own folder, beside a file that is not an assembly.
        Dim cartella As String = CartellaNuova()
        ' Load must pass over this file, and the count of 1 proves that it does.
        File.WriteAllText(Path.Combine(cartella, "rotto.dll"), "non un assembly")
        Dim sorgente As String = "namespace Prova { public class ProvaProvider : Dalvidor.SorgenteVideo.IVideoProvider {" &
            "public string Name { get { return ""Prova""; } } public string Description { get { return """"; } }" &
            "public Dalvidor.SorgenteVideo.ICameraIP CreateVideoSource(Dalvidor.SorgenteVideo.Params p) { return null; }" &
            "public Dalvidor.SorgenteVideo.IPlayback CreateVideoSource(Dalvidor.SorgenteVideo.ParamsPB p) { return null; }" &
            "public System.Windows.Forms.Control GetPnlSett(System.Collections.Hashtable d, System.Data.DataRow r) { return null; }" &
            "public System.Windows.Forms.Control GetPnlPTZ(System.Collections.Hashtable d, System.Data.DataRow r) { return null; }" &
            "public System.Collections.ArrayList FoundCameras() { return null; } } }"
        ' The output goes into the folder, and the reference is the loaded assembly's path, so the
        ' compiled class implements the very IVideoProvider type that Load looks for.
        Dim opzioni As New CodeDom.Compiler.CompilerParameters({"System.dll", "System.Data.dll", "System.Xml.dll", "System.Windows.Forms.dll", GetType(IVideoProvider).Assembly.Location}, Path.Combine(cartella, "Prova.dll"))
        Dim esito = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(opzioni, sorgente)
        Assert.False(esito.Errors.HasErrors)

        Dim providers As New VideoProviderCollection
        providers.Load(cartella)
        Assert.Equal(1, providers.Count)
        ' The lookup takes the full type name. The value of the Name property, "Prova", finds
        ' nothing.
        Assert.Equal("Prova", providers.GetProviderByName("Prova.ProvaProvider").Name)
        Assert.Null(providers.GetProviderByName("Prova"))
    End Sub

    ''' <summary>
    ''' A camera that answers only Altro, a marker whose tag SortedListEx keeps at its position.
    ''' </summary>
    Private Class CameraFinta
        Inherits Runtime.Remoting.Proxies.RealProxy
        Public Class Segno
            Public tag As Object
        End Class
        Public ReadOnly Altro As New Segno
        Public Sub New()
            ' The proxy is built for ICameraIP, so its transparent proxy can be stored in the list
            ' as a camera.
            MyBase.New(GetType(ICameraIP))
        End Sub
        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim chiamata = CType(msg, IMethodCallMessage)
            ' Every call returns Nothing, with no out arguments, except the Altro getter, which
            ' returns the marker.
            Return New ReturnMessage(If(chiamata.MethodName = "get_Altro", Altro, Nothing), Nothing, 0, chiamata.LogicalCallContext, chiamata)
        End Function
    End Class

    <Fact>
    Public Sub SortedListExPosizioniEChiaviDopoRemove()
        ' Filled as IpCameraInit fills IPCamere: camera by CAMERA_ID, position by arrival.
        Dim lista As New SortedListEx
        Dim finte As New Dictionary(Of Integer, CameraFinta)
        For Each id As Integer In {3, 5, 8, 12}
            finte(id) = New CameraFinta
            lista(id) = finte(id).GetTransparentProxy()
        Next
        ' Before this removal the positions are 3→0, 5→1, 8→2 and 12→3. After it they close up to
        ' 3→0, 8→1 and 12→2.
        lista.Remove(5)

        Assert.Equal(3, lista.Count)
        Assert.Null(lista(5))
        Assert.Same(lista(3), lista.Cam(0))
        Assert.Same(lista(8), lista.Cam(1))
        Assert.Same(lista(12), lista.Cam(2))
        ' The tags show the new positions: 8 moved from 2 to 1, and 12 from 3 to 2.
        Assert.Equal(1, finte(8).Altro.tag)
        Assert.Equal(2, finte(12).Altro.tag)

        ' A camera added after the removal takes the next free position.
        lista(20) = New CameraFinta().GetTransparentProxy()
        ' With three cameras left, the next position is 3.
        Assert.Same(lista(20), lista.Cam(3))
    End Sub

    ''' <summary>
    ''' The caption at the bottom left: white letters outlined in black over the frame.
    ''' </summary>
    Friend Shared Sub VerificaDidascalia(ByVal bmp As Bitmap)
        Dim bianchi, neri As Integer
        ' Scans the bottom 25 rows across columns 0 to 60. It counts near-white pixels (all
        ' channels above 220) and near-black ones (all below 40), and each count must exceed 20.
        For y As Integer = bmp.Height - 25 To bmp.Height - 1
            For x As Integer = 0 To 60
                Dim c As Color = bmp.GetPixel(x, y)
                If c.R > 220 AndAlso c.G > 220 AndAlso c.B > 220 Then bianchi += 1
                If c.R < 40 AndAlso c.G < 40 AndAlso c.B < 40 Then neri += 1
            Next
        Next
        Assert.True(bianchi > 20, "bianchi " & bianchi)
        Assert.True(neri > 20, "neri " & neri)
    End Sub

    <Fact>
    Public Sub ResizeImageGDIScalaIlFotogrammaConDidascalia()
        ' A live frame: left half red, right half blue.
        Using src As New Bitmap(40, 30)
            Using g As Graphics = Graphics.FromImage(src)
                g.Clear(Color.Blue)
                g.FillRectangle(Brushes.Red, 0, 0, 20, 30)
            End Using
            ' 40×30 to 320×240 scales both axes by 8, so source columns 0–19, which are red,
            ' become 0–159. That places the red-blue edge between x 159 and x 160.
            Using bmp As Bitmap = Utility.ResizeImageGDI(src, 320, 240, "CAM 1", Nothing, Nothing)
                Assert.Equal(New Size(320, 240), bmp.Size)
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(0, 0).ToArgb)
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(159, 60).ToArgb)
                Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(160, 60).ToArgb)
                ' At y 200 and x 100 the pixel lies outside the scanned caption area, so it keeps
                ' the frame's colour.
                Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(100, 200).ToArgb)
                VerificaDidascalia(bmp)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ResizeImageGDIScalaIlFotogrammaDiPlayback()
        ' A decoded playback frame as PlaybackCTL hands it on: top-down BGR24 bytes, top half green.
        Dim w As Integer = 32, h As Integer = 24
        ' 32×24×3 = 2304 bytes. Stepping by 3, index i is each pixel's blue byte. The first 1152
        ' bytes, which are 12 rows of 96 bytes, get green (i+1) and the rest get blue.
        Dim pixel(w * h * 3 - 1) As Byte
        For i As Integer = 0 To pixel.Length - 1 Step 3
            If i < pixel.Length \ 2 Then pixel(i + 1) = 255 Else pixel(i) = 255
        Next
        Dim dib As New BITMAPINFO
        Utility.mf_PrepareDibBuffer(dib, w, h)
        ' The header's image size is set to the length of the buffer.
        dib.bmiHeader.biSizeImage = pixel.Length
        ' The buffer is pinned so its address stays fixed while ResizeImageGDI reads it, and it is
        ' freed in Finally.
        Dim fissato As GCHandle = GCHandle.Alloc(pixel, GCHandleType.Pinned)
        Try
            ' 32×24 to 160×120 scales by 5, so output row 59 comes from source row 11 (green) and
            ' row 60 from row 12 (blue). Green on top shows the rows are read top-down.
            Using bmp As Bitmap = Utility.ResizeImageGDI(fissato.AddrOfPinnedObject, New Size(w, h), New Size(160, 120), "Play 01/01/2020", Nothing, Nothing, dib)
                Assert.Equal(Color.Lime.ToArgb, bmp.GetPixel(0, 59).ToArgb)
                Assert.Equal(Color.Blue.ToArgb, bmp.GetPixel(159, 60).ToArgb)
                VerificaDidascalia(bmp)
            End Using
        Finally
            fissato.Free()
        End Try
    End Sub
End Class
