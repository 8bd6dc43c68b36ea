// Stand-in for two Windows-only libraries that no registry serves: AviFile (reading AVI files
// through avifil32: AviManager, VideoStream, AviPlayer) and AForge.Video.VFW (AVIWriter, writing
// them through a VFW compressor). Only the members that the project calls. The files are plain RIFF
// AVI with one video stream of JPEG pictures ('00dc' chunks, MJPG) and an idx1 index, so other
// players open them too; System.Drawing encodes and decodes the pictures.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;

// The FFmpeg stand-in reads the same files' packets through VideoStream.Dati.
[assembly: InternalsVisibleTo("Tao.FFmpeg")]

namespace AForge.Video.VFW
{
    /// <summary>Writes an AVI file: Open, AddFrame for each picture, Close (index and lengths).</summary>
    public class AVIWriter : IDisposable
    {
        private static readonly ImageCodecInfo jpeg = ImageCodecInfo.GetImageEncoders().First(c => c.FormatID == ImageFormat.Jpeg.Guid);
        private readonly string codec;
        private FileStream file;
        private BinaryWriter w;
        private int width, height, maxSize;
        private long moviStart;
        private readonly List<int[]> index = new List<int[]>();

        /// <summary>codec: the compressor's FourCC, written as the stream's handler.</summary>
        public AVIWriter(string codec)
        {
            this.codec = codec;
            FrameRate = 25;
            Quality = -1;
        }

        /// <summary>JPEG quality of the pictures, 1 to 100; any other value leaves the encoder's own.</summary>
        public int Quality { get; set; }

        /// <summary>Frames a second, fixed when the file is opened.</summary>
        public int FrameRate { get; set; }

        public void Open(string fileName, int width, int height)
        {
            Close();
            this.width = width;
            this.height = height;
            maxSize = 0;
            index.Clear();
            file = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite, FileShare.Read);
            w = new BinaryWriter(file);
            int rate = Math.Max(FrameRate, 1);
            // RIFF 'AVI ' { LIST 'hdrl' { avih, LIST 'strl' { strh, strf } }, LIST 'movi' { 00dc... }, idx1 };
            // the sizes and counts left 0 here are written by Close at the offsets it names.
            Fourcc("RIFF"); w.Write(0); Fourcc("AVI ");
            Fourcc("LIST"); w.Write(192); Fourcc("hdrl");
            Fourcc("avih"); w.Write(56);
            w.Write(1000000 / rate); w.Write(0); w.Write(0); w.Write(0x10); // µs a frame, bytes/s, padding, AVIF_HASINDEX
            w.Write(0); w.Write(0); w.Write(1); w.Write(0); // frames (48), initial frames, streams, buffer (60)
            w.Write(width); w.Write(height); w.Write(new byte[16]);
            Fourcc("LIST"); w.Write(116); Fourcc("strl");
            Fourcc("strh"); w.Write(56);
            Fourcc("vids"); Fourcc(codec); w.Write(0); w.Write(0); w.Write(0); // flags, priority and language, initial frames
            w.Write(1); w.Write(rate); w.Write(0); w.Write(0); // scale, rate, start, length (140)
            w.Write(0); w.Write(-1); w.Write(0); // buffer (144), quality, sample size
            w.Write((short)0); w.Write((short)0); w.Write((short)width); w.Write((short)height);
            Fourcc("strf"); w.Write(40);
            w.Write(40); w.Write(width); w.Write(height); w.Write((short)1); w.Write((short)24);
            Fourcc("MJPG"); w.Write(width * height * 3); w.Write(new byte[16]);
            Fourcc("LIST"); w.Write(0); moviStart = file.Position; Fourcc("movi");
        }

        public void AddFrame(Bitmap frame)
        {
            if (w == null) throw new IOException("The AVI file is not open.");
            if (frame.Width != width || frame.Height != height) throw new ArgumentException("The frame's size differs from the video's.");
            byte[] dati;
            using (var ms = new MemoryStream())
            {
                if (Quality >= 1 && Quality <= 100)
                {
                    using (var p = new EncoderParameters(1))
                    {
                        p.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)Quality);
                        frame.Save(ms, jpeg, p);
                    }
                }
                else
                {
                    frame.Save(ms, ImageFormat.Jpeg);
                }
                dati = ms.ToArray();
            }
            // idx1 offsets count from the 'movi' FourCC and point at the chunk's header.
            index.Add(new[] { (int)(file.Position - moviStart), dati.Length });
            Fourcc("00dc"); w.Write(dati.Length); w.Write(dati);
            if (dati.Length % 2 == 1) w.Write((byte)0);
            maxSize = Math.Max(maxSize, dati.Length);
        }

        public void Close()
        {
            if (w == null) return;
            long fineMovi = file.Position;
            Fourcc("idx1"); w.Write(index.Count * 16);
            foreach (int[] e in index)
            {
                Fourcc("00dc"); w.Write(0x10); w.Write(e[0]); w.Write(e[1]); // AVIIF_KEYFRAME
            }
            Scrivi(4, (int)(file.Position - 8));
            Scrivi(48, index.Count); Scrivi(60, maxSize);
            Scrivi(140, index.Count); Scrivi(144, maxSize);
            Scrivi(moviStart - 4, (int)(fineMovi - moviStart));
            w.Close();
            w = null;
            file = null;
        }

        public void Dispose()
        {
            Close();
        }

        private void Scrivi(long posizione, int valore)
        {
            file.Position = posizione;
            w.Write(valore);
        }

        private void Fourcc(string s)
        {
            w.Write(Encoding.ASCII.GetBytes((s + "    ").Substring(0, 4)));
        }
    }
}

namespace AviFile
{
    /// <summary>An AVI file opened for reading.</summary>
    public class AviManager
    {
        private readonly FileStream file;
        private VideoStream video;

        /// <summary>open: the file exists and is read (the only use the project makes).</summary>
        public AviManager(string fileName, bool open)
        {
            file = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
        }

        public VideoStream GetVideoStream()
        {
            return video ?? (video = new VideoStream(file));
        }

        public void Close()
        {
            file.Close();
        }
    }

    /// <summary>The video stream of an AVI file: its frames found through idx1, decoded one at a time.</summary>
    public class VideoStream
    {
        private readonly BinaryReader r;
        private readonly List<long> posizioni = new List<long>();
        private readonly List<int> lunghezze = new List<int>();

        internal VideoStream(FileStream file)
        {
            r = new BinaryReader(file);
            if (Fourcc() != "RIFF" || r.ReadInt32() == 0 || Fourcc() != "AVI ") throw new InvalidDataException("Not an AVI file.");
            long movi = 0;
            // A flat walk: the chunks inside hdrl and strl are read as they come; movi is skipped.
            while (file.Position + 8 <= file.Length)
            {
                string id = Fourcc();
                int size = r.ReadInt32();
                long inizio = file.Position;
                if (id == "LIST")
                {
                    if (Fourcc() != "movi") continue;
                    movi = inizio;
                }
                else if (id == "strh")
                {
                    file.Position = inizio + 20;
                    int scale = r.ReadInt32();
                    FrameRate = (double)r.ReadInt32() / Math.Max(scale, 1);
                }
                else if (id == "strf")
                {
                    r.ReadInt32();
                    Width = r.ReadInt32();
                    Height = Math.Abs(r.ReadInt32());
                }
                else if (id == "idx1")
                {
                    for (int i = 0; i < size / 16; i++)
                    {
                        string ck = Fourcc();
                        r.ReadInt32();
                        int offset = r.ReadInt32();
                        int len = r.ReadInt32();
                        if (ck.EndsWith("dc") || ck.EndsWith("db"))
                        {
                            posizioni.Add(movi + offset + 8);
                            lunghezze.Add(len);
                        }
                    }
                }
                file.Position = inizio + size + (size & 1);
            }
        }

        public int Width { get; private set; }
        public int Height { get; private set; }
        public double FrameRate { get; private set; }
        public int CountFrames { get { return posizioni.Count; } }

        /// <summary>The picture of frame position (0 is the first), a new bitmap the caller owns.</summary>
        public Bitmap GetBitmap(int position)
        {
            using (var ms = new MemoryStream(Dati(position)))
            using (var img = Image.FromStream(ms))
            {
                return new Bitmap(img);
            }
        }

        /// <summary>The JPEG picture of frame position as stored in its chunk.</summary>
        internal byte[] Dati(int position)
        {
            lock (r)
            {
                r.BaseStream.Position = posizioni[position];
                return r.ReadBytes(lunghezze[position]);
            }
        }

        public void Close()
        {
        }

        private string Fourcc()
        {
            return Encoding.ASCII.GetString(r.ReadBytes(4));
        }
    }

    public delegate void FrameEventHandler(object sender, Bitmap frame);

    /// <summary>
    /// Plays a video stream on its own thread: NewFrame with each picture from CurrentPosition to
    /// LastPosition (the bitmap is disposed when the handlers return), at the file's frame rate or,
    /// given the lines of its .idx (milliseconds from the start first), at the recorded times; then
    /// Stopped, also after Stop.
    /// </summary>
    public class AviPlayer
    {
        private readonly VideoStream stream;
        private readonly string[] tempi;
        private Thread thread;
        private volatile bool fermo;

        public event FrameEventHandler NewFrame;
        public event EventHandler Stopped;

        /// <summary>The two controls of the original are not drawn into here: pass Nothing.</summary>
        public AviPlayer(VideoStream stream, object pictureBox, object frameIndexFeedback, string[] videoinfo)
        {
            this.stream = stream;
            tempi = videoinfo;
        }

        public int CurrentPosition { get; private set; }
        public int LastPosition { get { return stream.CountFrames - 1; } }
        public int millisecondsPerFrame { get { return (int)(1000 / Math.Max(stream.FrameRate, 1)); } }
        public bool IsRunning { get { return thread != null && thread.IsAlive; } }

        public void Start()
        {
            fermo = false;
            thread = new Thread(Riproduci) { Name = "AviPlayer", IsBackground = true };
            thread.Start();
        }

        public void Stop()
        {
            fermo = true;
            if (thread != null && thread != Thread.CurrentThread) thread.Join();
        }

        private void Riproduci()
        {
            for (; CurrentPosition <= LastPosition && !fermo; CurrentPosition++)
            {
                var sw = Stopwatch.StartNew();
                using (Bitmap frame = stream.GetBitmap(CurrentPosition))
                {
                    var h = NewFrame;
                    if (h != null) h(this, frame);
                }
                long attesa = millisecondsPerFrame;
                if (tempi != null && CurrentPosition + 1 < tempi.Length) attesa = Ms(tempi[CurrentPosition + 1]) - Ms(tempi[CurrentPosition]);
                Thread.Sleep((int)Math.Max(attesa - sw.ElapsedMilliseconds, 0));
            }
            var s = Stopped;
            if (s != null) s(this, EventArgs.Empty);
        }

        private static long Ms(string riga)
        {
            double v;
            double.TryParse(riga.Trim().Split(' ')[0], NumberStyles.Float, CultureInfo.InvariantCulture, out v);
            return (long)v;
        }
    }
}
