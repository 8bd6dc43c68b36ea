// Stand-in for Managed DirectX 1.1 (see DirectX.cs). This file: Microsoft.DirectX.Direct3D's
// device, adapters and enums. No graphics hardware is used: the Device records the states and
// transforms it is given (a Reset brings back the defaults, as a reset device loses them), the
// Manager reports one adapter in this machine's screen mode and no hardware capabilities.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.DirectX.Direct3D
{
    public enum Format { Unknown = 0, A8R8G8B8 = 21, X8R8G8B8 = 22 }
    public enum DepthFormat { D24S8 = 75, D16 = 80 }
    public enum PresentInterval { Default = 0, Immediate = unchecked((int)0x80000000) }
    public enum SwapEffect { Discard = 1 }
    public enum MultiSampleType { None = 0, NonMaskable = 1, TwoSamples = 2, FourSamples = 4 }
    public enum DeviceType { Hardware = 1 }
    [Flags] public enum CreateFlags { PureDevice = 0x10, SoftwareVertexProcessing = 0x20, HardwareVertexProcessing = 0x40 }
    [Flags] public enum Usage { None = 0, RenderTarget = 1 }
    public enum ResourceType { Surface = 1, Volume = 2, Textures = 3, VolumeTexture = 4, CubeTexture = 5 }
    public enum TextureFilter { None = 0, Point = 1, Linear = 2 }
    public enum FogMode { None = 0, Exp = 1, Exp2 = 2, Linear = 3 }
    public enum LightType { Point = 1, Spot = 2, Directional = 3 }
    [Flags] public enum VertexFormats { None = 0, Position = 2, Normal = 0x10, Texture1 = 0x100 }
    public enum DeclarationType { Float2 = 1, Float3 = 2, Unused = 17 }
    public enum DeclarationMethod { Default = 0 }
    public enum DeclarationUsage { Position = 0, Normal = 3, TextureCoordinate = 5, Tangent = 6, BiNormal = 7 }

    public class PresentParameters
    {
        public int BackBufferCount, BackBufferWidth, BackBufferHeight;
        public bool Windowed, EnableAutoDepthStencil;
        public Format BackBufferFormat;
        public DepthFormat AutoDepthStencilFormat;
        public PresentInterval PresentationInterval;
        public SwapEffect SwapEffect;
        public MultiSampleType MultiSample;
    }

    public class Device : IDisposable
    {
        private PresentParameters presentParameters;
        public RenderStates RenderState { get; private set; }
        public Transforms Transform { get; private set; }
        public Samplers SamplerState { get; private set; }
        public Lights Lights { get; private set; }

        /// <summary>
        /// No device is created and the adapter, device type, window and flags are ignored, so this
        /// never fails as Direct3D can; only the first present parameters are used.
        /// </summary>
        public Device(int adapter, DeviceType deviceType, IntPtr renderWindowHandle, CreateFlags behaviorFlags, params PresentParameters[] presentationParameters)
        {
            Reset(presentationParameters);
        }

        /// <summary>Takes the new parameters and, as on a real device, the default states again.</summary>
        public void Reset(params PresentParameters[] presentationParameters)
        {
            presentParameters = presentationParameters[0];
            RenderState = new RenderStates { ZBufferEnable = presentParameters.EnableAutoDepthStencil };
            Transform = new Transforms();
            SamplerState = new Samplers();
            Lights = new Lights();
        }

        public void Dispose() { }
    }

    public class RenderStates
    {
        public bool Lighting = true, ZBufferEnable, SpecularEnable, FogEnable;
        public FogMode FogTableMode, FogVertexMode;
        public Color FogColor;
        public float FogStart, FogEnd = 1, FogDensity = 1;
    }

    public class Transforms
    {
        public Matrix World = Matrix.Identity, World1 = Matrix.Identity, World2 = Matrix.Identity, World3 = Matrix.Identity;
        public Matrix View = Matrix.Identity, Projection = Matrix.Identity;
    }

    public class Sampler
    {
        public TextureFilter MagFilter = TextureFilter.Point, MinFilter = TextureFilter.Point;
    }

    public class Samplers
    {
        private readonly Dictionary<int, Sampler> stages = new Dictionary<int, Sampler>();
        public Sampler this[int index]
        {
            get
            {
                if (!stages.ContainsKey(index)) stages[index] = new Sampler();
                return stages[index];
            }
        }
    }

    public class Light
    {
        public LightType Type;
        public Vector3 Direction;
        public Color Diffuse, Specular;
        public bool Enabled;
        /// <summary>The light's fields are the device's state already: nothing more to send.</summary>
        public void Update() { }
    }

    public class Lights
    {
        private readonly Dictionary<int, Light> lights = new Dictionary<int, Light>();
        public Light this[int index]
        {
            get
            {
                if (!lights.ContainsKey(index)) lights[index] = new Light();
                return lights[index];
            }
        }
    }

    public struct DisplayMode
    {
        public int Width, Height, RefreshRate;
        public Format Format;
    }

    public class AdapterDetails
    {
        public string Description;
    }

    public class AdapterInformation
    {
        public AdapterDetails Information;
        public ReadOnlyCollection<DisplayMode> SupportedDisplayModes;
    }

    public class DeviceCaps
    {
        public bool SupportsHardwareTransformAndLight, SupportsPureDevice;
    }

    public class RasterCaps
    {
        public bool SupportsFogTable, SupportsFogVertex;
    }

    /// <summary>No hardware: nothing supported, no point sprites, shader versions 0.0.</summary>
    public class Caps
    {
        public DeviceCaps DeviceCaps = new DeviceCaps();
        public RasterCaps RasterCaps = new RasterCaps();
        public float MaxPointSize;
        public Version VertexShaderVersion = new Version(0, 0), PixelShaderVersion = new Version(0, 0);
    }

    public static class Manager
    {
        private static ReadOnlyCollection<AdapterInformation> adapters;

        /// <summary>One adapter: the primary screen, in its present size (32-bit colour; refresh rate unknown, 0).</summary>
        public static ReadOnlyCollection<AdapterInformation> Adapters
        {
            get
            {
                if (adapters == null)
                {
                    Screen screen = Screen.PrimaryScreen;
                    DisplayMode mode = new DisplayMode { Width = screen.Bounds.Width, Height = screen.Bounds.Height, Format = Format.X8R8G8B8 };
                    adapters = Array.AsReadOnly(new[] { new AdapterInformation {
                        Information = new AdapterDetails { Description = "Direct3D stand-in on " + screen.DeviceName },
                        SupportedDisplayModes = Array.AsReadOnly(new[] { mode }) } });
                }
                return adapters;
            }
        }

        /// <summary>
        /// The adapter and device type are ignored: every call gives a new Caps with nothing
        /// supported.
        /// </summary>
        public static Caps GetDeviceCaps(int adapter, DeviceType deviceType) { return new Caps(); }

        /// <summary>A format is usable on an adapter that runs in that display format.</summary>
        public static bool CheckDeviceFormat(int adapter, DeviceType deviceType, Format adapterFormat, Usage usage, ResourceType resourceType, DepthFormat checkFormat)
        {
            // Usage, resource type and checkFormat are not looked at, so any depth format passes
            // on adapter 0 when adapterFormat is X8R8G8B8, whereas Direct3D checks checkFormat
            // itself.
            return adapter < Adapters.Count && Adapters[adapter].SupportedDisplayModes[0].Format == adapterFormat;
        }

        /// <summary>Nothing is multisampled.</summary>
        public static bool CheckDeviceMultiSampleType(int adapter, DeviceType deviceType, Format surfaceFormat, bool windowed, MultiSampleType multiSampleType)
        {
            return multiSampleType == MultiSampleType.None;
        }
    }

    public struct VertexElement
    {
        public short Stream, Offset;
        public DeclarationType DeclarationType;
        public DeclarationMethod DeclarationMethod;
        public DeclarationUsage DeclarationUsage;
        public byte UsageIndex;

        public VertexElement(short stream, short offset, DeclarationType declType, DeclarationMethod declMethod, DeclarationUsage declUsage, byte usageIndex)
        {
            Stream = stream; Offset = offset; DeclarationType = declType; DeclarationMethod = declMethod; DeclarationUsage = declUsage; UsageIndex = usageIndex;
        }

        public static readonly VertexElement VertexDeclarationEnd = new VertexElement(0xFF, 0, DeclarationType.Unused, DeclarationMethod.Default, 0, 0);
    }
}
