/*
 * Exposes camera control as static methods that each forward to one Proxy call and convert its
 * status code with MapErrCode. The methods cover still-image sending, power and ARP settings,
 * pan/tilt refresh scheduling and analog camera speeds. The methods share no state; the handle
 * passed in identifies the target on every call. DayScheduleType and WeeklyScheduleType carry the
 * refresh schedule through the Get/SetVideoPanTiltRefreshWeeklySchedule pair, with attributes that
 * fix their unmanaged layout and operators that compare them field by field. The enums give named
 * integer values for the settings used across the wrapper.
 */
using System;
using System.Runtime.InteropServices;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        /// <summary>
        /// Every wrapper here passes its arguments unchanged to the matching Proxy call and returns
        /// that call's result converted by MapErrCode. Check the returned CALLALIO_ERROR before reading
        /// any ref argument.
        /// </summary>
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetMoveAbsoluteEX(int Handle, uint id_Streaming, ref double pan_position, ref double tilt_position, ref double zoom_position, ref double focus_position)
        {
            // Nothing here initialises the four positions, so after a non-success code each one
            // holds either the caller's value or whatever Proxy wrote.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetMoveAbsoluteEx(Handle, id_Streaming, ref pan_position, ref tilt_position, ref zoom_position, ref focus_position));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetEdgeStorageDeleteAll(int Handle)
        {
            // Only the handle is passed, so there is no argument that limits which stored items
            // the Proxy call acts on.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetEdgeStorageDeleteAll(Handle));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetOneShotImage(int Handle, ref byte[] buf, int bufLen, ref int outLen)
        {
            // buf is passed by ref, so Proxy may replace the array itself; bufLen is forwarded as
            // given and is not compared with buf.Length here. outLen holds the length Proxy
            // reports once the call returns.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetOneShotImage(Handle, ref buf, bufLen, ref outLen));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetPowerControl(int Handle, ref bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetPowerControl(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetPowerControl(int Handle, bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetPowerControl(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SupportTypesStillImageSend(int Handle, ref uint type)
        {
            // The result comes back as a raw uint rather than a STILL_IMAGE_SEND_TYPE, so callers
            // convert or test it themselves.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSupportTypesStillImageSend(Handle, ref type));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetStillImageSend(int Handle, STILL_IMAGE_SEND_TYPE type, uint id_Streaming, ref bool val)
        {
            // type and id_Streaming together select which send setting is read; SetStillImageSend
            // takes the same pair to write it.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetStillImageSend(Handle, type, id_Streaming, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetStillImageSend(int Handle, STILL_IMAGE_SEND_TYPE type, uint id_Streaming, bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetStillImageSend(Handle, type, id_Streaming, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetMemoryFromDriver(int Handle, DRIVER_TYPE type, ref MEMORY_TYPE mType)
        {
            // The driver type selects the query, and mType receives the MEMORY_TYPE that Proxy
            // reports for it.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetMemoryFromDriver(Handle, type, ref mType));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetArpingFunction(int Handle, ref bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetArpingFunction(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetArpingFunction(int Handle, bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetArpingFunction(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetVideoPanTiltRefreshStatus(int Handle , ref bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetVideoPanTiltRefreshStatus( Handle, ref val ));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetVideoPanTiltRefreshStatus(int Handle, bool val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetVideoPanTiltRefreshStatus(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetVideoPanTiltRefreshManual(int Handle)
        {
            // Takes no value, unlike the Get/Set pairs around it; the handle is the only input.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetVideoPanTiltRefreshManual(Handle));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetVideoPanTiltRefreshIntervalTime(int Handle, ref uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetVideoPanTiltRefreshIntervalTime(Handle , ref val));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetVideoPanTiltRefreshIntervalTime(int Handle , uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetVideoPanTiltRefreshIntervalTime(Handle, val));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsVideoPanTiltRefreshPeriodMode(int Handle , ref uint val)
        {
            // The options come back as a plain uint, while the Get/Set pair below uses
            // PERIOD_MODE, so a caller maps between the two.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwOptionsVideoPanTiltRefreshPeriodMode(Handle , ref val));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetVideoPanTiltRefreshPeriodMode(int Handle , ref PERIOD_MODE val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetVideoPanTiltRefreshPeriodMode(Handle , ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetVideoPanTiltRefreshPeriodMode(int Handle, PERIOD_MODE val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetVideoPanTiltRefreshPeriodMode(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetVideoPanTiltRefreshWeeklySchedule(int Handle, ref WeeklyScheduleType val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetVideoPanTiltRefreshWeeklySchedule(Handle, ref val));
        }
        
        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetVideoPanTiltRefreshWeeklySchedule(int Handle, WeeklyScheduleType val)
        {
            // Proxy takes the schedule by ref, but val is this method's own copy of the struct, so
            // any field that Proxy reassigns stays local. The schedule array is still the caller's
            // array, because copying the struct copies only the array reference.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetVideoPanTiltRefreshWeeklySchedule(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetAnalogCameraPanSpeed(int Handle, ref uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetAnalogCameraPanSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetAnalogCameraPanSpeed(int Handle, uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetAnalogCameraPanSpeed(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetAnalogCameraTiltSpeed(int Handle, ref uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetAnalogCameraTiltSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetAnalogCameraTiltSpeed(int Handle, uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetAnalogCameraTiltSpeed(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetAnalogCameraZoomSpeed(int Handle, ref uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetAnalogCameraZoomSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetAnalogCameraZoomSpeed(int Handle, uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetAnalogCameraZoomSpeed(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR GetAnalogCameraFocusSpeed(int Handle, ref uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwGetAnalogCameraFocusSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR SetAnalogCameraFocusSpeed(int Handle, uint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwSetAnalogCameraFocusSpeed(Handle, val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsAnalogCameraPanSpeed(int Handle, ref RangeUint val)
        {
            // Fills a RangeUint for pan speed; the Options calls for tilt, zoom and focus follow
            // the same pattern as the matching Set*Speed calls.
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwOptionsAnalogCameraPanSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsAnalogCameraTiltSpeed(int Handle, ref RangeUint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwOptionsAnalogCameraTiltSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsAnalogCameraZoomSpeed(int Handle, ref RangeUint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwOptionsAnalogCameraZoomSpeed(Handle, ref val));
        }

        public static Sony.CALLALIO.CommonDef.CALLALIO_ERROR OptionsAnalogCameraFocusSpeed(int Handle, ref RangeUint val)
        {
            return Sony.CALLALIO.CommonDef.helper.MapErrCode(Proxy.sncwOptionsAnalogCameraFocusSpeed(Handle, ref val));
        }

    }

    public struct DayScheduleType
    {
        /// <summary>
        /// I1 marshals the bool as one byte instead of the default four-byte BOOL, so the struct
        /// layout fits the byte-sized flag it is declared with.
        /// </summary>
        [MarshalAs(UnmanagedType.I1)]
        public bool has_schedule;
        public uint start_hour;
        public uint start_minute;
        public uint start_second;
        public uint end_hour;
        public uint end_minute;
        public uint end_second;

        /// <summary>
        /// Any argument of another type throws ArgumentException rather than returning false; a
        /// matching value is passed to operator == below.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj.GetType() != typeof(DayScheduleType))
            {
                throw new ArgumentException("Object reference not set to an instance of an DayScheduleType.");
            }
            return (this == (DayScheduleType)obj);
        }
        /// <summary>
        /// All seven fields take part, including the times of an unused day: two entries with
        /// has_schedule false and end_hour 17 versus 18 compare as unequal.
        /// </summary>
        public static bool operator == (DayScheduleType a, DayScheduleType b)
        {
            if (a.has_schedule == b.has_schedule
                && a.start_hour == b.start_hour
                && a.start_minute == b.start_minute
                && a.start_second == b.start_second
                && a.end_hour == b.end_hour
                && a.end_minute == b.end_minute
                && a.end_second == b.end_second
                )
                return true;

            return false;
        }

        public static bool operator != (DayScheduleType a, DayScheduleType b)
        {
            return !(a == b);
        }
    }

    public struct WeeklyScheduleType
    {
        /// <summary>
        /// SizeConst 7 makes the marshaller treat the array as seven inline DayScheduleType entries
        /// rather than a pointer.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 7)]
        public DayScheduleType[] schedule;

        /// <summary>
        /// A default WeeklyScheduleType has a null schedule; init allocates the seven entries that
        /// the marshalling attribute declares, each with has_schedule false and every time set to
        /// zero.
        /// </summary>
        public void init()
        {
            schedule = new DayScheduleType[7];
        }

        /// <summary>
        /// Throws ArgumentException for any other type; otherwise it uses operator == below.
        /// </summary>
        public override bool Equals(object obj)
        {
            if (obj.GetType() != typeof(WeeklyScheduleType))
            {
                throw new ArgumentException("Object reference not set to an instance of an WeeklyScheduleType.");
            }
            if (obj == null)
                throw new ArgumentNullException();
            
            return (this == (WeeklyScheduleType)obj);
        }
        /// <summary>
        /// Two null arrays count as equal, and a null array never equals a non-null one. Arrays of
        /// different lengths are unequal; otherwise the entries are compared in order. For example,
        /// with seven entries that differ only at index 3, the loop returns false when i is 3.
        /// </summary>
        public static bool operator == (WeeklyScheduleType a, WeeklyScheduleType b)
        {
            if (a.schedule == null && b.schedule == null)
                return true;

            if (a.schedule == null || b.schedule == null)
                return false;

            if (a.schedule.Length != b.schedule.Length)
                return false;

            for (int i = 0; i < a.schedule.Length; i++)
            {
                // Uses DayScheduleType's != operator, so each day is compared field by field, not
                // by reference.
                if (a.schedule[i] != b.schedule[i])
                    return false;
            }
            return true;
        }

        public static bool operator != (WeeklyScheduleType a, WeeklyScheduleType b)
        {
            return !(a == b);
        }
    }
    public enum ALARM_TRIGGER_MODE
    {
        ALARM_TRIGGER_MODE_sensor = 0,
        ALARM_TRIGGER_MODE_timer = 1,
        ALARM_TRIGGER_MODE_sync_day_night = 2,
    }
    /// <summary>
    /// The type name is ALREM_TYPE while its members use the ALARM_TYPE_ prefix, so code has to use
    /// both spellings as written.
    /// </summary>
    public enum ALREM_TYPE
    {
        ALARM_TYPE_alarm_out_1 = 0,
        ALARM_TYPE_alarm_out_2 = 1,
        ALARM_TYPE_alarm_out_3 = 2,
        ALARM_TYPE_alarm_out_4 = 3,
        ALARM_TYPE_voice_alert_1 = 4,
        ALARM_TYPE_voice_alert_2 = 5,
        ALARM_TYPE_voice_alert_3 = 6,
        ALARM_TYPE_ftp_client = 7,
        ALARM_TYPE_smtp = 8,
        ALARM_TYPE_image_memory = 9,
        ALARM_TYPE_edge_storage = 10,
    }
    public enum ANALOG_VIDEO_STANDARD_TYPE
    {
        ANALOG_VIDEO_STANDARD_TYPE_pal = 0,
        ANALOG_VIDEO_STANDARD_TYPE_ntsc = 1,
        ANALOG_VIDEO_STANDARD_TYPE_novideo = 2,
    }
    public enum AUDIO_CODEC
    {
        AUDIO_CODEC_g711_64 = 0,
        AUDIO_CODEC_g726_40 = 1,
        AUDIO_CODEC_g726_32 = 2,
        AUDIO_CODEC_g726_24 = 3,
        AUDIO_CODEC_g726_16 = 4,
    }

    public enum AUDIO_DETECTION_SENSITIVITY
    {
        AUDIO_DETECTION_SENSITIVITY_low = 0,
        AUDIO_DETECTION_SENSITIVITY_high = 1,
        AUDIO_DETECTION_SENSITIVITY_manual = 2,
    }
    public enum AUDIO_DETECTION_TYPE
    {
        AUDIO_DETECTION_TYPE_ftp_client_alarm = 0,
        AUDIO_DETECTION_TYPE_smtp_alarm = 1,
        AUDIO_DETECTION_TYPE_alarm_out_1_alarm = 2,
        AUDIO_DETECTION_TYPE_alarm_out_2_alarm = 3,
        AUDIO_DETECTION_TYPE_alarm_out_3_alarm = 4,
        AUDIO_DETECTION_TYPE_alarm_out_4_alarm = 5,
        AUDIO_DETECTION_TYPE_image_memory_alarm = 6,
        AUDIO_DETECTION_TYPE_voice_alert_1_alarm = 7,
        AUDIO_DETECTION_TYPE_voice_alert_2_alarm = 8,
        AUDIO_DETECTION_TYPE_voice_alert_3_alarm = 9,
        AUDIO_DETECTION_TYPE_audio_detection = 10,
    }
    public enum AUDIO_IN_SOURCE
    {
        AUDIO_IN_SOURCE_mic = 0,
        AUDIO_IN_SOURCE_line = 1,
    }
    /// <summary>
    /// The numbers in member names are not their values: AUTO_FLIP_0 is 2 and AUTO_FLIP_750 is 5,
    /// with on and off taking 0 and 1.
    /// </summary>
    public enum AUTO_FLIP
    {
        AUTO_FLIP_on = 0,
        AUTO_FLIP_off = 1,
        AUTO_FLIP_0 = 2,
        AUTO_FLIP_250 = 3,
        AUTO_FLIP_500 = 4,
        AUTO_FLIP_750 = 5,
    }
    public enum AUTO_FLIP_MODE
    {
        AUTO_FLIP_MODE_mechaflip = 0,
        AUTO_FLIP_MODE_eflip = 1,
    }
    public enum BACKUP_FTP_PERIOD_MODE
    {
        BACKUP_FTP_PERIOD_MODE_always = 0,
        BACKUP_FTP_PERIOD_MODE_sensor1 = 1,
    }
    public enum BACKUP_FTP_SUFFIX
    {
        BACKUP_FTP_SUFFIX_date = 0,
        BACKUP_FTP_SUFFIX_sequence = 1,
    }
    public enum CAMERA_ID_TYPE
    {
        CAMERA_ID_TYPE_serial_destination = 0,
        CAMERA_ID_TYPE_serial_source = 1,
    }
    public enum COLOR_MODE_TYPE
    {
        COLOR_MODE_TYPE_color = 0,
        COLOR_MODE_TYPE_black_and_white = 1,
    }
    public enum COMMAND_TIMEOUT_TYPE
    {
        COMMAND_TIMEOUT_TYPE_normal = 0,
        COMMAND_TIMEOUT_TYPE_no_reply = 1,
    }
    /// <summary>
    /// CONDITION_none is 0, so a default CONDITION value means none.
    /// </summary>
    public enum CONDITION
    {
        CONDITION_none = 0,
        CONDITION_and = 1,
        CONDITION_or = 2,
        CONDITION_then = 3,
    }
}
