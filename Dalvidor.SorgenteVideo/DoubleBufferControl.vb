Imports Dalvidor.SorgenteVideo.Win32

''' <summary>
''' Shows a video frame without flicker: the DIB bits at hBMP, described by dib, stretched to the
''' control (or at OrgSize when ShowOrigSize is set, or only the Zoom rectangle when zoom is
''' enabled), with Text at the bottom, TopText at the top and the state icon BMPadd1.
''' </summary>
Public Class DoubleBufferControl
    Inherits Control

    Public hBMP As IntPtr = IntPtr.Zero
    Public dib As BITMAPINFO
    Public OrgSize As Size
    Public TopText As String = String.Empty
    Public BMPadd1 As Bitmap
    Public ShowOrigSize As Boolean = False
    Public Zoom As SVGlobali.ZoomStr

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        BackColor = Color.Black
        ForeColor = Color.White
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        If hBMP <> IntPtr.Zero AndAlso dib.bmiHeader.biSizeImage > 0 Then
            Using frame As Bitmap = GDI.Dib(hBMP, dib)
                ' Zoom.high asks for a smooth picture (a paused frame); live frames take the nearest pixel.
                g.InterpolationMode = If(Zoom.high, Drawing2D.InterpolationMode.HighQualityBicubic, Drawing2D.InterpolationMode.NearestNeighbor)
                Dim sorgente As Rectangle = If(Zoom.Enabled, Zoom.Rettangolo, New Rectangle(Point.Empty, frame.Size))
                GDI.Copia(g, frame, If(ShowOrigSize, New Rectangle(Point.Empty, OrgSize), ClientRectangle), sorgente)
            End Using
        End If
        Using fnt As New Font("Arial", 11, FontStyle.Bold, GraphicsUnit.Pixel)
            Scrivi(g, Text, fnt, 2, Height - fnt.Height - 4)
            Scrivi(g, TopText, fnt, 42, 2)
        End Using
        If BMPadd1 IsNot Nothing Then g.DrawImageUnscaled(BMPadd1, 5, 5)
    End Sub

    ''' <summary>
    ''' Text in ForeColor with a black outline, as on the recorded frames.
    ''' </summary>
    Private Sub Scrivi(ByVal g As Graphics, ByVal testo As String, ByVal fnt As Font, ByVal x As Integer, ByVal y As Integer)
        If String.IsNullOrEmpty(testo) Then Return
        For Each p As Point In New Point() {New Point(x - 1, y), New Point(x + 1, y), New Point(x, y - 1), New Point(x, y + 1)}
            g.DrawString(testo, fnt, Brushes.Black, p)
        Next
        Using pennello As New SolidBrush(ForeColor)
            g.DrawString(testo, fnt, pennello, x, y)
        End Using
    End Sub

End Class
