Imports System.Drawing
Imports System.Windows.Forms
Imports Dalvidor.SorgenteVideo
Imports Dalvidor.SorgenteVideo.IxneBex.GraphicsDX

''' <summary>
''' Checks a DirectX texture filled with a single colour and a caption control drawn over its parent
''' window.
''' </summary>
Public Class GraficaTests

    <Fact>
    Public Sub CreateColoredTextureRiempieOgniPixel()
        ' The texture is filled through a lock and must keep the colour once unlocked.
        Dim dx As New DeviceDX(IntPtr.Zero)
        ' A 5×3 texture filled with the ARGB value &HFFFF0000.
        Dim tex = TextureUtility.CreateColoredTexture(dx.device, 5, 3, &HFFFF0000)
        ' The rectangle covers the whole texture, so the 2-D array holds 5 × 3 = 15 pixels.
        Dim pixel As Integer(,) = TextureUtility.LockPixel(Of Integer)(tex, New Rectangle(0, 0, 5, 3))
        TextureUtility.Unlock(tex)
        Assert.Equal(15, pixel.Length)
        For Each p As Integer In pixel
            Assert.Equal(&HFFFF0000, p)
        Next
    End Sub

    <Fact>
    Public Sub TransparentDBControlScriveSopraIlParent()
        ' A caption over a red window: the red shows through around the outlined white text.
        Using f As New Form With {.BackColor = Color.Red}
            ' The bitmap below takes the control's size of 100×40, so it holds 4000 pixels.
            Dim c As New TransparentDBControl With {.Text = "CAM 1", .Bounds = New Rectangle(10, 10, 100, 40)}
            f.Controls.Add(c)
            Using bmp As New Bitmap(c.Width, c.Height)
                c.DrawToBitmap(bmp, New Rectangle(Point.Empty, bmp.Size))
                Dim rossi, bianchi As Integer
                For y As Integer = 0 To bmp.Height - 1
                    For x As Integer = 0 To bmp.Width - 1
                        Dim p As Color = bmp.GetPixel(x, y)
                        If p.ToArgb = Color.Red.ToArgb Then rossi += 1
                        ' Any pixel with all three channels above 220 counts as white, so
                        ' near-white edge pixels of the outlined text count too.
                        If p.R > 220 AndAlso p.G > 220 AndAlso p.B > 220 Then bianchi += 1
                    Next
                Next
                ' More than 2000 of the 4000 pixels must be exactly the form's red, which shows
                ' that the parent shows through around the text.
                Assert.True(rossi > bmp.Width * bmp.Height \ 2, "rossi " & rossi)
                Assert.True(bianchi > 10, "bianchi " & bianchi)
            End Using
        End Using
    End Sub
End Class
