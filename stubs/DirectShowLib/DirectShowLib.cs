// Stand-in for DirectShowLib, the .NET binding of DirectShow (COM), which no registry serves and
// which has no runtime here. Only the members that AudioPlayer (Dalvidor.Domotica) calls. The audio device is not
// rebuilt: the filter graph "plays" a file for its length, on a clock, without sound. The length is
// read from a WAV header; any other file counts as 128 kbit/s (the usual MP3 rate).
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace DirectShowLib
{
    public enum FilterState { Stopped = 0, Paused = 1, Running = 2 }

    public enum EventCode { Complete = 0x01 }

    [Flags]
    public enum AMSeekingSeekingFlags { NoPositioning = 0, AbsolutePositioning = 1, RelativePositioning = 2 }

    /// <summary>A 64-bit position in 100 ns units, passed by reference.</summary>
    [StructLayout(LayoutKind.Sequential)]
    public class DsLong
    {
        private long Value;
        public DsLong(long Value) { this.Value = Value; }
        public long ToInt64() { return Value; }
    }

    public interface IGraphBuilder { int RenderFile(string lpcwstrFile, string lpcwstrPlayList); }

    public interface IMediaControl
    {
        int Run();
        int Pause();
        int Stop();
        int StopWhenReady();
        int GetState(int msTimeout, out FilterState pfs);
    }

    public interface IMediaEventEx
    {
        int GetEvent(out EventCode lEventCode, out IntPtr lParam1, out IntPtr lParam2, int msTimeout);
        int FreeEventParams(EventCode lEvCode, IntPtr lParam1, IntPtr lParam2);
        int SetNotifyWindow(IntPtr hwnd, int lMsg, IntPtr lInstanceData);
    }

    public interface IMediaSeeking
    {
        int SetPositions(DsLong pCurrent, AMSeekingSeekingFlags dwCurrentFlags, DsLong pStop, AMSeekingSeekingFlags dwStopFlags);
        int GetAvailable(out long pEarliest, out long pLatest);
        int GetPositions(out long pCurrent, out long pStop);
    }

    public interface IMediaPosition
    {
        int get_Rate(out double pdRate);
        int put_Rate(double dRate);
    }

    public interface IBasicAudio
    {
        int put_Volume(int lVolume);
        int get_Volume(out int plVolume);
    }

    /// <summary>The filter graph (CLSID_FilterGraph): one rendered file, its clock and its volume.</summary>
    [Guid("e436ebb3-524f-11ce-9f53-0020af0ba770")]
    public class FilterGraph : IGraphBuilder, IMediaControl, IMediaEventEx, IMediaSeeking, IMediaPosition, IBasicAudio
    {
        const int E_ABORT = unchecked((int)0x80004004), E_FAIL = unchecked((int)0x80004005);
        readonly object sync = new object();
        readonly Stopwatch clock = new Stopwatch();
        FilterState state = FilterState.Stopped;
        long length, start, stop;
        double rate = 1;
        int volume;
        bool rendered, completeSent;

        public int RenderFile(string lpcwstrFile, string lpcwstrPlayList)
        {
            // No filters are built, unlike DirectShow: a missing file gives the file-not-found
            // HRESULT, and the playlist argument is ignored.
            if (!File.Exists(lpcwstrFile)) return unchecked((int)0x80070002);
            length = Length(lpcwstrFile);
            stop = length;
            rendered = true;
            return 0;
        }

        /// <summary>Length in 100 ns units: a WAV's data chunk over its byte rate, else the size at 128 kbit/s.</summary>
        static long Length(string file)
        {
            using (var r = new BinaryReader(File.OpenRead(file)))
            {
                long size = r.BaseStream.Length;
                if (size >= 12 && Encoding.ASCII.GetString(r.ReadBytes(4)) == "RIFF" && Encoding.ASCII.GetString(r.ReadBytes(8), 4, 4) == "WAVE")
                {
                    int byteRate = 0;
                    while (r.BaseStream.Position + 8 <= size)
                    {
                        string id = Encoding.ASCII.GetString(r.ReadBytes(4));
                        uint len = r.ReadUInt32();
                        long next = r.BaseStream.Position + len + (len & 1);
                        if (id == "fmt ") { r.ReadBytes(8); byteRate = r.ReadInt32(); }
                        else if (id == "data" && byteRate > 0) return len * 10000000L / byteRate;
                        r.BaseStream.Position = next;
                    }
                }
                // A 1,600,000-byte MP3 thus lasts 1,000,000,000 units (100 s), whatever its real
                // bit rate.
                return size * 8 * 10000000L / 128000;
            }
        }

        /// <summary>Current position: where the clock started plus the time run at the rate, up to the stop.</summary>
        long Position { get { return Math.Min(stop, start + (long)(clock.Elapsed.Ticks * rate)); } }

        void Rebase(long position) { start = position; if (clock.IsRunning) clock.Restart(); else clock.Reset(); }

        public int Run()
        {
            if (!rendered) return E_FAIL;
            lock (sync) { state = FilterState.Running; completeSent = false; clock.Start(); }
            return 0;
        }

        public int Pause()
        {
            if (!rendered) return E_FAIL;
            lock (sync) { Rebase(Position); clock.Stop(); state = FilterState.Paused; }
            return 0;
        }

        public int Stop()
        {
            lock (sync) { Rebase(Position); clock.Stop(); state = FilterState.Stopped; }
            return 0;
        }

        public int StopWhenReady() { return Stop(); }

        public int GetState(int msTimeout, out FilterState pfs) { pfs = state; return 0; }

        /// <summary>
        /// This ignores msTimeout, where DirectShow waits for an event. It gives E_ABORT unless
        /// Running at the stop position, and EC_COMPLETE only once until the next Run or
        /// SetPositions.
        /// </summary>
        public int GetEvent(out EventCode lEventCode, out IntPtr lParam1, out IntPtr lParam2, int msTimeout)
        {
            lParam1 = lParam2 = IntPtr.Zero;
            lEventCode = EventCode.Complete;
            lock (sync)
            {
                if (state != FilterState.Running || completeSent || Position < stop) return E_ABORT;
                completeSent = true;
            }
            return 0;
        }

        public int FreeEventParams(EventCode lEvCode, IntPtr lParam1, IntPtr lParam2) { return 0; }

        /// <summary>
        /// No window message is ever posted, unlike DirectShow, so the end is only seen by polling
        /// GetEvent.
        /// </summary>
        public int SetNotifyWindow(IntPtr hwnd, int lMsg, IntPtr lInstanceData) { return 0; }

        public int SetPositions(DsLong pCurrent, AMSeekingSeekingFlags dwCurrentFlags, DsLong pStop, AMSeekingSeekingFlags dwStopFlags)
        {
            lock (sync)
            {
                // Only AbsolutePositioning is acted on; RelativePositioning, which DirectShow
                // applies, changes nothing here.
                if ((dwStopFlags & AMSeekingSeekingFlags.AbsolutePositioning) != 0 && pStop != null) stop = Math.Min(length, pStop.ToInt64());
                if ((dwCurrentFlags & AMSeekingSeekingFlags.AbsolutePositioning) != 0 && pCurrent != null) Rebase(Math.Max(0, Math.Min(stop, pCurrent.ToInt64())));
                completeSent = false;
            }
            return 0;
        }

        public int GetAvailable(out long pEarliest, out long pLatest) { pEarliest = 0; pLatest = length; return 0; }

        public int GetPositions(out long pCurrent, out long pStop)
        {
            lock (sync) { pCurrent = Position; pStop = stop; }
            return 0;
        }

        public int get_Rate(out double pdRate) { pdRate = rate; return 0; }

        public int put_Rate(double dRate)
        {
            if (dRate <= 0) return E_FAIL;
            lock (sync) { Rebase(Position); rate = dRate; }
            return 0;
        }

        /// <summary>
        /// Any value is kept as given, with no sound; DirectShow rejects values outside -10000 to 0
        /// (hundredths of a decibel).
        /// </summary>
        public int put_Volume(int lVolume) { volume = lVolume; return 0; }

        public int get_Volume(out int plVolume) { plVolume = volume; return 0; }
    }
}
