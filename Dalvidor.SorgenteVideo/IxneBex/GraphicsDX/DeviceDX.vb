Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX
    ''' <summary>
    ''' Wraps one Direct3D device on adapter 0 and keeps the PresentParameters it was created with,
    ''' so later resets reuse the same settings.
    ''' </summary>
    Public Class DeviceDX
        'dichiarazione variabili
        Private myDevice As Device
        ''' <summary>
        ''' This single PresentParameters object is changed in place by Reset, ResetFullscreen and
        ''' ChangeFullscreen, so any field set here carries over into every later reset.
        ''' </summary>
        Private setting As PresentParameters
        ''' <summary>
        ''' The transforms last set, kept here because a pure device keeps no copies to read back.
        ''' </summary>
        Private myWorld, myWorld1, myWorld2, myWorld3, myView, myProjection As Matrix

        'questa proprieta' espone il Device interno
        Public ReadOnly Property device() As Device
            Get
                Return myDevice
            End Get
        End Property

        'Costruttore con valori di default (modalita finestra)
        Public Sub New(ByVal handle As IntPtr)
            ' Windowed mode with no width or height, so Direct3D sizes the back buffer from the
            ' window's client area.
            setting = New PresentParameters()
            setting.BackBufferCount = 1
            setting.Windowed = True
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            setting.AutoDepthStencilFormat = DepthFormat.D16
            setting.PresentationInterval = PresentInterval.Immediate
            ' With Discard the back buffer contents are undefined after Present, so each frame
            ' must be drawn in full.
            setting.SwapEffect = SwapEffect.Discard
            Me.InitializeDevice(handle)
        End Sub


        'Costruttore di un nuovo oggetto Device
        Public Sub New(ByVal handle As IntPtr, ByVal stencilOn As Boolean)
            setting = New PresentParameters()
            setting.BackBufferCount = 1
            setting.Windowed = True
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            If stencilOn Then
                ' D24S8 is 24 bits of depth plus 8 bits of stencil; D16 has no stencil bits at
                ' all.
                setting.AutoDepthStencilFormat = DepthFormat.D24S8
            Else
                setting.AutoDepthStencilFormat = DepthFormat.D16
            End If
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            Me.InitializeDevice(handle)
        End Sub

        'Costruttore backbuffer con dimensione precedentemente definita, per la fullscreen
        Public Sub New(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer)
            ' In fullscreen, width and height must match a display mode of adapter 0 (see
            ' EnumerationDx.CheckDisplayMode), or creating the device fails.
            setting = New PresentParameters()
            setting.BackBufferCount = 1
            setting.Windowed = False
            setting.BackBufferHeight = height
            setting.BackBufferWidth = width
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            setting.AutoDepthStencilFormat = DepthFormat.D16
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            Me.InitializeDevice(handle)
        End Sub
        Public Sub New(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal stencilOn As Boolean)
            setting = New PresentParameters()
            setting.BackBufferCount = 1
            setting.Windowed = False
            setting.BackBufferHeight = height
            setting.BackBufferWidth = width
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            If stencilOn Then
                setting.AutoDepthStencilFormat = DepthFormat.D24S8
            Else
                setting.AutoDepthStencilFormat = DepthFormat.D16
            End If
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            Me.InitializeDevice(handle)
        End Sub

        Public Sub New(ByVal handle As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal sampleType As Direct3D.MultiSampleType)
            setting = New PresentParameters()
            setting.BackBufferCount = 1
            setting.Windowed = False
            setting.BackBufferHeight = height
            setting.BackBufferWidth = width
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            setting.AutoDepthStencilFormat = DepthFormat.D16
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            ' Multisampling needs SwapEffect.Discard, which is set just above; test the sample
            ' type with EnumerationDx.CheckMultiSample first. MultiSampleQuality is left at 0.
            setting.MultiSample = sampleType
            Me.InitializeDevice(handle)

        End Sub


        ''' <summary>
        ''' Picks the best vertex processing for adapter 0: a pure hardware device, then hardware
        ''' processing, then software processing. The device type is always Hardware, with no
        ''' reference device fallback.
        ''' </summary>
        Private Sub InitializeDevice(ByVal handle As IntPtr)
            Dim capacita As Caps = Manager.GetDeviceCaps(0, DeviceType.Hardware)
            If capacita.DeviceCaps.SupportsHardwareTransformAndLight Then
                If capacita.DeviceCaps.SupportsPureDevice Then
                    ' With PureDevice the runtime does not keep copies of render states or
                    ' transforms, so they can be set but not read back.
                    myDevice = New Device(0, DeviceType.Hardware, handle, CreateFlags.PureDevice Or CreateFlags.HardwareVertexProcessing, setting)
                Else
                    myDevice = New Device(0, DeviceType.Hardware, handle, CreateFlags.HardwareVertexProcessing, setting)
                End If
            Else
                myDevice = New Device(0, DeviceType.Hardware, handle, CreateFlags.SoftwareVertexProcessing, setting)
            End If
            ' Runs after creation and again after every reset, because a reset device loses its
            ' render states and transforms.
            Me.DefaultSetting()
        End Sub

        'Impostazioni di default: ciclo z-buffer,proiezione prospettica,texture magnification,texture minification
        Private Sub DefaultSetting()
            'lighting off
            myDevice.RenderState.Lighting = False
            'abilitazione ciclo ZBuffer
            myDevice.RenderState.ZBufferEnable = True
            'matrice per le trasformazioni del mondo
            Me.World = Matrix.Identity
            ' After creation or a reset the device has identity for the blend matrices too.
            myWorld1 = Matrix.Identity
            myWorld2 = Matrix.Identity
            myWorld3 = Matrix.Identity

            'Creiamo camera posizionata frontalmente,taget sul punto 0,0,0 la telecamera gira sull'asse Y
            Me.View = Matrix.LookAtLH(New Vector3(0.0F, 0.0F, -30.0F), New Vector3(0.0F, 0.0F, 0.0F), New Vector3(0.0F, 1.0F, 0.0F))

            'matrice per la proiezione prospettica,ora comunichiamo al device le dimensioni del frustum,viene impostato : 
            'angolo di visualizzazione della fotocamera 60 gradi
            'ratio tra larghezza e altezza 4/3=1.3333 ma si utilizza 1.0f
            'distanza oggetti NEARPLANE vicinissimi 1
            'distanza oggetti FARPLANE piu lontani 1000
            Me.Projection = Matrix.PerspectiveFovLH( _
                CType(System.Math.PI * 60.0F / 180.0F, Single), 1.0F, 1.0F, 1000.0F)

            'Settaggi per il filtraggio delle texture
            myDevice.SamplerState(0).MagFilter = TextureFilter.Linear
            ' Only sampler stage 0 gets linear filtering; the other stages keep the device
            ' defaults.
            myDevice.SamplerState(0).MinFilter = TextureFilter.Linear
        End Sub

        Public Overrides Function ToString() As String
            Dim tx As String = ""
            ' The description of adapter 0, the same adapter the device is always created on.
            tx += Manager.Adapters(0).Information.Description
            Return tx
        End Function

        '***Reset Device sia finestra che fullscreen&&&&&&&&&&&&&&&&&&&&&&&&
        'finestra
        Public Sub Reset()
            ' Zeroing the size makes the reset take the window's current client area, so a window
            ' resized before Reset gets a back buffer of the new size.
            setting.BackBufferWidth = 0
            setting.BackBufferHeight = 0
            ' Reset fails while resources in Pool.Default are still alive, so release them first.
            ' Managed textures survive the reset.
            myDevice.Reset(New PresentParameters() {setting})
            Me.DefaultSetting()
        End Sub

        'fullscreen
        Public Sub ResetFullscreen()
            ' Resets with the stored width, height and multisample exactly as the last constructor
            ' or ChangeFullscreen left them.
            myDevice.Reset(New PresentParameters() {setting})
            Me.DefaultSetting()
        End Sub
        '*************

        'Metodi per il cambiamento delle impostazioni del backbuffer********************************************************
        Public Sub ChangeFullscreen(ByVal width As Integer, ByVal height As Integer)
            ' Rewrites every field the fullscreen constructors set, except MultiSample and the
            ' depth format, so a sample type and a stencil buffer chosen earlier stay in effect.
            setting.BackBufferCount = 1
            setting.Windowed = False
            setting.BackBufferHeight = height
            setting.BackBufferWidth = width
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            myDevice.Reset(New PresentParameters() {setting})
            Me.DefaultSetting()
        End Sub

        Public Sub ChangeFullscreen(ByVal width As Integer, ByVal height As Integer, ByVal sample As MultiSampleType)
            setting.BackBufferCount = 1
            setting.Windowed = False
            setting.BackBufferHeight = height
            setting.BackBufferWidth = width
            setting.BackBufferFormat = Format.X8R8G8B8
            setting.EnableAutoDepthStencil = True
            setting.PresentationInterval = PresentInterval.Immediate
            setting.SwapEffect = SwapEffect.Discard
            setting.MultiSample = sample
            myDevice.Reset(New PresentParameters() {setting})
            Me.DefaultSetting()
        End Sub

        '********************************************************************************************************************

        Public Sub SetLinearFog(ByVal color As System.Drawing.Color, ByVal start As Single, ByVal [end] As Single, ByVal tableMode As Boolean)
            'Abilitazione al fog
            myDevice.RenderState.FogEnable = True

            'Utilizzo table mode
            If tableMode Then
                ' Only one fog mode may be active, so the other one is set to None.
                myDevice.RenderState.FogTableMode = FogMode.Linear
                myDevice.RenderState.FogVertexMode = FogMode.None
            Else
                'Utilizzo vertex mode
                myDevice.RenderState.FogVertexMode = FogMode.Linear
                myDevice.RenderState.FogTableMode = FogMode.None
            End If

            'Settiamo il colore del fog
            myDevice.RenderState.FogColor = color

            'Settiamo valori di inizio e fine
            myDevice.RenderState.FogStart = start
            ' Linear fog goes from none at start to full at end. With start 10 and end 100, an
            ' object at distance 55 gets (100 - 55) / 90 = 0.5, half fog color.
            myDevice.RenderState.FogEnd = [end]
        End Sub

        ''' <summary>
        ''' Exponential fog keeps f = 1 / e^(d * density) of the object color. With density 0.01 and
        ''' distance 100, f = e^-1 ≈ 0.37, so about 63% of the pixel is fog color.
        ''' </summary>
        Public Sub SetExponentFog(ByVal color As System.Drawing.Color, ByVal density As Single, ByVal tableMode As Boolean)
            'Enable fog
            myDevice.RenderState.FogEnable = True

            'Utilizzo table mode
            If tableMode Then
                myDevice.RenderState.FogTableMode = FogMode.Exp
                myDevice.RenderState.FogVertexMode = FogMode.None
            Else
                'Utilizzo Vertex mode
                myDevice.RenderState.FogVertexMode = FogMode.Exp
                myDevice.RenderState.FogTableMode = FogMode.None
            End If

            'settaggio colore
            myDevice.RenderState.FogColor = color

            'settiamo il valore della densita
            myDevice.RenderState.FogDensity = density
        End Sub

        ''' <summary>
        ''' Squared exponential fog uses f = 1 / e^((d * density)^2). With density 0.01, distance
        ''' 100 gives 0.37 as before, but distance 50 gives e^-0.25 ≈ 0.78, so near objects stay
        ''' clearer.
        ''' </summary>
        Public Sub SetExponentSquaredFog(ByVal color As System.Drawing.Color, ByVal density As Single, ByVal tableMode As Boolean)
            'Enable fog
            myDevice.RenderState.FogEnable = True

            'Utilizzo table mode
            If tableMode Then
                myDevice.RenderState.FogTableMode = FogMode.Exp2
                myDevice.RenderState.FogVertexMode = FogMode.None
            Else
                'usiamo vertex mode
                myDevice.RenderState.FogVertexMode = FogMode.Exp2
                myDevice.RenderState.FogTableMode = FogMode.None
            End If

            'impostazione colore
            myDevice.RenderState.FogColor = color

            'settiamo il valore della denisita
            myDevice.RenderState.FogDensity = density
        End Sub

        'disabilitazione della foschia
        Public Sub DisableFog()
            ' Only switches fog off; the mode, color and distances stay on the device until the
            ' next Set...Fog call.
            myDevice.RenderState.FogEnable = False
        End Sub


        '*********************Dichiarazione Matrice del Mondo6**************************************************
        ' matrici riferite sempre al device
        Public Property World() As Matrix
            Get
                ' The getter returns the copy kept in this class, not a read from the device.
                Return myWorld
            End Get
            Set(ByVal Value As Matrix)
                myWorld = Value
                myDevice.Transform.World = Value
            End Set
        End Property

        ''' <summary>
        ''' World1 to World3 are used only when vertex blending is on; otherwise only World affects
        ''' drawing.
        ''' </summary>
        Public Property World1() As Matrix
            Get
                Return myWorld1
            End Get
            Set(ByVal Value As Matrix)
                myWorld1 = Value
                myDevice.Transform.World1 = Value
            End Set
        End Property

        Public Property World2() As Matrix
            Get
                Return myWorld2
            End Get
            Set(ByVal Value As Matrix)
                myWorld2 = Value
                myDevice.Transform.World2 = Value
            End Set
        End Property

        Public Property World3() As Matrix
            Get
                Return myWorld3
            End Get
            Set(ByVal Value As Matrix)
                myWorld3 = Value
                myDevice.Transform.World3 = Value
            End Set
        End Property

        '**************************************************************************************************************

        Public Property View() As Matrix
            Get
                Return myView
            End Get
            Set(ByVal Value As Matrix)
                myView = Value
                myDevice.Transform.View = Value
            End Set
        End Property

        Public Property Projection() As Matrix
            Get
                Return myProjection
            End Get
            Set(ByVal Value As Matrix)
                myProjection = Value
                myDevice.Transform.Projection = Value
            End Set
        End Property

        'passando a questo metodo la nuova camera e il nuovo target si puo spostare la telecamera nello spazio
        Public Sub SetView(ByVal cameraPosition As Vector3, ByVal cameraTarget As Vector3, ByVal cameraUp As Vector3)
            ' Left-handed, so +Z points into the screen. The default camera at z = -30 looks
            ' toward +Z at the origin.
            Me.View = Matrix.LookAtLH(cameraPosition, cameraTarget, cameraUp)
        End Sub

        Public Sub SetProjection(ByVal fov As Single, ByVal ratio As Single, ByVal nearPlane As Single, ByVal farPlane As Single)
            ' fov is in radians, not degrees: 60 degrees is PI * 60 / 180 ≈ 1.047. ratio is width
            ' over height, for example 800 x 600 gives 1.333. nearPlane must be greater than 0.
            Me.Projection = Matrix.PerspectiveFovLH(fov, ratio, nearPlane, farPlane)
        End Sub

        Protected Overrides Sub Finalize()
            If Not myDevice Is Nothing Then
                myDevice.Dispose()
            End If

        End Sub

    End Class
End Namespace
