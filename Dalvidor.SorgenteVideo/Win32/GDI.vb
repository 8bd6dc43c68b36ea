Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace Win32

''' <summary>
''' Header of a device-independent bitmap (DIB), laid out as the Windows API lays it out.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure BITMAPINFOHEADER
    Public biSize As Integer
    Public biWidth As Integer
    ''' <summary>
    ''' Negative for a top-down DIB (first row in memory is the top one).
    ''' </summary>
    Public biHeight As Integer
    Public biPlanes As Short
    Public biBitCount As Short
    Public biCompression As Integer
    Public biSizeImage As Integer
    Public biXPelsPerMeter As Integer
    Public biYPelsPerMeter As Integer
    Public biClrUsed As Integer
    Public biClrImportant As Integer
End Structure

''' <summary>
''' Describes a DIB. The frames are 24 or 32 bit, so there is no colour table after the header.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure BITMAPINFO
    Public bmiHeader As BITMAPINFOHEADER
End Structure

Public Class GDIcons
    Public Const SRCCOPY As Integer = &HCC0020
    Public Const TRANSPARENT As Integer = 1
    Public Const HORZSIZE As Integer = 4
    Public Const VERTSIZE As Integer = 6
    Public Const HORZRES As Integer = 8
    Public Const VERTRES As Integer = 10
    Public Const BITSPIXEL As Integer = 12
End Class

''' <summary>
''' The GDI calls of the image code, done with System.Drawing (there is no gdi32 here). A device
''' context is the hdc of a Graphics (GetHdc), which Graphics.FromHdc draws into; a memory DC
''' (CreateCompatibleDC) holds the bitmap selected into it, a handle from Bitmap.GetHbitmap; a
''' font handle comes from Font.ToHfont, which under libgdiplus is the GDI+ font itself.
''' </summary>
Public Class GDI

    ' A device context is used by one thread between GetHdc and ReleaseHdc, so its stretch mode,
    ' background mode, text colour and font are kept per thread, for the last hdc used.
    <ThreadStatic()> Private Shared dcCorrente As IntPtr
    <ThreadStatic()> Private Shared modoStretch, modoSfondo, coloreTesto As Integer
    <ThreadStatic()> Private Shared fontCorrente As IntPtr

    Private Shared ultimoDC As Integer = 0
    Private Shared memDC As New Dictionary(Of IntPtr, IntPtr)
    Private Shared bitmaps As New HashSet(Of IntPtr)
    Private Shared fonts As New Dictionary(Of IntPtr, Font)
    ''' <summary>Held while text or a font is made: libgdiplus's text does not bear several threads at once.</summary>
    Public Shared ReadOnly Testo As New Object

    <DllImport("gdiplus")> Private Shared Function GdipDisposeImage(ByVal image As IntPtr) As Integer
    End Function
    <DllImport("gdiplus")> Private Shared Function GdipGetFamily(ByVal font As IntPtr, ByRef family As IntPtr) As Integer
    End Function
    <DllImport("gdiplus", CharSet:=CharSet.Unicode)> Private Shared Function GdipGetFamilyName(ByVal family As IntPtr, ByVal name As Text.StringBuilder, ByVal language As Integer) As Integer
    End Function
    <DllImport("gdiplus")> Private Shared Function GdipDeleteFontFamily(ByVal family As IntPtr) As Integer
    End Function
    <DllImport("gdiplus")> Private Shared Function GdipGetFontSize(ByVal font As IntPtr, ByRef size As Single) As Integer
    End Function
    <DllImport("gdiplus")> Private Shared Function GdipGetFontStyle(ByVal font As IntPtr, ByRef style As Integer) As Integer
    End Function
    <DllImport("gdiplus")> Private Shared Function GdipGetFontUnit(ByVal font As IntPtr, ByRef unit As Integer) As Integer
    End Function

    Private Shared Sub Usa(ByVal hdc As IntPtr)
        If hdc <> dcCorrente Then
            dcCorrente = hdc
            modoStretch = 0
            modoSfondo = 0
            coloreTesto = 0
            fontCorrente = IntPtr.Zero
        End If
    End Sub

    ''' <summary>
    ''' Graphics on the hdc, sampling as the stretch mode asks: 4 (HALFTONE) blends, the others
    ''' (3 is COLORONCOLOR) take the nearest pixel.
    ''' </summary>
    Private Shared Function Disegna(ByVal hdc As IntPtr) As Graphics
        Usa(hdc)
        Dim g As Graphics = Graphics.FromHdc(hdc)
        If modoStretch = 4 Then
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBilinear
        Else
            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        End If
        Return g
    End Function

    ''' <summary>
    ''' Draws the src part of img over dest. libgdiplus ignores the sampling mode when it draws part
    ''' of an image, so the part is cut out first.
    ''' </summary>
    Friend Shared Sub Copia(ByVal g As Graphics, ByVal img As Bitmap, ByVal dest As Rectangle, ByVal src As Rectangle)
        If src = New Rectangle(Point.Empty, img.Size) Then
            g.DrawImage(img, dest)
        Else
            Using parte As Bitmap = img.Clone(src, img.PixelFormat)
                g.DrawImage(parte, dest)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A copy of the DIB at bits as a Bitmap; rows are padded to 4 bytes as in every DIB.
    ''' </summary>
    Friend Shared Function Dib(ByVal bits As IntPtr, ByVal bmi As BITMAPINFO) As Bitmap
        With bmi.bmiHeader
            Dim h As Integer = Math.Abs(.biHeight)
            Dim stride As Integer = ((.biWidth * .biBitCount + 31) \ 32) * 4
            Dim formato As PixelFormat = If(.biBitCount = 32, PixelFormat.Format32bppRgb, PixelFormat.Format24bppRgb)
            Dim bmp As New Bitmap(.biWidth, h, formato)
            Dim dati As BitmapData = bmp.LockBits(New Rectangle(0, 0, .biWidth, h), ImageLockMode.WriteOnly, formato)
            Dim riga(.biWidth * .biBitCount \ 8 - 1) As Byte
            For y As Integer = 0 To h - 1
                ' In a bottom-up DIB the top row is the last one in memory.
                Marshal.Copy(IntPtr.Add(bits, If(.biHeight < 0, y, h - 1 - y) * stride), riga, 0, riga.Length)
                Marshal.Copy(riga, 0, IntPtr.Add(dati.Scan0, y * dati.Stride), riga.Length)
            Next
            bmp.UnlockBits(dati)
            Return bmp
        End With
    End Function

    Public Shared Function SetStretchBltMode(ByVal hdc As IntPtr, ByVal mode As Integer) As Integer
        Usa(hdc)
        SetStretchBltMode = modoStretch
        modoStretch = mode
    End Function

    Public Shared Function SetBkMode(ByVal hdc As IntPtr, ByVal mode As Integer) As Integer
        Usa(hdc)
        SetBkMode = modoSfondo
        modoSfondo = mode
    End Function

    ''' <summary>
    ''' color is a COLORREF, 0x00BBGGRR.
    ''' </summary>
    Public Shared Function SetTextColor(ByVal hdc As IntPtr, ByVal color As Integer) As Integer
        Usa(hdc)
        SetTextColor = coloreTesto
        coloreTesto = color
    End Function

    Public Shared Function StretchDIBits(ByVal hdc As IntPtr, ByVal xDest As Integer, ByVal yDest As Integer, ByVal wDest As Integer, ByVal hDest As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal wSrc As Integer, ByVal hSrc As Integer, ByVal bits As IntPtr, ByVal bmi As BITMAPINFO, ByVal usage As Integer, ByVal rop As Integer) As Integer
        Using frame As Bitmap = Dib(bits, bmi), g As Graphics = Disegna(hdc)
            ' A bottom-up DIB counts source rows from the bottom.
            If bmi.bmiHeader.biHeight > 0 Then ySrc = frame.Height - ySrc - hSrc
            Copia(g, frame, New Rectangle(xDest, yDest, wDest, hDest), New Rectangle(xSrc, ySrc, wSrc, hSrc))
        End Using
        Return hSrc
    End Function

    Public Shared Function StretchBlt(ByVal hdcDest As IntPtr, ByVal xDest As Integer, ByVal yDest As Integer, ByVal wDest As Integer, ByVal hDest As Integer, ByVal hdcSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal wSrc As Integer, ByVal hSrc As Integer, ByVal rop As Integer) As Boolean
        Dim hbmp As IntPtr
        SyncLock memDC
            hbmp = memDC(hdcSrc)
        End SyncLock
        Using src As Bitmap = Image.FromHbitmap(hbmp), g As Graphics = Disegna(hdcDest)
            Copia(g, src, New Rectangle(xDest, yDest, wDest, hDest), New Rectangle(xSrc, ySrc, wSrc, hSrc))
        End Using
        Return True
    End Function

    Public Shared Function CreateCompatibleDC(ByVal hdc As IntPtr) As IntPtr
        Dim h As New IntPtr(Threading.Interlocked.Increment(ultimoDC))
        SyncLock memDC
            memDC(h) = IntPtr.Zero
        End SyncLock
        Return h
    End Function

    Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
        SyncLock memDC
            Return memDC.Remove(hdc)
        End SyncLock
    End Function

    ''' <summary>
    ''' Into a memory DC goes a bitmap, into a device DC a font (none for a zero handle, as a new DC had).
    ''' Returns the object it replaces.
    ''' </summary>
    Public Shared Function SelectObject(ByVal hdc As IntPtr, ByVal h As IntPtr) As IntPtr
        SyncLock memDC
            If memDC.ContainsKey(hdc) Then
                SelectObject = memDC(hdc)
                memDC(hdc) = h
                If h <> IntPtr.Zero Then bitmaps.Add(h)
                Return SelectObject
            End If
        End SyncLock
        SyncLock Testo
            If h <> IntPtr.Zero AndAlso Not fonts.ContainsKey(h) Then
                Dim famiglia As IntPtr, dimensione As Single, stile, unita As Integer
                Dim nome As New Text.StringBuilder(32)
                GdipGetFamily(h, famiglia)
                GdipGetFamilyName(famiglia, nome, 0)
                GdipDeleteFontFamily(famiglia)
                GdipGetFontSize(h, dimensione)
                GdipGetFontStyle(h, stile)
                GdipGetFontUnit(h, unita)
                fonts(h) = New Font(nome.ToString, dimensione, CType(stile, FontStyle), CType(unita, GraphicsUnit))
            End If
        End SyncLock
        Usa(hdc)
        SelectObject = fontCorrente
        fontCorrente = h
    End Function

    ''' <summary>
    ''' Frees a bitmap from GetHbitmap that was selected into a memory DC, or the copy of a font
    ''' made by SelectObject (the Font itself is freed by its owner).
    ''' </summary>
    Public Shared Function DeleteObject(ByVal h As IntPtr) As Boolean
        SyncLock Testo
            If fonts.ContainsKey(h) Then
                fonts(h).Dispose()
                Return fonts.Remove(h)
            End If
        End SyncLock
        SyncLock memDC
            If bitmaps.Remove(h) Then Return GdipDisposeImage(h) = 0
        End SyncLock
        Return False
    End Function

    ''' <summary>
    ''' Draws text with its top-left corner at (x, y), in the text colour, without background.
    ''' </summary>
    Public Shared Function TextOut(ByVal hdc As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal s As String, ByVal n As Integer) As Boolean
        Dim f As Font = Nothing
        Usa(hdc)
        SyncLock Testo
            fonts.TryGetValue(fontCorrente, f)
            Using g As Graphics = Graphics.FromHdc(hdc), pennello As New SolidBrush(ColorTranslator.FromWin32(coloreTesto))
                g.DrawString(s.Substring(0, n), f, pennello, x, y, StringFormat.GenericTypographic)
            End Using
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' The screen's depth and size, in pixels and, at 96 dpi, in millimetres.
    ''' </summary>
    Public Shared Function GetDeviceCaps(ByVal hdc As IntPtr, ByVal index As Integer) As Integer
        Dim schermo As Rectangle = Screen.PrimaryScreen.Bounds
        Select Case index
            Case GDIcons.BITSPIXEL : Return Screen.PrimaryScreen.BitsPerPixel
            Case GDIcons.HORZRES : Return schermo.Width
            Case GDIcons.VERTRES : Return schermo.Height
            Case GDIcons.HORZSIZE : Return CInt(schermo.Width * 25.4 / 96)
            Case GDIcons.VERTSIZE : Return CInt(schermo.Height * 25.4 / 96)
        End Select
        Return 0
    End Function

    Public Shared Function BuildStruct(ByVal buff() As Byte, ByVal tipo As Type) As Object
        Dim h As GCHandle = GCHandle.Alloc(buff, GCHandleType.Pinned)
        Try
            Return Marshal.PtrToStructure(h.AddrOfPinnedObject(), tipo)
        Finally
            h.Free()
        End Try
    End Function

    ''' <summary>
    ''' Address of the array's first element. The array must stay referenced while the address is
    ''' used; frame buffers sit in the large-object heap, which is not compacted, so they do not move.
    ''' </summary>
    Public Shared Function VarPtr(ByVal arr() As Byte) As IntPtr
        Dim h As GCHandle = GCHandle.Alloc(arr, GCHandleType.Pinned)
        VarPtr = h.AddrOfPinnedObject()
        h.Free()
    End Function

End Class

End Namespace
