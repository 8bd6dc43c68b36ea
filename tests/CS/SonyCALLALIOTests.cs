using System;
using Sony.CALLALIO.CGIWrapper;
using Sony.CALLALIO.CommonDef;
using Sony.CALLALIO.Core;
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
            // Once CloseCameraHandle has run, the same handle number is reported as
            // SNCERR_INVALID_HANDLE.
            Assert.Equal(CALLALIO_ERROR.SNCERR_INVALID_HANDLE, CGIWrapper.OpenCamera(handle));
        }

    }
}
