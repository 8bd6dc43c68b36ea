/*
 * Gives the internal partial Proxy class a public constructor that takes no arguments and runs no
 * code.
 */
using Sony.CALLALIO.Communicator;
using Sony.CALLALIO.CGIUtility;
using Sony.CALLALIO.CameraControl;

namespace Sony.CALLALIO.CGIWrapper
{
	internal partial class Proxy
	{
		public Proxy()
		{
		}
	}
}
