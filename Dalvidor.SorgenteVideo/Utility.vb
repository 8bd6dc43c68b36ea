' Shared helpers for a video source. They scale raw DIB frames or bitmaps onto new 32-bit bitmaps
' with Win32 GDI, stamp outlined caption text and a status label or icon on them, and build error
' placeholder images. The camera-state helpers return either a strTesto label or an icon bitmap.
' That object is passed as topLinfo to ResizeImageGDI or DrawImageGDI, which tell the two apart by
' type. CPU load is sampled lazily: the first read of GetCPUload starts a one-second timer that
' refreshes a cached value from a performance counter opened in the shared constructor.
Imports System.Drawing.Imaging
Imports Dalvidor.SorgenteVideo.Win32

Public Class Utility

    ''' <summary>
    ''' Created in the shared constructor and stays Nothing if that fails, in which case every timer
    ''' tick reports a load of 0.
    ''' </summary>
    Protected Shared m_PerformanceCounter As PerformanceCounter

    ''' <summary>
    ''' Both settings are read once, when the class is first used. A missing key reads as Nothing,
    ''' which CInt turns into 0, while a non-numeric value makes CInt throw and the type fails to
    ''' initialise.
    ''' </summary>
    Public Shared JpgCompression As Integer = CInt(Configuration.ConfigurationManager.AppSettings("MaxJpgCompression"))
    Public Shared MinJpgCompression As Integer = CInt(Configuration.ConfigurationManager.AppSettings("MinJpgCompression"))


    ''' <summary>
    ''' -1 means sampling has not started. GetCPUload replaces it with 0 and starts the timer, and
    ''' after that only the timer handler writes it.
    ''' </summary>
    Shared _CpuLoad As Integer = -1

    ''' <summary>
    ''' Nothing when no installed encoder reports the JPEG format GUID.
    ''' </summary>
    Public Shared JpegCodecInfo As System.Drawing.Imaging.ImageCodecInfo = GetCodecInfo(System.Drawing.Imaging.ImageFormat.Jpeg)

    ''' <summary>
    ''' Linear scan of the installed GDI+ encoders, comparing each FormatID with the format's Guid;
    ''' the first match wins, and Nothing is returned when none matches.
    ''' </summary>
    Private Shared Function GetCodecInfo(ByVal imgfmt As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo

        Dim ici As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders
        Dim i As Integer
        For i = 0 To ici.Length - 1
            If ici(i).FormatID = imgfmt.Guid Then
                Return ici(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Keyed by width only, so a request for 320x200 after one for 320x240 gets back the cached
    ''' 320x240 bitmap.
    ''' </summary>
    Private Shared bmpBlack As New Collections.Hashtable

    ''' <summary>
    ''' Hands out a shared cached instance rather than a new bitmap, so callers asking for the same
    ''' width receive the same object; an entry found disposed is rebuilt in place.
    ''' </summary>
    Public Shared Function GetBmpBlack(ByVal size As Size) As Bitmap
        Try
            ' On .NET Framework a disposed Bitmap reports PixelFormat.Undefined, which is how an
            ' entry disposed by some caller is detected and replaced.
            If bmpBlack(size.Width) Is Nothing OrElse CType(bmpBlack(size.Width), System.Drawing.Bitmap).PixelFormat = System.Drawing.Imaging.PixelFormat.Undefined Then
                bmpBlack(size.Width) = New Drawing.Bitmap(size.Width, size.Height)
            End If
        Catch ex As ArgumentException
            ' Mono's answer for a disposed bitmap, where .NET Framework reads Undefined
            bmpBlack(size.Width) = New Drawing.Bitmap(size.Width, size.Height)
        End Try
        Return CType(bmpBlack(size.Width), Drawing.Bitmap)
    End Function

    ''' <summary>
    ''' Fires every 1000 ms on a thread-pool thread, and its handler is the only writer of _CpuLoad
    ''' once sampling has started.
    ''' </summary>
    Private Shared WithEvents tmrCheckCpu As New Timers.Timer(1000)

    Public Shared ReadOnly Property GetCPUload() As Integer
        Get
            ' The timer starts only on the first read, so callers see 0 until the first tick has
            ' run, about a second later.
            If _CpuLoad < 0 Then
                _CpuLoad = 0
                tmrCheckCpu.AutoReset = True
                ' With AutoReset on, it keeps firing every second; no member of this class stops
                ' it.
                tmrCheckCpu.Start()
            End If

            Return _CpuLoad
        End Get
    End Property

    Public Shared ReadOnly Property GetWorkingSet() As Long
        Get
            ' Stays 0 if reading the working set throws, so a result of 0 means the value was
            ' unavailable, not a real size.
            Dim i As Long
            Try
                i = Environment.WorkingSet
            Catch ex As Exception

            End Try

            Return i

        End Get
    End Property

    ''' <summary>
    ''' The shared field initialisers above run before this body. If the processor counter cannot be
    ''' opened, the error and the list of installed counter categories are written to the event log
    ''' under the DalvidorWS source. A failure while logging is swallowed too, so the type still
    ''' initialises.
    ''' </summary>
    Shared Sub New()
        Try
            m_PerformanceCounter = New PerformanceCounter("Processor", "% Processor Time", "_Total")

        Catch ex As Exception
            Try
                EventLog.WriteEntry("DalvidorWS", "Utility: " & ex.Source & vbCrLf & ex.StackTrace & vbCrLf & ex.Message, EventLogEntryType.[Error])
                Dim cats As PerformanceCounterCategory() = PerformanceCounterCategory.GetCategories()
                Dim x As String = String.Empty
                Dim i As Integer
                For i = 0 To cats.Length - 1
                    x &= cats(i).CategoryName & vbCrLf
                Next
                EventLog.WriteEntry("DalvidorWS", "Utility: " & "CATEGORIE presenti: " & x, EventLogEntryType.Information)

            Catch ex1 As Exception

            End Try
        End Try
    End Sub


    Private Shared Sub tmrCheckCpu_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles tmrCheckCpu.Elapsed
        Try
            If m_PerformanceCounter IsNot Nothing Then
                ' NextValue returns a Single that is rounded into the Integer field. A rate
                ' counter needs two samples, so the first tick after start-up reads 0.
                _CpuLoad = m_PerformanceCounter.NextValue
            Else
                _CpuLoad = 0
            End If


        Catch ex As Exception
            ' Any failure reading the counter resets the load to 0 rather than keeping the last
            ' reading.
            _CpuLoad = 0
        End Try

    End Sub

    ''' <summary>
    ''' Returns Object so the result can go straight into the topLinfo parameter of ResizeImageGDI
    ''' or DrawImageGDI. It is a strTesto text label when CStrI of the icoStatoVideo setting yields
    ''' 0, and otherwise the icon bitmap from GetResImage.
    ''' </summary>
    Public Shared Function GetRes(ByVal tipo As enCamState) As Object
        If Dalvidor.DB.TypeCheck.CStrI(Dalvidor.DB.Imposta.Item("icoStatoVideo")) = 0 Then
            ' Select Case True takes the first Case that evaluates to True, so the order sets the
            ' precedence: a state carrying both a rec flag and disconnessoS gets the first label.
            Select Case True
                ' Each flag is isolated with a bitwise And, so other bits combined into tipo do
                ' not prevent a match.
                Case (tipo And enCamState.rec) = enCamState.rec OrElse (tipo And enCamState.recS) = enCamState.recS
                    Return New strTesto("REC", 255)
                Case (tipo And enCamState.disconnessoS) = enCamState.disconnessoS
                    Return New strTesto("DIS", 65535)
                Case (tipo And enCamState.play) = enCamState.play OrElse (tipo And enCamState.playS) = enCamState.playS
                    Return New strTesto("REC", 12303291)
                Case Else
                    Return New strTesto("ERR", 65535)
            End Select
        Else
            Return GetResImage(tipo)
        End If


    End Function

    ''' <summary>
    ''' Same precedence as GetRes: either rec flag gives the record icon, otherwise either play flag
    ''' gives the play icon. Anything else, disconnected included, falls through to the stop icon.
    ''' </summary>
    Public Shared Function GetResImage(ByVal tipo As enCamState) As Bitmap

        Select Case True
            Case (tipo And enCamState.rec) = enCamState.rec OrElse (tipo And enCamState.recS) = enCamState.recS
                Return My.Resources.icoRecord
            Case (tipo And enCamState.play) = enCamState.play OrElse (tipo And enCamState.playS) = enCamState.playS
                Return My.Resources.icoPlay
            Case Else
                Return My.Resources.icoStop
        End Select

    End Function

    ''' <summary>
    ''' Integer colour value for the state, chosen with the same rec-then-play precedence as
    ''' GetResImage.
    ''' </summary>
    Public Shared Function GetResColor(ByVal tipo As enCamState) As Integer

        Select Case True
            Case (tipo And enCamState.rec) = enCamState.rec OrElse (tipo And enCamState.recS) = enCamState.recS
                Return 17663
            Case (tipo And enCamState.play) = enCamState.play OrElse (tipo And enCamState.playS) = enCamState.playS
                Return 16777215
            Case Else
                Return 65535
        End Select

    End Function

    ''' <summary>
    ''' Pause is tested before play, so a value carrying both flags shows the pause icon.
    ''' </summary>
    Public Shared Function GetResImageP(ByVal tipo As enPlayState) As Bitmap

        Select Case True
            Case (tipo And enPlayState.pause) = enPlayState.pause
                Return My.Resources.icoPause
            Case (tipo And enPlayState.play) = enPlayState.play
                Return My.Resources.icoPlay
            Case Else
                Return My.Resources.icoStop
        End Select

    End Function

    ''' <summary>
    ''' Copies the locked pixel rows exactly as stored, in the bitmap's own pixel format and
    ''' including each row's padding. A 3-pixel-wide 24bpp row holds 9 bytes but has a Stride of 12,
    ''' so a 3x2 bitmap yields 24 bytes, not 18.
    ''' </summary>
    Public Function BmpToByte(ByVal bmp As Bitmap) As Byte()
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim bmpData As System.Drawing.Imaging.BitmapData = bmp.LockBits(rect, ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim ptr As IntPtr = bmpData.Scan0
        Dim bytes As Integer = bmpData.Stride * bmp.Height
        Dim rgbValues(bytes - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, rgbValues, 0, bytes)
        ' The copy must finish before unlocking, because Scan0 is no longer valid after
        ' UnlockBits.
        bmp.UnlockBits(bmpData)
        Return rgbValues

    End Function

    ''' <summary>
    ''' Stretches one raw frame from pbuf into a new 32bpp bitmap of DestSize, then overlays text
    ''' and the status label or icon. OrgSize must describe the source pixels laid out by dib or by
    ''' the header embedded in pbuf. Errors are swallowed.
    ''' </summary>
    Public Shared Function ResizeImageGDI(ByVal pbuf As IntPtr, ByVal OrgSize As Drawing.Size, ByVal DestSize As Drawing.Size, ByVal text As String, ByVal topLinfo As Object, ByVal topText As String, ByRef dib As BITMAPINFO, Optional ByVal txtColor As Integer = 16777215) As Bitmap
        Dim bmp As New Bitmap(DestSize.Width, DestSize.Height, Imaging.PixelFormat.Format32bppRgb)

        Try
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                Dim hdc As IntPtr = g.GetHdc()
                GDI.SetStretchBltMode(hdc, 3)

                ' A positive biSizeImage means pbuf holds only pixel bits described by dib.
                ' Otherwise pbuf is taken to begin with a packed BITMAPINFO, which is copied out
                ' and parsed, and the pixel bits are read from just past it.
                If dib.bmiHeader.biSizeImage > 0 Then
                    GDI.StretchDIBits(hdc, 0, 0, DestSize.Width, DestSize.Height, 0, 0, OrgSize.Width, OrgSize.Height, pbuf, dib, 0, GDIcons.SRCCOPY)
                Else
                    Dim bmi As BITMAPINFO
                    Dim buf() As Byte = Nothing
                    ' The buffer is sized to the marshalled size of BITMAPINFO, so
                    ' IntPtr.Add(pbuf, buf.Length) below lands exactly on the first pixel byte.
                    ReDim buf(Runtime.InteropServices.Marshal.SizeOf(bmi) - 1)
                    Runtime.InteropServices.Marshal.Copy(pbuf, buf, 0, buf.Length)
                    bmi = CType(GDI.BuildStruct(buf, bmi.GetType), BITMAPINFO)
                    GDI.StretchDIBits(hdc, 0, 0, DestSize.Width, DestSize.Height, 0, 0, OrgSize.Width, OrgSize.Height, IntPtr.Add(pbuf, buf.Length), bmi, 0, GDIcons.SRCCOPY)
                End If

                'overlay text
                If Not String.IsNullOrEmpty(text) Then
                    ' Font pixel height steps with output width: widths above 310 get 15, widths
                    ' from 151 to 310 get 11, and 150 or less get 7.
                    Dim fntHeigth As Integer = 15
                    If DestSize.Width > 310 Then
                        fntHeigth = 15
                    ElseIf DestSize.Width > 150 Then
                        fntHeigth = 11
                    Else
                        fntHeigth = 7
                    End If

                    Using fnt As New Drawing.Font("Arial", fntHeigth, FontStyle.Bold, GraphicsUnit.Pixel)
                        Dim hf As IntPtr = fnt.ToHfont
                        ' Transparent background mode stops TextOut from painting a filled box
                        ' behind the glyphs.
                        GDI.SetBkMode(hdc, GDIcons.TRANSPARENT)
                        GDI.SetTextColor(hdc, 0)
                        Dim oldF As IntPtr = GDI.SelectObject(hdc, hf)
                        ' The caption is first drawn in black one pixel left, right, below and
                        ' above its final spot, then in txtColor on top, which gives a one-pixel
                        ' outline. For a 320x240 output the font is 15 px and the caption's y is
                        ' 240 - 15 - 4 = 221.
                        GDI.TextOut(hdc, 1, DestSize.Height - fntHeigth - (4), text, text.Length)
                        GDI.TextOut(hdc, 3, DestSize.Height - fntHeigth - (4), text, text.Length)
                        GDI.TextOut(hdc, 2, DestSize.Height - fntHeigth - (3), text, text.Length)
                        GDI.TextOut(hdc, 2, DestSize.Height - fntHeigth - (5), text, text.Length)

                        'Top
                        If Not String.IsNullOrEmpty(topText) Then
                            ' topText starts at x 42, to the right of the strTesto label drawn
                            ' from x 2, and gets the same four-way black outline.
                            GDI.TextOut(hdc, 41, 2, topText, topText.Length)
                            GDI.TextOut(hdc, 43, 2, topText, topText.Length)
                            GDI.TextOut(hdc, 42, 3, topText, topText.Length)
                            GDI.TextOut(hdc, 42, 1, topText, topText.Length)
                        End If

                        ' Only a strTesto topLinfo is drawn as text here; a Bitmap topLinfo is
                        ' drawn later, through GDI+, once the HDC is released.
                        If TypeOf topLinfo Is strTesto Then
                            GDI.TextOut(hdc, 1, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 3, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 2, 3, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 2, 1, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                        End If

                        ' The coloured passes come after every black pass, so the caption in
                        ' txtColor and the label in its own colore sit on top of their outlines.
                        GDI.SetTextColor(hdc, txtColor)
                        GDI.TextOut(hdc, 2, DestSize.Height - fntHeigth - (4), text, text.Length)
                        'Top
                        If Not String.IsNullOrEmpty(topText) Then GDI.TextOut(hdc, 42, 2, topText, topText.Length)
                        If TypeOf topLinfo Is strTesto Then
                            GDI.SetTextColor(hdc, CType(topLinfo, strTesto).colore)
                            GDI.TextOut(hdc, 2, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                        End If

                        ' The HFONT from ToHfont is not freed when the Font is disposed, so it is
                        ' deleted here explicitly, once the DC's previous font is selected back.
                        GDI.SelectObject(hdc, oldF)
                        GDI.DeleteObject(hf)
                    End Using

                End If

                ' The HDC has to be released before any further GDI+ call on g, so the icon draw
                ' below must stay after this line.
                g.ReleaseHdc(hdc)

                Try

                    ' The icon is drawn at its own size at (5,5) with nearest-neighbour settings,
                    ' over the top-left corner.
                    If topLinfo IsNot Nothing AndAlso TypeOf topLinfo Is Bitmap Then

                        Try
                            g.SmoothingMode = Drawing2D.SmoothingMode.None
                            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.None
                            g.DrawImageUnscaled(CType(topLinfo, Bitmap), New Point(5, 5))
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception

                End Try

            End Using

        Catch ex As Exception

        End Try

        ' Returned even when drawing failed midway, so a failure shows up as a blank or partial
        ' frame rather than an exception.
        Return bmp

    End Function

    ''' <summary>
    ''' Converts the bitmap to a GDI HBITMAP, delegates to the handle overload with the bitmap's own
    ''' size as the source size, and deletes the handle once that call returns.
    ''' </summary>
    Public Shared Function ResizeImageGDI(ByVal SrcImage As Bitmap, ByVal width As Integer, ByVal height As Integer, ByVal text As String, ByVal topLinfo As Object, ByVal topText As String, Optional ByVal txtColor As Integer = 16777215) As Bitmap


        Dim hb As IntPtr = SrcImage.GetHbitmap

        Dim bmp As Bitmap = ResizeImageGDI(hb, SrcImage.Size, width, height, text, topLinfo, topText, txtColor)
        GDI.DeleteObject(hb)

        Return bmp

    End Function

    ''' <summary>
    ''' The caller keeps ownership of HSrcImage: it is selected into a temporary memory DC only for
    ''' the StretchBlt, and then deselected. Text, label and icon overlays use the same offsets as
    ''' the DIB overload.
    ''' </summary>
    Public Shared Function ResizeImageGDI(ByVal HSrcImage As IntPtr, ByVal srcSize As Drawing.Size, ByVal width As Integer, ByVal height As Integer, ByVal text As String, ByVal topLinfo As Object, ByVal topText As String, Optional ByVal txtColor As Integer = 16777215) As Bitmap
        Dim bmp As New Bitmap(width, height, Imaging.PixelFormat.Format32bppRgb)
        Try
            Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)

                Dim hdc As IntPtr = g.GetHdc()
                ' StretchBlt copies between device contexts, so the source bitmap has to sit in a
                ' memory DC compatible with the target.
                Dim hMemdc As IntPtr = GDI.CreateCompatibleDC(hdc)
                Dim tmpHbmp As IntPtr = GDI.SelectObject(hMemdc, HSrcImage)
                GDI.SetStretchBltMode(hdc, 3)

                GDI.StretchBlt(hdc, 0, 0, width, height, hMemdc, 0, 0, srcSize.Width, srcSize.Height, GDIcons.SRCCOPY)
                ' Selecting the previous bitmap back detaches HSrcImage from the memory DC before
                ' that DC is deleted.
                GDI.SelectObject(hMemdc, tmpHbmp)
                GDI.DeleteDC(hMemdc)
                GDI.DeleteDC(tmpHbmp)

                'overlay text
                If Not String.IsNullOrEmpty(text) Then
                    ' Same width thresholds as the DIB overload; a width of 200, for example,
                    ' gives an 11 px font.
                    Dim fntHeigth As Integer = 15
                    If width > 310 Then
                        fntHeigth = 15
                    ElseIf width > 150 Then
                        fntHeigth = 11
                    Else
                        fntHeigth = 7
                    End If

                    Using fnt As New Drawing.Font("Arial", fntHeigth, FontStyle.Bold, GraphicsUnit.Pixel)
                        Dim hf As IntPtr = fnt.ToHfont
                        GDI.SetBkMode(hdc, GDIcons.TRANSPARENT)
                        GDI.SetTextColor(hdc, 0)
                        Dim oldF As IntPtr = GDI.SelectObject(hdc, hf)
                        ' For a 150x120 output the font is 7 px, so the caption's y is 120 - 7 - 4
                        ' = 109.
                        GDI.TextOut(hdc, 1, height - fntHeigth - (4), text, text.Length)
                        GDI.TextOut(hdc, 3, height - fntHeigth - (4), text, text.Length)
                        GDI.TextOut(hdc, 2, height - fntHeigth - (3), text, text.Length)
                        GDI.TextOut(hdc, 2, height - fntHeigth - (5), text, text.Length)

                        'Top
                        If Not String.IsNullOrEmpty(topText) Then
                            GDI.TextOut(hdc, 41, 2, topText, topText.Length)
                            GDI.TextOut(hdc, 43, 2, topText, topText.Length)
                            GDI.TextOut(hdc, 42, 3, topText, topText.Length)
                            GDI.TextOut(hdc, 42, 1, topText, topText.Length)
                        End If

                        If TypeOf topLinfo Is strTesto Then
                            GDI.TextOut(hdc, 1, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 3, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 2, 3, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            GDI.TextOut(hdc, 2, 1, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                        End If

                        GDI.SetTextColor(hdc, txtColor)
                        GDI.TextOut(hdc, 2, height - fntHeigth - (4), text, text.Length)
                        'Top
                        If Not String.IsNullOrEmpty(topText) Then GDI.TextOut(hdc, 42, 2, topText, topText.Length)
                        If TypeOf topLinfo Is strTesto Then
                            GDI.SetTextColor(hdc, CType(topLinfo, strTesto).colore)
                            GDI.TextOut(hdc, 2, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                        End If

                        GDI.SelectObject(hdc, oldF)
                        GDI.DeleteObject(hf)
                    End Using

                End If

                ' Released before the GDI+ icon draw, for the same reason as in the DIB overload.
                g.ReleaseHdc(hdc)
                Try

                    If topLinfo IsNot Nothing AndAlso TypeOf topLinfo Is Bitmap Then

                        Try
                            g.SmoothingMode = Drawing2D.SmoothingMode.None
                            g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                            g.PixelOffsetMode = Drawing2D.PixelOffsetMode.None
                            g.DrawImageUnscaled(CType(topLinfo, Bitmap), New Point(5, 5))
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception

                End Try

            End Using

        Catch ex As Exception

        End Try

        Return bmp

    End Function

    ''' <summary>
    ''' Stretches SrcImage into the destSize rectangle at posDest inside an existing DestImage,
    ''' drawing in place; neither ByRef argument is reassigned. Caption and label positions are
    ''' measured from DestImage's origin, not from posDest, and there is no topText. If GetHbitmap
    ''' fails, nothing is drawn and no error surfaces.
    ''' </summary>
    Public Shared Sub DrawImageGDI(ByRef SrcImage As Bitmap, ByRef DestImage As Bitmap, ByVal posDest As Drawing.Point, ByVal destSize As Drawing.Size, ByVal text As String, ByVal topLinfo As Object, Optional ByVal txtColor As Integer = 16777215)
        Dim hb As IntPtr = System.IntPtr.Zero
        Try
            hb = SrcImage.GetHbitmap
        Catch ex As Exception
        End Try

        Try
            If hb <> System.IntPtr.Zero Then
                Using g As Drawing.Graphics = Drawing.Graphics.FromImage(DestImage)

                    Dim hdc As IntPtr = g.GetHdc()
                    Dim hMemdc As IntPtr = GDI.CreateCompatibleDC(hdc)
                    Dim tmpHbmp As IntPtr = GDI.SelectObject(hMemdc, hb)
                    GDI.SetStretchBltMode(hdc, 3)

                    ' The source rectangle is the whole SrcImage, so its full area is scaled into
                    ' destSize.
                    GDI.StretchBlt(hdc, posDest.X, posDest.Y, destSize.Width, destSize.Height, hMemdc, 0, 0, SrcImage.Size.Width, SrcImage.Size.Height, GDIcons.SRCCOPY)
                    GDI.SelectObject(hMemdc, tmpHbmp)
                    GDI.DeleteDC(hMemdc)
                    GDI.DeleteDC(tmpHbmp)

                    'overlay text
                    If Not String.IsNullOrEmpty(text) Then
                        Dim fntHeigth As Integer = 15
                        If destSize.Width > 310 Then
                            fntHeigth = 15
                        ElseIf destSize.Width > 150 Then
                            fntHeigth = 11
                        Else
                            fntHeigth = 7
                        End If

                        Using Fnt As New Drawing.Font("Arial", fntHeigth, FontStyle.Bold, GraphicsUnit.Pixel)
                            Dim hf As IntPtr = Fnt.ToHfont
                            GDI.SetBkMode(hdc, GDIcons.TRANSPARENT)
                            GDI.SetTextColor(hdc, 0)
                            Dim oldF As IntPtr = GDI.SelectObject(hdc, hf)

                            ' The caption's vertical position is worked out differently from
                            ' ResizeImageGDI. For destSize 320x240 the font is 15 px, top is 11
                            ' and the caption's y is 240 - 11 = 229, eight pixels lower than the
                            ' 221 used there.
                            Dim top As Integer = fntHeigth - 4

                            GDI.TextOut(hdc, 1, destSize.Height - top, text, text.Length)
                            GDI.TextOut(hdc, 3, destSize.Height - top, text, text.Length)
                            GDI.TextOut(hdc, 2, destSize.Height - top - 1, text, text.Length)
                            GDI.TextOut(hdc, 2, destSize.Height - top + 1, text, text.Length)

                            If TypeOf topLinfo Is strTesto Then
                                GDI.TextOut(hdc, 1, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                                GDI.TextOut(hdc, 3, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                                GDI.TextOut(hdc, 2, 3, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                                GDI.TextOut(hdc, 2, 1, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            End If

                            ' The coloured passes again follow all the black ones, so the fill
                            ' sits on top of the outline.
                            GDI.SetTextColor(hdc, txtColor)
                            GDI.TextOut(hdc, 2, destSize.Height - top, text, text.Length)
                            If TypeOf topLinfo Is strTesto Then
                                GDI.SetTextColor(hdc, CType(topLinfo, strTesto).colore)
                                GDI.TextOut(hdc, 2, 2, CType(topLinfo, strTesto).testo, CType(topLinfo, strTesto).testo.Length)
                            End If
                            GDI.SelectObject(hdc, oldF)
                            GDI.DeleteObject(hf)
                        End Using

                    End If

                    g.ReleaseHdc(hdc)
                    Try

                        If topLinfo IsNot Nothing AndAlso TypeOf topLinfo Is Bitmap Then

                            Try
                                g.SmoothingMode = Drawing2D.SmoothingMode.None
                                g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
                                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.None
                                g.DrawImageUnscaled(CType(topLinfo, Bitmap), New Point(5, 5))
                            Catch ex As Exception

                            End Try

                        End If

                    Catch ex As Exception

                    End Try

                End Using
            End If


        Catch ex As Exception

        Finally

            Try
                ' The HBITMAP from GetHbitmap is deleted in Finally, so it is freed whether
                ' drawing succeeded or threw.
                If hb <> System.IntPtr.Zero Then GDI.DeleteObject(hb)

            Catch inEx As Exception

            End Try

        End Try

    End Sub

    ''' <summary>
    ''' GDI+ counterpart of ResizeImageGDI: a nearest-neighbour stretch into a new 24bpp bitmap,
    ''' with a fixed 12-point bold caption aligned to the bottom left whatever the output size.
    ''' Errors are swallowed, and the bitmap is returned as drawn so far.
    ''' </summary>
    Public Shared Function ResizeImage(ByVal imageFile As Bitmap, ByVal width As Integer, ByVal height As Integer, ByVal text As String) As Drawing.Bitmap

        Dim bmp As New Drawing.Bitmap(width, height, Imaging.PixelFormat.Format24bppRgb)
        Try
            Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                graphic.SmoothingMode = Drawing.Drawing2D.SmoothingMode.None
                graphic.InterpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
                graphic.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.Half
                graphic.DrawImage(imageFile, 0, 0, width, height)
                'overlay text
                Using sf As New Drawing.StringFormat
                    sf.Alignment = Drawing.StringAlignment.Near
                    sf.LineAlignment = Drawing.StringAlignment.Far
                    Using Fnt As New Drawing.Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
                        Dim rect As Drawing.Rectangle

                        ' The black passes are offset one pixel left, right, up and down around
                        ' the final (2,0) rectangle, and the white pass comes last. Each rectangle
                        ' is 2 px narrower and shorter than the image, so the Far line alignment
                        ' keeps the text 2 px above the bottom edge.
                        rect = New Drawing.Rectangle(1, 0, width - 2, height - 2)
                        graphic.DrawString(text, Fnt, Drawing.Brushes.Black, rect, sf)
                        rect = New Drawing.Rectangle(3, 0, width - 2, height - 2)
                        graphic.DrawString(text, Fnt, Drawing.Brushes.Black, rect, sf)
                        rect = New Drawing.Rectangle(2, -1, width - 2, height - 2)
                        graphic.DrawString(text, Fnt, Drawing.Brushes.Black, rect, sf)
                        rect = New Drawing.Rectangle(2, 1, width - 2, height - 2)
                        graphic.DrawString(text, Fnt, Drawing.Brushes.Black, rect, sf)
                        rect = New Drawing.Rectangle(2, 0, width - 2, height - 2)
                        graphic.DrawString(text, Fnt, Drawing.Brushes.White, rect, sf)
                    End Using
                End Using

            End Using
        Catch ex As Exception

        End Try

        Return bmp

    End Function

    ''' <summary>
    ''' Decodes any format GDI+ can read and stretches it to exactly targetSize, without keeping the
    ''' aspect ratio, into a 16bpp 5-5-5 bitmap. If decoding fails, the empty target bitmap is
    ''' returned.
    ''' </summary>
    Private Shared Function ResizeImage(ByVal imageFile As Byte(), ByVal targetSize As Drawing.Size) As Drawing.Bitmap
        Dim bmp As New Drawing.Bitmap(targetSize.Width, targetSize.Height, Imaging.PixelFormat.Format16bppRgb555)
        Try
            Using image__1 As Drawing.Image = Drawing.Image.FromStream(New IO.MemoryStream(imageFile))
                'create a target bitmap and set the desired (targetSize) format
                Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                    graphic.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                    graphic.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                    graphic.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighQuality
                    graphic.DrawImage(image__1, New Drawing.Rectangle(New Drawing.Point(0, 0), targetSize))

                End Using
            End Using

        Catch ex As Exception

        End Try

        Return bmp

    End Function
    ''' <summary>
    ''' Like the Bitmap-returning overload but at 24bpp, and the result is re-encoded in the source
    ''' image's own RawFormat, so JPEG input comes back as JPEG bytes. Failures are swallowed and
    ''' the stream's buffer is returned as it stands.
    ''' </summary>
    Private Shared Function ResizeImageB(ByVal imageFile As Byte(), ByVal targetSize As Drawing.Size, Optional ByVal index As Integer = 0) As Byte()
        Dim ret As New IO.MemoryStream


        'create a target bitmap and set the desired (targetSize) format
        Try
            Using image__1 As Drawing.Image = Drawing.Image.FromStream(New IO.MemoryStream(imageFile))
                Using bmp As New Drawing.Bitmap(targetSize.Width, targetSize.Height, Imaging.PixelFormat.Format24bppRgb)
                    Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        graphic.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                        graphic.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                        graphic.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighQuality
                        graphic.DrawImage(image__1, New Drawing.Rectangle(New Drawing.Point(0, 0), targetSize))
                        bmp.Save(ret, image__1.RawFormat)
                    End Using

                End Using

            End Using
        Catch ex As Exception

        End Try


        Return ret.GetBuffer

    End Function

    ''' <summary>
    ''' Reads an image file, draws it stretched to a fixed 320x240 and saves that as JPEG to
    ''' imgfilenew.
    ''' </summary>
    Private Shared Function ResizeImageFile(ByVal imgfileold As String, ByVal imgfilenew As String, ByVal targetSize As Drawing.Size) As Boolean
        Dim result As Boolean

        Try
            Using bmp As Bitmap = Drawing.Bitmap.FromFile(imgfileold)
                Dim mantainperc As Size = New Size(320, 240)
                Using newBMP As Bitmap = New Bitmap(mantainperc.Width, mantainperc.Height, PixelFormat.Format24bppRgb)

                    'create a target bitmap and set the desired (targetSize) format
                    Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(newBMP)
                        graphic.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
                        graphic.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                        graphic.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighQuality
                        graphic.DrawImage(bmp, (New Drawing.Rectangle(New Drawing.Point(0, 0), mantainperc)))
                        newBMP.Save(imgfilenew, Imaging.ImageFormat.Jpeg)
                    End Using

                End Using
            End Using
            ' True only when no exception occurred and the new file exists afterwards; any failure
            ' gives False.
            result = IO.File.Exists(imgfilenew)

        Catch ex As Exception
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Builds an error placeholder of errSize: a blue background with the message centred in
    ''' yellow, returned as JPEG-encoded bytes.
    ''' </summary>
    Public Shared Function createBMP(ByVal errSize As Size, Optional ByVal txt As String = "errore!") As Byte()
        Dim result As Byte()

        Using bmp As New Drawing.Bitmap(errSize.Width, errSize.Height, Imaging.PixelFormat.Format24bppRgb)
            Dim ms As IO.MemoryStream

            Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)

                graphic.Clear(Drawing.Color.Blue)

                Using sf As New Drawing.StringFormat
                    sf.Alignment = Drawing.StringAlignment.Center
                    sf.LineAlignment = Drawing.StringAlignment.Center
                    Using fnt As New Drawing.Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Point)

                        graphic.DrawString(txt, fnt, Drawing.Brushes.Yellow, New Drawing.Rectangle(0, 0, errSize.Width, errSize.Height), sf)

                    End Using

                End Using
            End Using

            ms = New IO.MemoryStream
            bmp.Save(ms, Imaging.ImageFormat.Jpeg)
            result = ms.GetBuffer
        End Using

        Return result

    End Function

    ''' <summary>
    ''' Same placeholder as createBMP, but returned as a Bitmap that the caller owns and must
    ''' dispose.
    ''' </summary>
    Public Shared Function create_BMP(ByVal errSize As Size, Optional ByVal txt As String = "errore!") As Bitmap


        Dim result As New Drawing.Bitmap(errSize.Width, errSize.Height, Imaging.PixelFormat.Format24bppRgb)

        Using graphic As Drawing.Graphics = Drawing.Graphics.FromImage(result)

            graphic.Clear(Drawing.Color.Blue)

            Using sf As New Drawing.StringFormat
                sf.Alignment = Drawing.StringAlignment.Center
                sf.LineAlignment = Drawing.StringAlignment.Center
                Using fnt As New Drawing.Font("Arial", 11, FontStyle.Regular, GraphicsUnit.Point)

                    graphic.DrawString(txt, fnt, Drawing.Brushes.Yellow, New Drawing.Rectangle(0, 0, errSize.Width, errSize.Height), sf)

                End Using

            End Using
        End Using


        Return result

    End Function

    ''' <summary>
    ''' Fits oldSize inside targetSize keeping its aspect ratio: first scale to the target height,
    ''' and if that is too wide, scale to the target width instead. Fitting 640x480 into 320x320
    ''' gives width 640*320/480 = 427, which is over 320, so the result is 320 by 480*320/640 = 240.
    ''' </summary>
    Public Shared Function CalculateDimensions(ByVal oldSize As Drawing.Size, ByVal targetSize As Drawing.Size) As Drawing.Size

        Dim newSize As New Drawing.Size
        ' A zero oldSize.Height makes this ratio infinite or undefined, and the conversion to
        ' Integer then throws.
        newSize.Width = CType(CType(oldSize.Width, Single) * CType((CType(targetSize.Height, Single) / CType(oldSize.Height, Single)), Single), Integer)
        newSize.Height = targetSize.Height

        If newSize.Width > targetSize.Width Then
            'Cannot use Height as the base
            newSize.Width = targetSize.Width
            newSize.Height = CType(CType(oldSize.Height, Single) * CType((CType(targetSize.Width, Single) / CType(oldSize.Width, Single)), Single), Integer)
        End If

        Return newSize

    End Function

    ''' <summary>
    ''' Fills the header for a top-down, 24-bit, uncompressed DIB of the given width and height,
    ''' taking pixel density from the desktop's device caps. Fields not set here, biSizeImage
    ''' included, keep whatever the caller passed; ResizeImageGDI reads a positive biSizeImage as
    ''' meaning its buffer holds pixel bits only.
    ''' </summary>
    Public Shared Sub mf_PrepareDibBuffer(ByRef lplpbi As BITMAPINFO, ByVal width As Integer, ByVal height As Integer)
        Dim desktopWindow As IntPtr = User32.GetDesktopWindow()
        Dim windowDC As IntPtr = User32.GetDC(desktopWindow)
        Dim BitsPixel As Integer = GDI.GetDeviceCaps(windowDC, GDIcons.BITSPIXEL)
        lplpbi.bmiHeader.biSize = Runtime.InteropServices.Marshal.SizeOf(New BITMAPINFOHEADER)
        lplpbi.bmiHeader.biWidth = width
        ' A negative height marks the DIB as top-down, so row 0 of the pixel buffer is the image's
        ' top row.
        lplpbi.bmiHeader.biHeight = -height
        lplpbi.bmiHeader.biPlanes = 1
        lplpbi.bmiHeader.biBitCount = 24
        lplpbi.bmiHeader.biCompression = 0 'BI_RGB
        ' Screen pixels divided by the screen width in millimetres, times 1000, gives pixels per
        ' metre: 1920 px over 480 mm gives 4000. The / is floating-point division, and the result
        ' is rounded into the integer field.
        lplpbi.bmiHeader.biXPelsPerMeter = GDI.GetDeviceCaps(windowDC, GDIcons.HORZRES) * 1000 / GDI.GetDeviceCaps(windowDC, GDIcons.HORZSIZE)
        lplpbi.bmiHeader.biYPelsPerMeter = GDI.GetDeviceCaps(windowDC, GDIcons.VERTRES) * 1000 / GDI.GetDeviceCaps(windowDC, GDIcons.VERTSIZE)
        lplpbi.bmiHeader.biClrUsed = 0
        lplpbi.bmiHeader.biClrImportant = 0
        ' A DC obtained with GetDC must be released with ReleaseDC for the same window handle.
        User32.ReleaseDC(desktopWindow, windowDC)
    End Sub

End Class
