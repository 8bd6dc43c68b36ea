// Stand-in for the libraries AForge.Video and AForge.Video.DirectShow, which are not served, and for
// DirectShow, which is not here: only the members that AnalogCam uses. The video capture devices
// are the ones the environment variable AFORGE_VIDEO_DEVICES lists, by name, separated by ';'
// (none when it is not set). A started device generates its frames itself: each frame is filled
// with the colour of the crossbar input it comes from (Palette, input 0 when none is set).
using System;
using System.Collections;
using System.Drawing;
using System.Threading;

namespace AForge.Video
{
    public delegate void NewFrameEventHandler(object sender, NewFrameEventArgs eventArgs);

    public class NewFrameEventArgs : EventArgs
    {
        public NewFrameEventArgs(Bitmap frame) { Frame = frame; }
        // Disposed once the handlers return: a handler that keeps it makes a copy.
        public Bitmap Frame { get; private set; }
    }
}

namespace AForge.Video.DirectShow
{
    public static class FilterCategory
    {
        public static readonly Guid VideoInputDevice = new Guid("860BB310-5D01-11d0-BD3B-00A0C911CE86");
    }

    public class FilterInfo
    {
        public FilterInfo(string name, string monikerString) { Name = name; MonikerString = monikerString; }
        public string Name { get; private set; }
        public string MonikerString { get; private set; }
    }

    public class FilterInfoCollection : ReadOnlyCollectionBase
    {
        public const string DevicesVariable = "AFORGE_VIDEO_DEVICES";
        public const string MonikerPrefix = "@device:stub:";

        public FilterInfoCollection(Guid category)
        {
            if (category != FilterCategory.VideoInputDevice) return;
            string[] names = (Environment.GetEnvironmentVariable(DevicesVariable) ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < names.Length; i++)
                InnerList.Add(new FilterInfo(names[i].Trim(), MonikerPrefix + i + ":" + names[i].Trim()));
        }

        public FilterInfo this[int index] { get { return (FilterInfo)InnerList[index]; } }
    }

    public class VideoCapabilities
    {
        public VideoCapabilities(int width, int height) { FrameSize = new Size(width, height); MaxFrameRate = 25; }
        public Size FrameSize { get; private set; }
        public int MaxFrameRate { get; private set; }
    }

    public class VideoCaptureDevice
    {
        // Fill colour of the frames of crossbar inputs 0 to 3.
        public static readonly Color[] Palette = { Color.Red, Color.Lime, Color.Blue, Color.Yellow };

        private readonly string name;
        private Thread thread;
        private readonly ManualResetEvent stopEvent = new ManualResetEvent(false);

        public event NewFrameEventHandler NewFrame;

        public VideoCaptureDevice(string monikerString)
        {
            if (monikerString == null || !monikerString.StartsWith(FilterInfoCollection.MonikerPrefix))
                throw new ArgumentException("No such video capture device: " + monikerString);
            name = monikerString.Substring(monikerString.IndexOf(':', FilterInfoCollection.MonikerPrefix.Length) + 1);
            DesiredFrameRate = 25;
        }

        // The frame sizes every generated device offers.
        public VideoCapabilities[] VideoCapabilities
        {
            get { return new[] { new VideoCapabilities(320, 240), new VideoCapabilities(640, 480), new VideoCapabilities(720, 576), new VideoCapabilities(720, 480) }; }
        }

        public Size DesiredFrameSize { get; set; }
        public int DesiredFrameRate { get; set; }
        // Crossbar input routed to the capture from now on.
        public int SetCrossBarChannel { get; set; }

        public bool IsRunning { get { return thread != null && thread.IsAlive; } }

        public void Start()
        {
            if (IsRunning) return;
            stopEvent.Reset();
            thread = new Thread(WorkerThread) { IsBackground = true, Name = "VideoCaptureDevice " + name };
            thread.Start();
        }

        public void SignalToStop() { stopEvent.Set(); }

        public void WaitForStop()
        {
            if (thread != null && thread != Thread.CurrentThread) thread.Join();
        }

        public void Stop()
        {
            SignalToStop();
            WaitForStop();
        }

        private void WorkerThread()
        {
            Size size = DesiredFrameSize.IsEmpty ? new Size(320, 240) : DesiredFrameSize;
            int interval = 1000 / Math.Max(DesiredFrameRate, 1);
            while (!stopEvent.WaitOne(0))
            {
                int input = SetCrossBarChannel;
                using (Bitmap frame = new Bitmap(size.Width, size.Height))
                {
                    using (Graphics g = Graphics.FromImage(frame))
                    {
                        g.Clear(Palette[((input % Palette.Length) + Palette.Length) % Palette.Length]);
                    }
                    NewFrameEventHandler handler = NewFrame;
                    if (handler != null) handler(this, new NewFrameEventArgs(frame));
                }
                stopEvent.WaitOne(interval);
            }
        }
    }
}
