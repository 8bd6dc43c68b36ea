// Stand-in for Managed DirectX 1.1 (see DirectX.cs). This file: textures, surfaces and the
// Direct3DX helpers. Textures keep their pixels in memory (32 bits each, rows top to bottom) and
// a lock hands out a real array of them, written back on unlock; TextureLoader reads images with
// System.Drawing; Effect reads the effect file's techniques, passes and top-level parameters.
// Nothing is drawn: Sprite and Font only measure, RenderToSurface only records its scene.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Microsoft.DirectX.Direct3D
{
    public enum Pool { Default = 0, Managed = 1 }
    [Flags] public enum Filter { None = 1 }
    [Flags] public enum LockFlags { None = 0, Discard = 0x2000 }
    public enum CubeMapFace { PositiveX = 0, NegativeX = 1, PositiveY = 2, NegativeY = 3, PositiveZ = 4, NegativeZ = 5 }
    [Flags] public enum ShaderFlags { None = 0 }
    /// <summary>The values of the Win32 DT_ flags, which TextFormatFlags shares.</summary>
    [Flags] public enum DrawTextFormat { Left = 0, Top = 0, Center = 1, Right = 2, VerticalCenter = 4, Bottom = 8, WordBreak = 0x10, SingleLine = 0x20, NoClip = 0x100 }

    public abstract class BaseTexture : IDisposable
    {
        internal int Width, Height;

        /// <summary>The pixels of one level and face: Width x Height halved per level, 4 bytes each.</summary>
        internal static byte[][] Levels(int width, int height, int count)
        {
            // count 0 asks for the whole chain, down to 1 x 1.
            var levels = new List<byte[]> { new byte[width * height * 4] };
            while (count == 0 ? width > 1 || height > 1 : levels.Count < count)
            {
                width = Math.Max(1, width / 2);
                height = Math.Max(1, height / 2);
                levels.Add(new byte[width * height * 4]);
            }
            return levels.ToArray();
        }

        /// <summary>A new array of typeLock with the given ranks, holding the pixels unless Discard.</summary>
        internal static Array Lock(byte[] pixels, Type typeLock, LockFlags flags, int[] ranks)
        {
            Array locked = Array.CreateInstance(typeLock, ranks);
            if ((flags & LockFlags.Discard) == 0) Copy(pixels, locked, true);
            return locked;
        }

        internal static void Copy(byte[] pixels, Array locked, bool toArray)
        {
            GCHandle pinned = GCHandle.Alloc(locked, GCHandleType.Pinned);
            try
            {
                int length = Math.Min(pixels.Length, locked.Length * Marshal.SizeOf(locked.GetType().GetElementType()));
                if (toArray) Marshal.Copy(pixels, 0, pinned.AddrOfPinnedObject(), length);
                else Marshal.Copy(pinned.AddrOfPinnedObject(), pixels, 0, length);
            }
            finally { pinned.Free(); }
        }

        public void Dispose() { }
    }

    public class Texture : BaseTexture
    {
        internal readonly byte[][] Pixels;
        private readonly Dictionary<int, Array> locked = new Dictionary<int, Array>();
        private readonly Dictionary<int, Rectangle> regions = new Dictionary<int, Rectangle>();

        public Texture(Device device, int width, int height, int numLevels, Usage usage, Format format, Pool pool)
        {
            Width = width; Height = height;
            Pixels = Levels(width, height, numLevels);
        }

        public Surface GetSurfaceLevel(int level) { return new Surface(this, level); }

        public Array LockRectangle(Type typeLock, int level, LockFlags flags, params int[] ranks)
        {
            return locked[level] = Lock(Pixels[level], typeLock, flags, ranks);
        }

        /// <summary>Locks only rect of the level; its rows are copied out and written back on unlock.</summary>
        public Array LockRectangle(Type typeLock, int level, Rectangle rect, LockFlags flags, params int[] ranks)
        {
            regions[level] = rect;
            return locked[level] = Lock(Region(level, rect, null), typeLock, flags, ranks);
        }

        public void UnlockRectangle(int level)
        {
            Rectangle rect;
            if (regions.TryGetValue(level, out rect))
            {
                byte[] part = new byte[rect.Width * rect.Height * 4];
                Copy(part, locked[level], false);
                Region(level, rect, part);
                regions.Remove(level);
            }
            else Copy(Pixels[level], locked[level], false);
            locked.Remove(level);
        }

        /// <summary>Reads rect of the level into a new buffer, or writes part into it when given.</summary>
        private byte[] Region(int level, Rectangle rect, byte[] part)
        {
            int stride = Math.Max(1, Width >> level) * 4, row = rect.Width * 4;
            bool read = part == null;
            if (read) part = new byte[rect.Height * row];
            for (int y = 0; y < rect.Height; y++)
            {
                int at = (rect.Y + y) * stride + rect.X * 4;
                if (read) Buffer.BlockCopy(Pixels[level], at, part, y * row, row);
                else Buffer.BlockCopy(part, y * row, Pixels[level], at, row);
            }
            return part;
        }
    }

    public class CubeTexture : BaseTexture
    {
        internal readonly byte[][][] Faces = new byte[6][][];
        private readonly Dictionary<int, Array> locked = new Dictionary<int, Array>();

        internal CubeTexture(int edgeLength, int levels)
        {
            Width = Height = edgeLength;
            for (int f = 0; f < 6; f++) Faces[f] = Levels(edgeLength, edgeLength, levels);
        }

        public Array LockRectangle(Type typeLock, CubeMapFace face, int level, LockFlags flags, params int[] ranks)
        {
            return locked[(int)face * 100 + level] = Lock(Faces[(int)face][level], typeLock, flags, ranks);
        }

        public void UnlockRectangle(CubeMapFace face, int level)
        {
            Copy(Faces[(int)face][level], locked[(int)face * 100 + level], false);
            locked.Remove((int)face * 100 + level);
        }
    }

    /// <summary>One slice deep when loaded from a picture.</summary>
    public class VolumeTexture : BaseTexture
    {
        internal readonly byte[] Pixels;
        internal VolumeTexture(byte[] pixels, int width, int height) { Pixels = pixels; Width = width; Height = height; }

        /// <summary>Boxes are never locked through this stand-in, so nothing is written back.</summary>
        public void UnlockBox(int level) { }
    }

    public class Surface : IDisposable
    {
        internal readonly BaseTexture Texture;
        internal readonly int Level;
        internal Surface(BaseTexture texture, int level) { Texture = texture; Level = level; }

        /// <summary>The pixels belong to the texture, so there is nothing of its own to release.</summary>
        public void Dispose() { }
    }

    public struct Viewport
    {
        public int Width, Height;
    }

    public static class TextureLoader
    {
        public static Texture FromFile(Device device, string srcFile)
        {
            return FromFile(device, srcFile, 0, 0, 1, Usage.None, Format.Unknown, Pool.Managed, Filter.None, Filter.None, 0);
        }

        public static Texture FromStream(Device device, Stream stream, int readBytes)
        {
            byte[] data = new byte[readBytes];
            int read = 0, n;
            while (read < readBytes && (n = stream.Read(data, read, readBytes - read)) > 0) read += n;
            return Load(device, new MemoryStream(data, 0, read), 0, 0, 0);
        }

        /// <summary>Width and height 0 take the picture's size; pixels equal to colorKey (ARGB) become transparent black.</summary>
        public static Texture FromFile(Device device, string srcFile, int width, int height, int mipLevels, Usage usage, Format format, Pool pool, Filter filter, Filter mipFilter, int colorKey)
        {
            return Load(device, new MemoryStream(File.ReadAllBytes(srcFile)), width, height, colorKey);
        }

        /// <summary>The picture on each of the six faces.</summary>
        public static CubeTexture FromCubeFile(Device device, string srcFile)
        {
            Texture picture = FromFile(device, srcFile);
            int edge = Math.Min(picture.Width, picture.Height);
            Texture square = FromFile(device, srcFile, edge, edge, 1, Usage.None, Format.Unknown, Pool.Managed, Filter.None, Filter.None, 0);
            CubeTexture cube = new CubeTexture(edge, 1);
            foreach (byte[][] face in cube.Faces) square.Pixels[0].CopyTo(face[0], 0);
            return cube;
        }

        public static VolumeTexture FromVolumeFile(Device device, string srcFile)
        {
            Texture picture = FromFile(device, srcFile);
            return new VolumeTexture(picture.Pixels[0], picture.Width, picture.Height);
        }

        private static Texture Load(Device device, Stream stream, int width, int height, int colorKey)
        {
            using (Bitmap file = new Bitmap(stream))
            using (Bitmap picture = new Bitmap(file, width == 0 ? file.Width : width, height == 0 ? file.Height : height))
            {
                Texture texture = new Texture(device, picture.Width, picture.Height, 1, Usage.None, Format.A8R8G8B8, Pool.Managed);
                BitmapData bits = picture.LockBits(new Rectangle(Point.Empty, picture.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                int[] argb = new int[picture.Width * picture.Height];
                for (int y = 0; y < picture.Height; y++)
                    Marshal.Copy(bits.Scan0 + y * bits.Stride, argb, y * picture.Width, picture.Width);
                picture.UnlockBits(bits);
                if (colorKey != 0)
                    for (int i = 0; i < argb.Length; i++) if (argb[i] == colorKey) argb[i] = 0;
                Buffer.BlockCopy(argb, 0, texture.Pixels[0], 0, argb.Length * 4);
                return texture;
            }
        }
    }

    /// <summary>Records the surface and viewport of the scene between BeginScene and EndScene.</summary>
    public class RenderToSurface : IDisposable
    {
        private Surface target;
        private Viewport viewport;

        public RenderToSurface(Device device, int width, int height, Format format, bool depthStencil, DepthFormat depthStencilFormat) { }

        public void BeginScene(Surface surface, Viewport viewport) { target = surface; this.viewport = viewport; }
        public void EndScene(Filter mipFilter) { target = null; }
        public void Dispose() { }
    }

    public class Sprite : IDisposable
    {
        public Sprite(Device device) { }
        /// <summary>Nothing is rendered.</summary>
        public void Draw(BaseTexture srcTexture, Vector3 center, Vector3 position, int color) { }
        public void Dispose() { }
    }

    /// <summary>Renders nothing; DrawText answers the height of the text, as Direct3DX does.</summary>
    public class Font : IDisposable
    {
        private readonly System.Drawing.Font font;
        public Font(Device device, System.Drawing.Font font) { this.font = font; }

        public int DrawText(Sprite sprite, string text, int x, int y, Color color)
        {
            return TextRenderer.MeasureText(text, font).Height;
        }

        public int DrawText(Sprite sprite, string text, Rectangle rect, DrawTextFormat format, Color color)
        {
            return TextRenderer.MeasureText(text, font, rect.Size, (TextFormatFlags)format).Height;
        }

        public void Dispose() { }
    }

    public class EffectHandle
    {
        internal readonly string Name, Semantic;
        internal readonly int Passes;
        internal EffectHandle(string name, string semantic, int passes) { Name = name; Semantic = semantic; Passes = passes; }
    }

    public struct EffectDescription
    {
        public int Parameters, Techniques;
    }

    public struct ParameterDescription
    {
        public string Name, Semantic;
    }

    /// <summary>
    /// An effect file as text: its techniques (with their passes) and the parameters declared
    /// outside any block. Values set are kept by parameter; no shader is compiled or run.
    /// </summary>
    public class Effect : IDisposable
    {
        private readonly List<EffectHandle> techniques = new List<EffectHandle>(), parameters = new List<EffectHandle>();
        private readonly Dictionary<EffectHandle, object> values = new Dictionary<EffectHandle, object>();
        private int pass = -1;
        public EffectHandle Technique { get; set; }

        private Effect(string source)
        {
            // Comments out, keeping every other character where it is.
            source = Regex.Replace(source, @"//[^\n]*|/\*.*?\*/", m => new string(' ', m.Length), RegexOptions.Singleline);
            int[] depth = new int[source.Length + 1];
            for (int i = 0; i < source.Length; i++)
                depth[i + 1] = depth[i] + (source[i] == '{' ? 1 : source[i] == '}' ? -1 : 0);
            foreach (Match m in Regex.Matches(source, @"\btechnique\w*\s+(\w+)\s*(?:<[^>]*>\s*)?\{"))
            {
                if (depth[m.Index] != 0) continue;
                int end = m.Index + m.Length;
                while (end < source.Length && depth[end + 1] > 0) end++;
                int passes = 0;
                foreach (Match p in Regex.Matches(source.Substring(m.Index + m.Length, end - m.Index - m.Length), @"\bpass\b"))
                    if (depth[m.Index + m.Length + p.Index] == 1) passes++;
                techniques.Add(new EffectHandle(m.Groups[1].Value, null, passes));
            }
            foreach (Match m in Regex.Matches(source, @"(?m)^\s*(?:(?:uniform|shared|static|const|extern)\s+)*(\w+)\s+(\w+)\s*(?:\[[^\]]*\])?\s*(?::\s*(\w+))?\s*(?=[=;<])"))
                if (depth[m.Index] == 0 && m.Groups[1].Value != "struct")
                    parameters.Add(new EffectHandle(m.Groups[2].Value, m.Groups[3].Success ? m.Groups[3].Value : null, 0));
        }

        /// <summary>A file that cannot be read comes back as compilationErrors, with no effect.</summary>
        public static Effect FromFile(Device device, string sourceDataFile, object preprocessorDefines, object includeFile, string skipConstants, ShaderFlags flags, object pool, out string compilationErrors)
        {
            compilationErrors = "";
            try { return new Effect(File.ReadAllText(sourceDataFile)); }
            catch (IOException e) { compilationErrors = e.Message; return null; }
        }

        public static Effect FromFile(Device device, string sourceDataFile, object includeFile, string skipConstants, ShaderFlags flags, object pool)
        {
            return new Effect(File.ReadAllText(sourceDataFile));
        }

        public EffectHandle GetTechnique(int index) { return index < techniques.Count ? techniques[index] : null; }
        public EffectHandle GetTechnique(string name) { return techniques.Find(t => t.Name == name); }
        public EffectHandle GetParameter(EffectHandle parameter, int index) { return index < parameters.Count ? parameters[index] : null; }
        public EffectHandle GetParameter(EffectHandle parameter, string name) { return parameters.Find(p => p.Name == name); }

        public EffectHandle GetParameterBySemantic(EffectHandle parameter, string semantic)
        {
            return parameters.Find(p => string.Equals(p.Semantic, semantic, StringComparison.OrdinalIgnoreCase));
        }

        public EffectDescription Description
        {
            get { return new EffectDescription { Parameters = parameters.Count, Techniques = techniques.Count }; }
        }

        public ParameterDescription GetParameterDescription(EffectHandle parameter)
        {
            return new ParameterDescription { Name = parameter.Name, Semantic = parameter.Semantic };
        }

        public void SetValue(EffectHandle parameter, object value) { values[parameter] = value; }

        /// <summary>Values are kept as they are set: nothing is pending.</summary>
        public void CommitChanges() { }

        /// <summary>Returns the number of passes of the active technique.</summary>
        public int Begin(int flags) { return Technique.Passes; }
        public void BeginPass(int pass) { this.pass = pass; }
        public void EndPass() { pass = -1; }
        public void End() { }
        public void Dispose() { }
    }
}
