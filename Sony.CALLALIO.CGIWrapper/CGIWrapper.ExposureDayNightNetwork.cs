/*
 * Static forwarders on the partial wrapper class pass a camera connection handle and one setting
 * at a time to the matching Proxy native entry point. Most calls are a single pass-through, but
 * three patterns do more work. The list-valued option queries receive a native pointer and an
 * element count, then copy each element into a new managed list. The host name and domain suffix
 * getters fill a fixed byte buffer and turn the reported length into a string. The only state
 * involved is the handle each caller supplies, so any call can be made in any order.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;

using Sony.CALLALIO.CommonDef;


namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        // Exposure Mode

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetExposureAutoShutter(int Handle, bool val)
        {
            // Every wrapper returns the native result through helper.MapErrCode, so callers only
            // ever see CALLALIO_ERROR values.
            return helper.MapErrCode(Proxy.sncwSetExposureAutoShutter(Handle, val));
        }

        /// <summary>
        /// The wrapper never inspects val. Whatever the native call writes into it is what the
        /// caller sees, whatever result code comes back.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetExposureAutoSlowShutter(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetExposureAutoSlowShutter(Handle, ref val));
        }

        /// <summary>
        /// The bool is forwarded unchanged. This wrapper does not check the value against other
        /// exposure settings.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetExposureAutoSlowShutter(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetExposureAutoSlowShutter(Handle, val));
        }

        /// <summary>
        /// The list is built in two steps. The native call reports where a packed array of
        /// ShutterSpeedType starts and how many elements it holds, then the loop copies each
        /// element out. opts is replaced only when the whole sequence succeeds. On an error the
        /// caller's list is left exactly as it was.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsExposureShutterSpeed(int Handle, ref List<ShutterSpeedType> opts)
        {
            // Both outputs start at zero, so a successful call that writes no count yields an
            // empty list rather than a read through an unset pointer.
            int buf_element = 0;
            IntPtr buf_opts = IntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsExposureShutterSpeed(Handle, ref buf_opts, ref buf_element));
            // The early return comes before any pointer is touched, so a failed native call never
            // leads to reading buf_opts.
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<ShutterSpeedType> temp = new List<ShutterSpeedType>();
            // A count of zero or below skips the loop entirely, and opts then becomes a new empty
            // list.
            for (int i = 0; i < buf_element; i++)
            {
                // Element i begins i times the marshaled size of ShutterSpeedType past the start,
                // so the array is read as contiguous with no padding between elements.
                IntPtr ptr = buf_opts + (i * Marshal.SizeOf(typeof(ShutterSpeedType)));
                // PtrToStructure copies the native bytes into a new boxed ShutterSpeedType, which
                // is unboxed before it is added. The list therefore holds copies and does not
                // refer back into native memory.
                temp.Add((ShutterSpeedType)Marshal.PtrToStructure(ptr, typeof(ShutterSpeedType)));
            }
            // Assigning only after the loop finishes means the caller never receives a partly
            // filled list, even if reading an element throws.
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        /// <summary>
        /// The struct is filled in place through the reference, so the caller's existing
        /// ShutterSpeedType variable receives the values.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetExposureShutterSpeed(int Handle, ref ShutterSpeedType val)
        {
            return helper.MapErrCode(Proxy.sncwGetExposureShutterSpeed(Handle, ref val));
        }

        /// <summary>
        /// Unlike the other setters in this group, val is taken by ref and that same reference is
        /// forwarded. Any write the native call makes through it lands directly in the caller's
        /// variable.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetExposureShutterSpeed(int Handle, ref ShutterSpeedType val)
        {
            return helper.MapErrCode(Proxy.sncwSetExposureShutterSpeed(Handle, ref val));
        }

        // Picture

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsGamma(int Handle, ref RangeUint val)
        {
            // Gamma options arrive as one RangeUint struct filled in place rather than as a list,
            // so no pointer walking is needed. GetGamma and SetGamma then work in double.
            return helper.MapErrCode(Proxy.sncwOptionsGamma(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetGamma(int Handle, ref double val)
        {
            return helper.MapErrCode(Proxy.sncwGetGamma(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetGamma(int Handle, double val)
        {
            return helper.MapErrCode(Proxy.sncwSetGamma(Handle, val));
        }

        /// <summary>
        /// Iris options follow the same pointer-and-count walk as the shutter speed options, but
        /// with double elements.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsIris(int Handle, ref List<double> opts)
        {
            int buf_element = 0;
            IntPtr buf_opts = IntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsIris(Handle, ref buf_opts, ref buf_element));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<double> temp = new List<double>();
            for (int i = 0; i < buf_element; i++)
            {
                // A double marshals as 8 bytes, so the third element (i = 2) is read at offset 16
                // from buf_opts.
                IntPtr ptr = buf_opts + (i * Marshal.SizeOf(typeof(double)));
                temp.Add((double)Marshal.PtrToStructure(ptr, typeof(double)));
            }
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetIris(int Handle, ref double val)
        {
            return helper.MapErrCode(Proxy.sncwGetIris(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetIris(int Handle, double val)
        {
            return helper.MapErrCode(Proxy.sncwSetIris(Handle, val));
        }

        /// <summary>
        /// Gain options use the same walk with int elements.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsGain(int Handle, ref List<int> opts)
        {
            int buf_element = 0;
            IntPtr buf_opts = IntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsGain(Handle, ref buf_opts, ref buf_element));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<int> temp = new List<int>();
            for (int i = 0; i < buf_element; i++)
            {
                // An int marshals as 4 bytes, so element i = 3 is read at offset 12.
                IntPtr ptr = buf_opts + (i * Marshal.SizeOf(typeof(int)));
                temp.Add((int)Marshal.PtrToStructure(ptr, typeof(int)));
            }
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        /// <summary>
        /// Gain is read and written as a plain int. The values reported by OptionsGain are not
        /// enforced by this wrapper when SetGain is called.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetGain(int Handle, ref int val)
        {
            return helper.MapErrCode(Proxy.sncwGetGain(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetGain(int Handle, int val)
        {
            return helper.MapErrCode(Proxy.sncwSetGain(Handle, val));
        }

        /// <summary>
        /// Compensation is split into an on/off mode here and a numeric value set through
        /// SetExposureCompensationValue.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetExposureCompensationMode(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetExposureCompensationMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetExposureCompensationMode(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetExposureCompensationMode(Handle, val));
        }

        /// <summary>
        /// This is the same walk as OptionsIris, 8 bytes per double element, and only the native
        /// entry point differs.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsExposureCompensationValue(int Handle, ref List<double> opts)
        {
            int buf_element = 0;
            IntPtr buf_opts = IntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsExposureCompensationValue(Handle, ref buf_opts, ref buf_element));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<double> temp = new List<double>();
            for (int i = 0; i < buf_element; i++)
            {
                IntPtr ptr = buf_opts + (i * Marshal.SizeOf(typeof(double)));
                temp.Add((double)Marshal.PtrToStructure(ptr, typeof(double)));
            }
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetExposureCompensationValue(int Handle, ref double val)
        {
            return helper.MapErrCode(Proxy.sncwGetExposureCompensationValue(Handle, ref val));
        }

        /// <summary>
        /// The double is forwarded as is, with no check against the list from
        /// OptionsExposureCompensationValue.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetExposureCompensationValue(int Handle, double val)
        {
            return helper.MapErrCode(Proxy.sncwSetExposureCompensationValue(Handle, val));
        }

        /// <summary>
        /// Brightness, saturation, sharpness and contrast each expose their options as one RangeInt
        /// filled in place, paired with an int getter and setter.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsBrightness(int Handle, ref RangeInt val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsBrightness(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetBrightness(int Handle, ref int val)
        {
            return helper.MapErrCode(Proxy.sncwGetBrightness(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetBrightness(int Handle, int val)
        {
            return helper.MapErrCode(Proxy.sncwSetBrightness(Handle, val));
        }

        /// <summary>
        /// Flickless mode is a plain on/off flag forwarded in both directions.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetFlicklessMode(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetFlicklessMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetFlicklessMode(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetFlicklessMode(Handle, val));
        }

        /// <summary>
        /// Same RangeInt pattern as OptionsBrightness.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsSaturation(int Handle, ref RangeInt val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSaturation(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetSaturation(int Handle, ref int val)
        {
            return helper.MapErrCode(Proxy.sncwGetSaturation(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetSaturation(int Handle, int val)
        {
            return helper.MapErrCode(Proxy.sncwSetSaturation(Handle, val));
        }

        /// <summary>
        /// Same RangeInt pattern as OptionsBrightness.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsSharpness(int Handle, ref RangeInt val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsSharpness(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetSharpness(int Handle, ref int val)
        {
            return helper.MapErrCode(Proxy.sncwGetSharpness(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetSharpness(int Handle, int val)
        {
            return helper.MapErrCode(Proxy.sncwSetSharpness(Handle, val));
        }

        /// <summary>
        /// Same RangeInt pattern as OptionsBrightness.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsContrast(int Handle, ref RangeInt val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsContrast(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetContrast(int Handle, ref int val)
        {
            return helper.MapErrCode(Proxy.sncwGetContrast(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetContrast(int Handle, int val)
        {
            return helper.MapErrCode(Proxy.sncwSetContrast(Handle, val));
        }

        /// <summary>
        /// Stabilize mode is another on/off flag with no options query in this group.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetStabilizeMode(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetStabilizeMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetStabilizeMode(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetStabilizeMode(Handle, val));
        }

        // Title

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsTitleDisplayMode(int Handle, ref UInt32 val)
        {
            // The title display options come back as one UInt32, while SetTitleDisplayMode takes
            // the TITLE_DISPLAY_MODE enum. This group has no getter for the current display mode.
            return helper.MapErrCode(Proxy.sncwOptionsTitleDisplayMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetTitleDisplayMode(int Handle, TITLE_DISPLAY_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetTitleDisplayMode(Handle, val));
        }

        /// <summary>
        /// The position, colour and flag are forwarded in this order with no range check in this
        /// wrapper.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetTitleAttribute(int Handle, UInt32 x, UInt32 y, TITLE_COLOR c, bool b)
        {
            return helper.MapErrCode(Proxy.sncwSetTitleAttribute(Handle, x, y, c, b));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetTitleString(int Handle, string val)
        {
            // How the string is converted for the native side is set by the Proxy declaration, not
            // here.
            return helper.MapErrCode(Proxy.sncwSetTitleString(Handle, val));
        }

        // DAY/NIGHT Mode

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsDayNightMode(int Handle, ref UInt32 val)
        {
            // As with the title group, the options are a single UInt32, while the getter and
            // setter use the DAY_NIGHT_MODE enum.
            return helper.MapErrCode(Proxy.sncwOptionsDayNightMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightMode(int Handle, ref DAY_NIGHT_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightMode(int Handle, DAY_NIGHT_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightMode(Handle, val));
        }

        // DAY/NIGHT/Threshold

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsDayNightThresholdTime(int Handle, ref List<UInt32> opts)
        {
            // This is the same list walk as the other option queries, except that the native call
            // hands back the array start as a UIntPtr.
            int buf_element = 0;
            UIntPtr buf_opts = UIntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsDayNightThresholdTime(Handle, ref buf_opts, ref buf_element));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<UInt32> temp = new List<UInt32>();
            for (int i = 0; i < buf_element; i++)
            {
                // The UIntPtr is converted to IntPtr through its 64-bit value so the usual offset
                // arithmetic applies. UInt32 elements are 4 bytes, so i = 2 is read at offset 8.
                IntPtr ptr = (IntPtr)(long)buf_opts.ToUInt64() + (i * Marshal.SizeOf(typeof(UInt32)));
                temp.Add((UInt32)Marshal.PtrToStructure(ptr, typeof(UInt32)));
            }
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        /// <summary>
        /// The threshold time is a single UInt32. The list from OptionsDayNightThresholdTime is not
        /// used to check it here.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightThresholdTime(int Handle, ref UInt32 val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightThresholdTime(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightThresholdTime(int Handle, UInt32 val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightThresholdTime(Handle, val));
        }

        /// <summary>
        /// The level options are one UInt32, while the getter and setter use the
        /// DAY_NIGHT_THRESHOLD_LEVEL enum.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsDayNightThresholdLevel(int Handle, ref UInt32 val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsDayNightThresholdLevel(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightThresholdLevel(int Handle, ref DAY_NIGHT_THRESHOLD_LEVEL val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightThresholdLevel(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightThresholdLevel(int Handle, DAY_NIGHT_THRESHOLD_LEVEL val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightThresholdLevel(Handle, val));
        }

        /// <summary>
        /// The schedule struct is filled in place through the reference.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightWeeklySchedule(int Handle, ref WeeklyScheduleType val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightWeeklySchedule(Handle, ref val));
        }

        /// <summary>
        /// val arrives by value, and the method passes its own local copy by ref. The caller's
        /// WeeklyScheduleType is never changed by this call, even if the native code writes into
        /// the copy.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightWeeklySchedule(int Handle, WeeklyScheduleType val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightWeeklySchedule(Handle, ref val));
        }

        /// <summary>
        /// id is forwarded unchanged and is not range-checked in this wrapper. The same id rule
        /// applies to the setter below.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightSensorStatus(int Handle, UInt32 id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightSensorStatus(Handle, id, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightSensorStatus(int Handle, UInt32 id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightSensorStatus(Handle, id, val));
        }

        /// <summary>
        /// The status flag is read and written directly, separate from the mode set through
        /// SetDayNightMode.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightStatus(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightStatus(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightStatus(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightStatus(Handle, val));
        }

        /// <summary>
        /// The manual function flag is forwarded as is in both directions.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDayNightManualFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDayNightManualFunction(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDayNightManualFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDayNightManualFunction(Handle, val));
        }

        // Heater & FAN

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsFanMode(int Handle, ref UInt32 val)
        {
            // The fan options are one UInt32, while the getter and setter use the FAN_MODE enum.
            return helper.MapErrCode(Proxy.sncwOptionsFanMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetFanMode(int Handle, ref FAN_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetFanMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetFanMode(int Handle, FAN_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetFanMode(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsHeaterMode(int Handle, ref UInt32 val)
        {
            // The heater follows the fan's pattern, using HEATER_MODE for the current value.
            return helper.MapErrCode(Proxy.sncwOptionsHeaterMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetHeaterMode(int Handle, ref HEATER_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetHeaterMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetHeaterMode(int Handle, HEATER_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetHeaterMode(Handle, val));
        }

        /// <summary>
        /// This is a plain flag pair with no options query.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetHoldAutoIrisOpen(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetHoldAutoIrisOpen(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetHoldAutoIrisOpen(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetHoldAutoIrisOpen(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsLightFunnelMode(int Handle, ref UInt32 val)
        {
            // The light funnel options are one UInt32, while its getter and setter use
            // LIGHT_FUNNEL_MODE.
            return helper.MapErrCode(Proxy.sncwOptionsLightFunnelMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetLightFunnelMode(int Handle, ref LIGHT_FUNNEL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetLightFunnelMode(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetLightFunnelMode(int Handle, LIGHT_FUNNEL_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetLightFunnelMode(Handle, val));
        }

        /// <summary>
        /// This mirrors OptionsDayNightThresholdTime step for step: a UIntPtr array start, 4-byte
        /// UInt32 elements, and opts replaced only on success.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsLightFunnelThresholdTime(int Handle, ref List<UInt32> opts)
        {
            int buf_element = 0;
            UIntPtr buf_opts = UIntPtr.Zero;

            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsLightFunnelThresholdTime(Handle, ref buf_opts, ref buf_element));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }

            List<UInt32> temp = new List<UInt32>();
            for (int i = 0; i < buf_element; i++)
            {
                // The conversion is the same as in the day/night threshold list, so element i sits
                // at i times 4 bytes.
                IntPtr ptr = (IntPtr)(long)buf_opts.ToUInt64() + (i * Marshal.SizeOf(typeof(UInt32)));
                temp.Add((UInt32)Marshal.PtrToStructure(ptr, typeof(UInt32)));
            }
            opts = temp;

            return CALLALIO_ERROR.NO_ERROR;
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetLightFunnelThresholdTime(int Handle, ref UInt32 val)
        {
            return helper.MapErrCode(Proxy.sncwGetLightFunnelThresholdTime(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetLightFunnelThresholdTime(int Handle, UInt32 val)
        {
            return helper.MapErrCode(Proxy.sncwSetLightFunnelThresholdTime(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsLightFunnelThresholdLevel(int Handle, ref UInt32 val)
        {
            // The level options are a single UInt32, while the getter and setter use
            // LIGHT_FUNNEL_THRESHOLD_LEVEL.
            return helper.MapErrCode(Proxy.sncwOptionsLightFunnelThresholdLevel(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetLightFunnelThresholdLevel(int Handle, ref LIGHT_FUNNEL_THRESHOLD_LEVEL val)
        {
            return helper.MapErrCode(Proxy.sncwGetLightFunnelThresholdLevel(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetLightFunnelThresholdLevel(int Handle, LIGHT_FUNNEL_THRESHOLD_LEVEL val)
        {
            return helper.MapErrCode(Proxy.sncwSetLightFunnelThresholdLevel(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetLightFunnelWeeklySchedule(int Handle, ref WeeklyScheduleType val)
        {
            // The struct is filled in place, as in the day/night schedule getter.
            return helper.MapErrCode(Proxy.sncwGetLightFunnelWeeklySchedule(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetLightFunnelWeeklySchedule(int Handle, WeeklyScheduleType val)
        {
            // As in SetDayNightWeeklySchedule, only the local copy of val is passed by ref, so the
            // caller's struct stays unchanged.
            return helper.MapErrCode(Proxy.sncwSetLightFunnelWeeklySchedule(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetLightFunnelStatus(int Handle, ref bool val)
        {
            // The status flag is independent of the mode set through SetLightFunnelMode as far as
            // this wrapper is concerned.
            return helper.MapErrCode(Proxy.sncwGetLightFunnelStatus(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetLightFunnelStatus(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetLightFunnelStatus(Handle, val));
        }

        // Network

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SupportTypesNetworkType(int Handle, ref UInt32 val)
        {
            // The supported network types come back as a single UInt32. The getters and setters
            // below each take a NETWORK_TYPE argument instead.
            return helper.MapErrCode(Proxy.sncwSupportTypesNetworkType(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDhcpMode(int Handle, NETWORK_TYPE type, ref bool val)
        {
            // type is forwarded unchanged, so each network call reads or writes the entry for the
            // type the caller names.
            return helper.MapErrCode(Proxy.sncwGetDhcpMode(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDhcpMode(int Handle, NETWORK_TYPE type, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDhcpMode(Handle, type, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDnsAutoMode(int Handle, NETWORK_TYPE type, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDnsAutoMode(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDnsAutoMode(int Handle, NETWORK_TYPE type, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDnsAutoMode(Handle, type, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetIpAddress(int Handle, NETWORK_TYPE type, ref IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwGetIpAddress(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetIpAddress(int Handle, NETWORK_TYPE type, IpAddress val)
        {
            // IpAddress is passed by value and then by ref as a local copy, so the caller's struct
            // is not changed. The same holds for the subnet mask, gateway and DNS server setters.
            return helper.MapErrCode(Proxy.sncwSetIpAddress(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetSubNetMask(int Handle, NETWORK_TYPE type, ref IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwGetSubNetMask(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetSubNetMask(int Handle, NETWORK_TYPE type, IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwSetSubNetMask(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetGateWay(int Handle, NETWORK_TYPE type, ref IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwGetGateWay(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetGateWay(int Handle, NETWORK_TYPE type, IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwSetGateWay(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetMacAddress(int Handle, NETWORK_TYPE type, ref MacAddress val)
        {
            // The MAC address has a getter only in this group.
            return helper.MapErrCode(Proxy.sncwGetMacAddress(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDnsServerAddress(int Handle, NETWORK_TYPE type, UInt32 id, ref IpAddress val)
        {
            // Both type and id are forwarded unchanged. Neither is range-checked here.
            return helper.MapErrCode(Proxy.sncwGetDnsServerAddress(Handle, type, id, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDnsServerAddress(int Handle, NETWORK_TYPE type, UInt32 id, IpAddress val)
        {
            return helper.MapErrCode(Proxy.sncwSetDnsServerAddress(Handle, type, id, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetHostName(int Handle, NETWORK_TYPE type, ref string val)
        {
            // val is cleared first, so a failed call leaves the caller with an empty string rather
            // than its previous value.
            val = "";
            // The buffer has a fixed size of MAX_BUF_MIDDLE bytes. Its Length tells the native
            // call how much room there is, and outlen receives how many bytes were reported.
            byte[] buf = new byte[MAX_BUF_MIDDLE];
            int outlen = 0;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetHostName(Handle, type, buf, buf.Length, ref outlen));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }
            // outlen is handed to helper.GetStringFromBuffer along with the buffer, so the
            // conversion is told the reported length rather than the full buffer size.
            val = helper.GetStringFromBuffer(buf, outlen);
            return CALLALIO_ERROR.NO_ERROR;
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetHostName(int Handle, NETWORK_TYPE type, string val)
        {
            // The string is passed straight through. There is no length check here against the
            // buffer size used by GetHostName.
            return helper.MapErrCode(Proxy.sncwSetHostName(Handle, type, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetDomainSuffix(int Handle, NETWORK_TYPE type, ref string val)
        {
            // This uses the same clear-then-fill pattern as GetHostName, so a failure yields an
            // empty string.
            val = "";
            byte[] buf = new byte[MAX_BUF_MIDDLE];
            int outlen = 0;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetDomainSuffix(Handle, type, buf, buf.Length, ref outlen));
            if (err != CALLALIO_ERROR.NO_ERROR)
            {
                return err;
            }
            // As in GetHostName, the conversion receives the reported length instead of the buffer
            // capacity.
            val = helper.GetStringFromBuffer(buf, outlen);
            return CALLALIO_ERROR.NO_ERROR;
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetDomainSuffix(int Handle, NETWORK_TYPE type, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetDomainSuffix(Handle, type, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetHttpPortNumber(int Handle, NETWORK_TYPE type, ref UInt16 val)
        {
            // The port is a UInt16, so the type itself limits values to 0 through 65535.
            return helper.MapErrCode(Proxy.sncwGetHttpPortNumber(Handle, type, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetHttpPortNumber(int Handle, NETWORK_TYPE type, UInt16 val)
        {
            return helper.MapErrCode(Proxy.sncwSetHttpPortNumber(Handle, type, val));
        }

        /// <summary>
        /// Unlike its neighbours, this flag is not keyed by NETWORK_TYPE, and only a getter exists
        /// here.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetWirelessFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetWirelessFunction(Handle, ref val));
        }
    }
}
