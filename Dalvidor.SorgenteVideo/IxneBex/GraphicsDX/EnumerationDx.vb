Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX
    ''' <summary>
    ''' Unless an adapter index is passed, every query uses adapter 0 with the hardware device type,
    ''' the same adapter DeviceDX creates its device on.
    ''' </summary>
    Public Class EnumerationDx
        'Restituisce i vari moduli video del computer
        Public Shared Function GetAdapters() As System.Collections.IEnumerator
            Return Manager.Adapters.GetEnumerator()
        End Function

        Public Shared Function GetCaps() As Caps
            Return Manager.GetDeviceCaps(0, DeviceType.Hardware)
        End Function

        Public Shared Function GetCaps(ByVal adapters As Integer) As Caps
            Return Manager.GetDeviceCaps(adapters, DeviceType.Hardware)
        End Function

        Public Shared Function GetCaps(ByVal adapters As Integer, ByVal type As DeviceType) As Caps
            Return Manager.GetDeviceCaps(adapters, type)
        End Function


        'E' possibile elencare tutte le modalita di visualizazzione del modulo video della scheda grafica.
        'Questa enumerazione ci permette di ottenere tutte le modalita di visualizzazione risolvendo conflitti di compatibilita
        Public Shared Function GetDisplayModeList() As System.Collections.IEnumerator
            Return Manager.Adapters.Item(0).SupportedDisplayModes.GetEnumerator()
        End Function

        'verifichiamo il supporto per le superfici (generato) (Texture [Usage 0 nullo], Offscreen Plain Surface [Usage OFFSCREENPLANESURFACE],
        'Volume Texture(3D) [Usage 0],CubeTexture [usage 0])
        'La maggiorparte degli utilizzi possono essere associati a formati senza SURFACE (Texture[2],Volume Texture)
        'I settaggi del back e il front buffer non possono essere utilizzati con questo metodo. Bisogna utilizzareil metodo CheckRenderTargetSupport

        Public Shared Function CheckSurfaceSupport(ByVal formato As Format, ByVal type As ResourceType, ByVal depthFormat As DepthFormat) As Boolean
            ' formato is passed as the adapter format and depthFormat as the format being checked,
            ' with no usage flags.
            Return Manager.CheckDeviceFormat(0, DeviceType.Hardware, formato, Usage.None, type, depthFormat)
        End Function

        Public Shared Function CheckSurfaceSupport(ByVal formato As Format, ByVal type As ResourceType) As Boolean
            ' Same check, with D16 as the format being checked.
            Return Manager.CheckDeviceFormat(0, DeviceType.Hardware, formato, Usage.None, type, DepthFormat.D16)
        End Function

        Public Shared Function CheckRenderTargetSupport(ByVal formato As Format, ByVal type As ResourceType, ByVal depthFormat As DepthFormat) As Boolean
            ' Same check, but with render target usage.
            Return Manager.CheckDeviceFormat(0, DeviceType.Hardware, formato, Usage.RenderTarget, type, depthFormat)
        End Function

        Public Shared Function CheckRenderTargetSupport(ByVal formato As Format, ByVal type As ResourceType) As Boolean
            Return Manager.CheckDeviceFormat(0, DeviceType.Hardware, formato, Usage.RenderTarget, type, DepthFormat.D16)
        End Function

        Public Shared Function CheckDisplayMode(ByVal width As Integer, ByVal height As Integer) As Boolean
            Dim enumerazione As System.Collections.IEnumerator = GetDisplayModeList()
            Dim modo As DisplayMode
            While (enumerazione.MoveNext())
                modo = CType(enumerazione.Current, DisplayMode)
                ' Returns True on the first mode with this size, whatever its format or refresh
                ' rate.
                If (modo.Width = width And modo.Height = height) Then Return True
            End While
            Return False


        End Function

        Public Shared Function CheckDisplayMode(ByVal width As Integer, ByVal height As Integer, ByVal format As Format) As Boolean
            Dim enumerazione As System.Collections.IEnumerator = GetDisplayModeList()
            Dim modo As DisplayMode
            While (enumerazione.MoveNext())
                modo = CType(enumerazione.Current, DisplayMode)
                If (modo.Width = width And modo.Height = height And modo.Format = format) Then Return True
            End While
            Return False


        End Function


        Public Shared Function CheckMultiSample(ByVal sample As MultiSampleType) As Boolean
            ' Checks fullscreen use (windowed False) with an X8R8G8B8 back buffer, the format the
            ' fullscreen constructors use. Quality levels are not checked.
            Return Manager.CheckDeviceMultiSampleType(0, DeviceType.Hardware, Format.X8R8G8B8, False, sample)
        End Function


        Public Shared Function CheckDisplayMode(ByVal width As Integer, ByVal height As Integer, ByVal format As Format, ByVal refreshRate As Integer) As Boolean
            Dim enumerazione As System.Collections.IEnumerator = GetDisplayModeList()
            Dim modo As DisplayMode
            While (enumerazione.MoveNext())
                modo = CType(enumerazione.Current, DisplayMode)
                ' The refresh rate must match exactly: asking for 60 Hz does not match a mode
                ' listed at 59.
                If (modo.Width = width And modo.Height = height And modo.Format = format And modo.RefreshRate = refreshRate) Then Return True
            End While
            Return False
        End Function


        Public Shared Function CheckFogSupport(ByVal tableMode As Boolean) As Boolean
            If tableMode Then
                Return Manager.GetDeviceCaps(0, DeviceType.Hardware).RasterCaps.SupportsFogTable
            Else
                Return Manager.GetDeviceCaps(0, DeviceType.Hardware).RasterCaps.SupportsFogVertex
            End If
        End Function


        'ho bisogno che i punti vengano allargati
        Public Shared Function CheckPointSpriteSupport() As Boolean
            ' Returns True only when the caps report a maximum point size above 1.0.
            Return Manager.GetDeviceCaps(0, DeviceType.Hardware).MaxPointSize > 1.0F
        End Function

        'Funzione utile per determinare se una scheda video supporta il calcolo di certe aree di programmazione shader delle versioni piu recenti
        Public Shared Function ReturnSupportedVertexShader() As Single
            Dim cap As Caps
            cap = Manager.GetDeviceCaps(0, DeviceType.Hardware)
            ' Packs the version as Major + Minor / 10, so shader model 1.1 gives 1.1 and 3.0 gives
            ' 3.0. Compare the result with, for example, >= 2.0.
            Return cap.VertexShaderVersion.Major + Manager.GetDeviceCaps(0, DeviceType.Hardware).VertexShaderVersion.Minor / 10.0F
        End Function


        'Funzione utile per determinare se una scheda video supporta il calcolo di certe aree di programmazione shader delle versioni piu recenti
        Public Shared Function ReturnSupportedPixelShader() As Single
            Dim cap As Caps
            cap = Manager.GetDeviceCaps(0, DeviceType.Hardware)
            ' Same packing for pixel shaders: 1.4 gives 1.4 and 2.0 gives 2.0.
            Return cap.PixelShaderVersion.Major + Manager.GetDeviceCaps(0, DeviceType.Hardware).PixelShaderVersion.Minor / 10.0F
        End Function



    End Class

End Namespace
