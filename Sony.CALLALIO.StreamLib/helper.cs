using System;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.StreamLib
{
    internal class helper
    {
        /// <summary>
        /// Enum.ToObject does not check the value, so a native code with no named CALLALIO_ERROR member
        /// comes back as an unnamed enum value instead of throwing.
        /// </summary>
        public static CALLALIO_ERROR MapErrCode(int code)
        {
            return (CALLALIO_ERROR)Enum.ToObject(typeof(CALLALIO_ERROR), code);
        }
    }
}
