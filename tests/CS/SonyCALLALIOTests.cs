using System;
using System.Runtime.InteropServices;
using System.Threading;
using Sony.CALLALIO.CGIWrapper;
using Sony.CALLALIO.CommonDef;
using Sony.CALLALIO.Core;
using Sony.CALLALIO.StreamLib;
using Xunit;

namespace DalvidorTests
{
    public class SonyCALLALIOTests
    {
        private static NETINFO Camera()
        {
            return new NETINFO { CamIpAddr = "127.0.0.1", CamIpVersion = IPVERSION.CALLALIO_IPVER_IPV4, CamPort = 80, User = "", Password = "", ProxyIpAddr = "" };
        }

        [Fact]
        public void OpenCameraMapsTheNativeFailureCode()
        {
            int handle = Core.OpenCameraHandle();
            Assert.NotEqual(Core.CALLALIO_INVALID_HANDLE_VALUE, handle);
            try
            {
                Assert.Equal(CALLALIO_ERROR.SNCERR_NOT_CONNECTED, CGIWrapper.OpenCamera(handle));
                NETINFO net = Camera();
                Assert.Equal(CALLALIO_ERROR.SNCERR_NOERROR, Core.SetNetwork(handle, ref net));
                Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, CGIWrapper.OpenCamera(handle));
                Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, CGIWrapper.CloseCamera(handle));
            }
            finally { Core.CloseCameraHandle(handle); }
            Assert.Equal(CALLALIO_ERROR.SNCERR_INVALID_HANDLE, CGIWrapper.OpenCamera(handle));
        }

        [Fact]
        public void StartedStreamDeliversFrames()
        {
            int handle = StreamLib.OpenHandle();
            NETINFO net = Camera();
            Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, StreamLib.Initialize(handle));
            Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, StreamLib.SetNetwork(handle, ref net));
            Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, StreamLib.Start(handle));
            VIDEOINFO info = new VIDEOINFO();
            uint size;
            Assert.Equal(CALLALIO_ERROR.SNCERR_INSUFFICIENT_BUFFER, StreamLib.GetCurrentDecVideo(handle, ref info, out size));
            info.pBuf = Marshal.AllocHGlobal((int)size);
            info.BufLen = size;
            try
            {
                Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, StreamLib.GetCurrentDecVideo(handle, ref info, out size));
                Assert.Equal(info.VideoCodecInfo.Width * info.VideoCodecInfo.Height * 3, (int)size);
                string first = info.UserData.TimStamp;
                Thread.Sleep(1000 / info.UserData.FrmRate + 50);
                Assert.Equal(CALLALIO_ERROR.CALLALIO_ERR_NONE, StreamLib.GetCurrentDecVideo(handle, ref info, out size));
                Assert.NotEqual(first, info.UserData.TimStamp);
            }
            finally
            {
                StreamLib.Stop(handle);
                StreamLib.Finalize(handle);
                StreamLib.CloseHandle(handle);
                Marshal.FreeHGlobal(info.pBuf);
            }
        }
    }
}
