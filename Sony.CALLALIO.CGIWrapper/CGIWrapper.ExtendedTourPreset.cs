 using System;
using System.Collections.Generic;
using Sony.CALLALIO.CommonDef;
using System.Xml.Serialization;
using System.Runtime.InteropServices;

	namespace Sony.CALLALIO.CGIWrapper
	{
		public partial class CGIWrapper
		{
			/// <summary>
			/// Corresponds to the "set" command ("NotificationEdgeStorageAlarmRecordingChannelWatchAddress") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Notify the IP address to maintenance server and to work continuously.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val">IP Address</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetEdgeStorageAlarmRecordingChannelWatchAddress(int Handle, uint id, ref IpAddress val)
			{
				// Every call in this class returns the native status through helper.MapErrCode, so
				// callers only ever receive CALLALIO_ERROR values. The address is passed by ref even
				// though this is a set call, because the Proxy method takes it that way.
				return helper.MapErrCode(Proxy.sncwSetEdgeStorageAlarmRecordingChannelWatchAddress(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("edgeStorage.AlarmRecordingChannel.SupportedAlarm") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Get the list of usable alarm one of three cameras.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index for head</param>
			/// <param name="val">A flag that shows which alarms are supported. (Camera/Network/Video analysis)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsEdgeStorageSupportedAlarm(int Handle, uint id, ref uint val)
			{
				// val is a set of flags, one for each kind of alarm the head supports, not a
				// single choice. A caller tests bits rather than comparing for equality.
				return helper.MapErrCode(Proxy.sncwOptionsEdgeStorageSupportedAlarm(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EdgeStorage.AlarmRecordingChannel.Trigger") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Gets type of the monitoring for recording.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val">Type of the alarm which becomes the recoding start trigger.</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEdgeStorageAlarmRecordingChannelTrigger(int Handle, uint id, ref EDGE_STORAGE_SUPPORTED_ALARM val)
			{
				// The trigger is read into the same EDGE_STORAGE_SUPPORTED_ALARM type that
				// OptionsEdgeStorageSupportedAlarm reports as a raw uint. A value set here should
				// be among those flags.
				return helper.MapErrCode(Proxy.sncwGetEdgeStorageAlarmRecordingChannelTrigger(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("EdgeStorage.AlarmRecordingChannel.Trigger") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Sets type of the monitoring for recording.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val">The parameter to set for specifying the alarm</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetEdgeStorageAlarmRecordingChannelTrigger(int Handle, uint id, EDGE_STORAGE_SUPPORTED_ALARM val)
			{
				return helper.MapErrCode(Proxy.sncwSetEdgeStorageAlarmRecordingChannelTrigger(Handle, id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EdgeStorage.RtspRecordingChannel.Timeout") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Gets the limit time of the recording on RTSP.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val">Limit of the recording time on RTSP</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEdgeStorageRtspRecordingChannelTimeout(int Handle, uint id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwGetEdgeStorageRtspRecordingChannelTimeout(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EdgeStorage.recordingChannel") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Acquires a stream id and color or monochrome type of the stream being edge sotorage recording.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="streaming_id">streaming id</param>
			/// <param name="audio">Audio</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEdgeStorageRecordingChannel(int Handle, uint id, ref uint streaming_id, ref bool audio)
			{
				return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannel(Handle, id, ref streaming_id, ref audio));
			}

			/// <summary>
			/// Corresponds to the "set" command ("EdgeStorage.recordingChannel") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Sets a stream id and color or monochrome type of the stream being edge sotorage recording.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="streaming_id">streaming id</param>
			/// <param name="audio">Audio</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetEdgeStorageRecordingChannel(int Handle, uint id, uint streaming_id, bool audio)
			{
				return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannel(Handle, id, streaming_id, audio));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EdgeStorage.AlarmRecordingChannel.seconds") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Gets the seconds of the alarm event standard time and the synchronous time.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="pre_time">Pre alarm time</param>
			/// <param name="post_time">Post alarm time</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEdgeStorageAlarmRecordingChannelTime(int Handle, uint id, ref uint pre_time, ref uint post_time)
			{
				return helper.MapErrCode(Proxy.sncwGetEdgeStorageAlarmRecordingChannelTime(Handle, id, ref pre_time, ref post_time));
			}

			/// <summary>
			/// Corresponds to the "set" command ("EdgeStorage.AlarmRecordingChannel.seconds") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Sets the seconds of the alarm event standard time and the synchronous time.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="pre_time">Pre alarm time</param>
			/// <param name="post_time">Post alarm time</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetEdgeStorageAlarmRecordingChannelTime(int Handle, uint id, uint pre_time, uint post_time)
			{
				return helper.MapErrCode(Proxy.sncwSetEdgeStorageAlarmRecordingChannelTime(Handle, id, pre_time, post_time));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EdgeStorage.AlarmRecordingMaximumTime") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.0 / Gets the maximum value of the event time of the alarm.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="pre_time">Pre alarm time</param>
			/// <param name="post_time">Post alarm time</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEdgeStorageAlarmRecordingMaximumTime(int Handle, uint id, ref uint pre_time, ref uint post_time)
			{
				return helper.MapErrCode(Proxy.sncwGetEdgeStorageAlarmRecordingMaximumTime(Handle, id, ref pre_time, ref post_time));
			}

			/// <summary>
			/// Corresponds to the "options" command ("EventConfig.Condition") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.1 / Acquires the conditions that can be specified.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val">Supported condition(flags)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsEventConfigCondition(int Handle, uint id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwOptionsEventConfigCondition(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("EventConfig.Condition") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.1 / Acquires a condition that becomes the event of the alarm manager.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="val1">alarm condition preset</param>
			/// <param name="val2">Storage destination for edge storage, FTP, E-mail save time</param>
			/// <param name="val3">Storage destination for edge stategy, FTP, E-mail save time</param>
			/// <param name="val4">Preset position No. for preset position specification condition</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetEventConfigCondition(int Handle, uint id, ref CONDITION val1, ref EDGE_STORAGE_SUPPORTED_ALARM val2, ref EDGE_STORAGE_SUPPORTED_ALARM val3, ref uint val4)
			{
				// val2 and val3 have the same type, so the compiler cannot catch them being
				// swapped. Keep their order as the native call expects.
				return helper.MapErrCode(Proxy.sncwGetEventConfigCondition(Handle, id, ref val1, ref val2, ref val3, ref val4));
			}

			/// <summary>
			/// Corresponds to the "set" command ("EventConfig.Condition") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// The API which was added from SNCv3.1 / Specifies a condition that becomes the event of the alarm manager.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Index</param>
			/// <param name="in1">Alarm condition preset</param>
			/// <param name="in2">Storage destination for edge storage, FTP, E-mail save time</param>
			/// <param name="in3">Storage destination for edge stategy, FTP, E-mail save time</param>
			/// <param name="in4">Preset position No. for preset position specification condition</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetEventConfigCondition(int Handle, uint id, CONDITION in1, EDGE_STORAGE_SUPPORTED_ALARM in2, EDGE_STORAGE_SUPPORTED_ALARM in3, uint in4)
			{
				// in2 and in3 share a type just as in the get call. Their positions alone decide
				// which setting each one fills.
				return helper.MapErrCode(Proxy.sncwSetEventConfigCondition(Handle, id, in1, in2, in3, in4));
			}

			/// <summary>
			/// Corresponds to the "id_range" command ("tour") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Get the supported range of tour id in id_range command
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">object in RangeUint type</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR IdRangeTourEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// The returned range bounds the tour id used by the per-tour calls. None of them
				// check against it in this wrapper.
				return helper.MapErrCode(Proxy.sncwIdRangeTourEx(Handle, codec_id, ref val));
			}
			/// <summary>
			/// Corresponds to the "get" command ("Tour.Sequence") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Gets the sequence value of specified tour ID.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour sequence list</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourSequenceListEx(int Handle, uint codec_id, uint id, ref List<uint> val)
			{
				// num and ptr_pr start at zero. If the native call succeeds without filling them,
				// the loop below reads nothing and an empty list is returned.
				int num = 0;
				IntPtr ptr_pr = IntPtr.Zero;
				CALLALIO_ERROR error = helper.MapErrCode(Proxy.sncwGetTourSequenceListEx(Handle, codec_id, id, ref ptr_pr, ref num));
				// On any error the method returns at once, and val keeps whatever the caller
				// passed in.
				if(error != CALLALIO_ERROR.CALLALIO_NO_ERROR)
				{
					return error;
				}

				List<uint> seq = new List<uint>();
				// Each element is a 4-byte value laid end to end, so element i starts i * 4 bytes
				// past ptr_pr. With num = 3 the reads are at offsets 0, 4 and 8.
				for(int i = 0; i < num; i++)
				{
					IntPtr pos = new IntPtr(ptr_pr.ToInt64() + (i * Marshal.SizeOf(typeof(uint))));
					// ReadInt32 returns a signed int. The cast to uint keeps the same 32 bits, so
					// a stored value above int.MaxValue comes back as that large unsigned number,
					// not as a negative one.
					seq.Add((uint)Marshal.ReadInt32(pos));
				}

				// All elements are copied into the managed list before the pointer goes back to
				// the native library's release function. The copy loop must stay ahead of this
				// call, and ptr_pr must not be read after it.
				Proxy.sncwReleaseTourSequenceListEx(Handle, ref ptr_pr);
				// val is replaced only on success. With num = 0 it becomes an empty list, never
				// null.
				val = seq;
				return CALLALIO_ERROR.CALLALIO_NO_ERROR;
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.Sequence") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Sets the sequence value of specified tour ID.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour sequence list</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourSequenceListEx(int Handle, uint codec_id, uint id, List<uint> val)
			{
				// ToArray copies the list into a fixed array, and its Length is the count sent to
				// the native side. An empty list sends a zero-length array and count 0. A null
				// list throws here, before any native call.
				uint[] seq = val.ToArray();
				return helper.MapErrCode(Proxy.sncwSetTourSequenceListEx(Handle, codec_id, id, seq, seq.Length));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Superimpose.Enable") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Acquires the set value of superimpose enable flag
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Superimpose enable flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetSuperimposeEnableEx(int Handle, uint codec_id, ref bool val)
			{
				return helper.MapErrCode(Proxy.sncwGetSuperimposeEnableEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Superimpose.Enable") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Sets the superimpose enable flag.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Superimpose enable flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetSuperimposeEnableEx(int Handle, uint codec_id, bool val)
			{
				return helper.MapErrCode(Proxy.sncwSetSuperimposeEnableEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Superimpose.FontSize") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Enquires the settable font size of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Supported font size(flags)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsSuperimposeFontSizeEx(int Handle, uint codec_id, ref uint val)
			{
				// val holds flags for every supported font size. A value passed to
				// SetSuperimposeFontSizeEx should be one of them.
				return helper.MapErrCode(Proxy.sncwOptionsSuperimposeFontSizeEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Superimpose.FontSize") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Gets the font size of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Font size</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetSuperimposeFontSizeEx(int Handle, uint codec_id, ref SUPERIMPOSE_FONT_SIZE val)
			{
				return helper.MapErrCode(Proxy.sncwGetSuperimposeFontSizeEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Superimpose.FontSize") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Sets the font size of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Font size</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetSuperimposeFontSizeEx(int Handle, uint codec_id, SUPERIMPOSE_FONT_SIZE val)
			{
				return helper.MapErrCode(Proxy.sncwSetSuperimposeFontSizeEx(Handle, codec_id, val));
			}
			/// <summary>
			/// Corresponds to the "get" command ("Superimpose.Line{id}.Format") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Acquires the set value of superimpose format.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">superimpose id</param>
			/// <param name="val">Format</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetSuperimposeFormatEx(int Handle, uint codec_id, uint id, ref String val)
			{
				// val is cleared before the call, so a failure hands back an empty string rather
				// than the caller's previous text.
				val = "";
				// The native side can write at most buf.Length bytes, so the format string
				// returned here can never be longer than MAX_BUF_SMALL bytes.
				byte[] buf = new byte[MAX_BUF_SMALL];
				int size = 0;
				// The native function takes id before codec_id, the reverse of this method's
				// parameter order. Both are uint, so swapping them would still compile but address
				// the wrong line or codec.
				CALLALIO_ERROR error = helper.MapErrCode(
					Proxy.sncwGetSuperimposeFormatEx(Handle, id, codec_id, buf, buf.Length, ref size));
				if(error != CALLALIO_ERROR.CALLALIO_NO_ERROR)
				{
					return error;
				}
				// size is the length the native call reported, not buf.Length. It is passed with
				// the buffer so the string is built from that reported length.
				val = helper.GetStringFromBuffer(buf, size);
				return CALLALIO_ERROR.CALLALIO_NO_ERROR;
			}

			/// <summary>
			/// Corresponds to the "set" command ("Superimpose.Line{id}.Format") from SDK API.
			///
			///
			/// Category : JPEG stream
			///
			///
			/// Sets the superimpose format.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">superimpose id</param>
			/// <param name="val">Superimposed value to be set</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetSuperimposeFormatEx(int Handle, uint codec_id, uint id, String val)
			{
				// As with the get call, the native function takes id first and codec_id second.
				return helper.MapErrCode(Proxy.sncwSetSuperimposeFormatEx(Handle, id, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("PresetPosition.List") from SDK API.
			/// The API which was added from SNCv2.0
			/// Gets the supported preset position list specified for "index.cgi".
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">List of preset position name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetPresetPositionListEx(int Handle, uint codec_id, ref List<PresetPositionName> val)
			{
				// The list is built the same way as the tour sequence: the native call supplies a
				// pointer and a count, and on error val is left as the caller passed it.
				int num = 0;
				IntPtr ptr_pr = IntPtr.Zero;
				CALLALIO_ERROR error = helper.MapErrCode(Proxy.sncwGetPresetPositionListEx(Handle, codec_id, ref ptr_pr, ref num));
				if(error != CALLALIO_ERROR.CALLALIO_NO_ERROR)
				{
					return error;
				}

				List<PresetPositionName> names = new List<PresetPositionName>();
				for(int i = 0; i < num; i++)
				{
					// The stride is the marshaled size of PresetPositionName, the layout the
					// native array uses. It is not the size of the managed object. Element i
					// starts i * stride bytes past ptr_pr.
					IntPtr pos = new IntPtr(ptr_pr.ToInt64() + (i * Marshal.SizeOf(typeof(PresetPositionName))));
					// PtrToStructure builds a managed copy of each entry, so the list stays usable
					// after the native buffer is released below.
					names.Add((PresetPositionName)Marshal.PtrToStructure(pos, typeof(PresetPositionName)));
				}

				// The release comes only after every entry has been copied. Moving it above the
				// loop would leave the loop reading memory the native library has been told it may
				// reclaim.
				Proxy.sncwReleasePresetPositionListEx(Handle, ref ptr_pr);
				val = names;
				return CALLALIO_ERROR.CALLALIO_NO_ERROR;
			}

			/// <summary>
			/// Corresponds to the "set" command ("PresetPosition.List") from SDK API.
			/// The API which was added from SNCv2.0
			/// Sets the supported preset position list specified for "index.cgi".
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">List of preset position name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionListEx(int Handle, uint codec_id, List<PresetPositionName> val)
			{
				// The structs are copied into an array so the native call receives a contiguous
				// block plus its count. An empty list sends count 0, and a null list throws before
				// the native call.
				PresetPositionName[] p = val.ToArray();
				return helper.MapErrCode(Proxy.sncwSetPresetPositionListEx(Handle, codec_id, p, p.Length));
			}

			/// <summary>
			/// Corresponds to the "id_range" command ("presetposition.moveonsensor") from SDK API.
			/// The API which was added from SNCv3.0 / Gets the range (it corresponds to the maximum value / minimum value) of ID specified by "presetposition.moveonsensor" command at camctrl.cgi.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">ID name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR IdRangePresetPositionMoveOnSensorEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// This range bounds the id given to GetPresetPositionMoveOnSensorEx and
				// SetPresetPositionMoveOnSensorEx.
				return helper.MapErrCode(Proxy.sncwIdRangePresetPositionMoveOnSensorEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("PresetPosition.{id}.MoveOnSensor") from SDK API.
			/// The API which was added from SNCv3.0 / Gets the direction, to which the camera is to move, for each preset id.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Preset Position ID</param>
			/// <param name="val">Preset position id name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetPresetPositionMoveOnSensorEx(int Handle, uint codec_id, uint id, ref uint val)
			{
				// The native argument order is id, then codec_id, the opposite of this method's
				// signature. Both are uint, so a swap would not be caught by the compiler.
				return helper.MapErrCode(Proxy.sncwGetPresetPositionMoveOnSensorEx(Handle, id, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("PresetPosition.{id}.MoveOnSensor") from SDK API.
			/// The API which was added from SNCv3.0 / Sets the direction, to which the camera is to move, for each preset id.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Preset Position ID</param>
			/// <param name="val">Preset position id name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionMoveOnSensorEx(int Handle, uint codec_id, uint id, uint val)
			{
				// Same reversed order as the get call: id first, then codec_id.
				return helper.MapErrCode(Proxy.sncwSetPresetPositionMoveOnSensorEx(Handle, id, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("presetposition.home") from SDK API.
			/// The API which was added from SNCv3.0
			/// Acquires the supported range (flags) of the home position operation
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">flags</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsHomePositionEx(int Handle, uint codec_id, ref uint val)
			{
				// val is a set of flags for the supported home position operations. The value
				// passed to SetHomePositionEx should be one of them.
				return helper.MapErrCode(Proxy.sncwOptionsHomePositionEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("presetposition.home") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the home position operation
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">home position operation</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetHomePositionEx(int Handle, uint codec_id, HOME_POSITION_OPERATION_TYPE val)
			{
				return helper.MapErrCode(Proxy.sncwSetHomePositionEx(Handle, codec_id, val));
			}

			/// <summary>
			/// The API which was added from SNCv3.0
			/// Gets the pan, tilt and zoom position of the home position
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="pan_position">Pan position</param>
			/// <param name="tilt_position">Tilt position</param>
			/// <param name="zoom_position">Zoom position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetHomePositionPropertyEx(int Handle, uint codec_id, ref double pan_position, ref double tilt_position, ref double zoom_position)
			{
				return helper.MapErrCode(Proxy.sncwGetHomePositionPropertyEx(Handle, codec_id, ref pan_position, ref tilt_position, ref zoom_position));
			}

			/// <summary>
			/// The API which was added from SNCv3.0
			/// Gets the solid pan tilt zoom flag
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">solid pan tilt zoom flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetSolidPanTiltZoomEx(int Handle, uint codec_id, ref bool val)
			{
				return helper.MapErrCode(Proxy.sncwGetSolidPanTiltZoomEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// The API which was added from SNCv3.0
			/// Turns on or off the solid pan tilt zoom
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Flag to be set</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetSolidPanTiltZoomEx(int Handle, uint codec_id, bool val)
			{
				return helper.MapErrCode(Proxy.sncwSetSolidPanTiltZoomEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the set value of the tour function flag.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">tour enable flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourFunctionEx(int Handle, uint codec_id, ref bool val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourFunctionEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the tour function flag.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">tour enable flag to be set</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourFunctionEx(int Handle, uint codec_id, bool val)
			{

				return helper.MapErrCode(Proxy.sncwSetTourFunctionEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.ResumeMode.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets  the preset tour is performed again if the camera is moved physically while the preset tour is performed
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">resume mode enable flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourResumeModeEx(int Handle, uint codec_id, ref bool val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourResumeModeEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.ResumeMode.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Turns ON/OFF that the preset tour is performed again if the camera is moved physically while the preset tour is performed
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">codec_id</param>
			/// <param name="val">Setting value</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourResumeModeEx(int Handle, uint codec_id, bool val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourResumeModeEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Tour.ResumeTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the supported range of the time until the preset tour is performed again after the camera is moved physically
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">supported resume mode time (min, max, step)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsTourResumeTimeEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// The range gives the minimum, maximum and step for the resume time in seconds.
				// SetTourResumeTimeEx does not check its value against it.
				return helper.MapErrCode(Proxy.sncwOptionsTourResumeTimeEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.ResumeTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the time until the preset tour is performed again after the camera is moved physically while the preset tour is performed [s]
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">resume mode time [s]</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourResumeTimeEx(int Handle, uint codec_id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourResumeTimeEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.ResumeTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Configures the time until the preset tour is performed again after the camera is moved physically while the preset tour is performed [s]
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">resume mode time</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourResumeTimeEx(int Handle, uint codec_id, uint val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourResumeTimeEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.{id}.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the availability of the registered preset tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">ON / OFF of tour id</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourStatusEx(int Handle, uint codec_id, uint id, ref bool val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourStatusEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.{id}.Enable") from SDK API.
			/// The API which was added from SNCv3.0
			/// Turns ON/OFF the usage of the preset tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">To be ON / OFF of tour id</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourStatusEx(int Handle, uint codec_id, uint id, bool val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourStatusEx(Handle, codec_id, id, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Tour.{id}.Speed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get the supported speed range for each tour
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsTourSpeedEx(int Handle, uint id, ref RangeUint val)
			{
				// Unlike GetTourSpeedEx and SetTourSpeedEx, the options query takes only the tour
				// id and no codec id.
				return helper.MapErrCode(Proxy.sncwOptionsTourSpeedEx(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.{id}.Speed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get the preset tour speed of each tour ID
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourSpeedEx(int Handle, uint codec_id, uint id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourSpeedEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.{id}.Speed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Set the preset tour's speed for each tour ID
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourSpeedEx(int Handle, uint codec_id, uint id, uint val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourSpeedEx(Handle, codec_id, id, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Tour.{id}.PeriodMode") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get the supported tour period mode for each preset tour
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Supported Tour Period Mode</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsTourPeriodModeEx(int Handle, uint id, ref uint val)
			{
				// The options query takes only the tour id. The get and set calls for the period
				// mode also need a codec id.
				return helper.MapErrCode(Proxy.sncwOptionsTourPeriodModeEx(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.{id}.PeriodMode") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get the preset tour period mode for each preset tour
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour Period Mode</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourPeriodModeEx(int Handle, uint codec_id, uint id, ref PERIOD_MODE val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourPeriodModeEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.{id}.PeriodMode") from SDK API.
			/// The API which was added from SNCv3.0
			/// Set the preset tour period mode for each preset tour
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Tour Period Mode</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPeriodModeEx(int Handle, uint codec_id, uint id, PERIOD_MODE val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourPeriodModeEx(Handle, codec_id, id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.{id}.Period") from SDK API.
			/// The API which was added from SNCv3.0/ 
			/// Gets the settings of weekly period.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Schedule Tour ID</param>
			/// <param name="val">weekly period</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourPeriodWeeklyScheduleEx(int Handle, uint codec_id, uint id, ref WeeklyScheduleType val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourPeriodWeeklyScheduleEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.{id}.Period") from SDK API.
			/// The API which was added from SNCv3.0/ 
			/// Sets the weekly period.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Schedule Tour ID</param>
			/// <param name="val">Weekly period for tour</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPeriodWeeklyScheduleEx(int Handle, uint codec_id, uint id, ref WeeklyScheduleType val)
			{
				// The struct goes by ref even for this set call, because the Proxy method is
				// declared that way.
				return helper.MapErrCode(Proxy.sncwSetTourPeriodWeeklyScheduleEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.PreviewSequence") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the sequence value of the tour to be previewed.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">preset position values</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourPreviewSequenceListEx(int Handle, uint codec_id, ref List<uint> val)
			{
				// Same pattern as GetTourSequenceListEx: the native call allocates, num gives the
				// element count, and on error val is left unchanged.
				int num = 0;
				IntPtr ptr_pr = IntPtr.Zero;
				CALLALIO_ERROR error = helper.MapErrCode(Proxy.sncwGetTourPreviewSequenceListEx(Handle, codec_id, ref ptr_pr, ref num));
				if(error != CALLALIO_ERROR.CALLALIO_NO_ERROR)
				{
					return error;
				}

				List<uint> seq = new List<uint>();
				for(int i = 0; i < num; i++)
				{
					// Elements are 4 bytes apart, so element i is read at ptr_pr + i * 4. For
					// example, i = 5 reads at offset 20.
					IntPtr pos = new IntPtr(ptr_pr.ToInt64() + (i * Marshal.SizeOf(typeof(uint))));
					seq.Add((uint)Marshal.ReadInt32(pos));
				}

				// The preview sequence has its own release function. It must run only after the
				// loop has copied every value.
				Proxy.sncwReleaseTourPreviewSequenceListEx(Handle, ref ptr_pr);
				// On success val is always a new list, empty when num is 0.
				val = seq;
				return CALLALIO_ERROR.CALLALIO_NO_ERROR;
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.PreviewSequence") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the sequence value of the tour to be previewed.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">prset position values</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPreviewSequenceListEx(int Handle, uint codec_id, List<uint> val)
			{
				// The list is copied to an array, and the array's Length becomes the count. An
				// empty list sends count 0, and a null list throws before reaching the native
				// call.
				uint[] seq = val.ToArray();
				return helper.MapErrCode(Proxy.sncwSetTourPreviewSequenceListEx(Handle, codec_id, seq, seq.Length));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Tour.PreviewSpeed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the settable value of the preview speed of the tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Tour Preview Speed (Min/Max)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsTourPreviewSpeedEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// The returned range bounds the speed given to SetTourPreviewSpeedEx. That method
				// passes its value on without a check.
				return helper.MapErrCode(Proxy.sncwOptionsTourPreviewSpeedEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.PreviewSpeed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the preview speed of the preset tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Tour Preview Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourPreviewSpeedEx(int Handle, uint codec_id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourPreviewSpeedEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.PreviewSpeed") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the preview speed of the preset tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">Value to be set</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPreviewSpeedEx(int Handle, uint codec_id, uint val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourPreviewSpeedEx(Handle, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.PanTilt.Start") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Starts the camera to pan to left right / tilt up down.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="dir">Pan Tilt movement</param>
			/// <param name="speed">Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMovePanTiltStartEx(int Handle, uint codec_id, MOVE_DIRECTION dir, uint speed)
			{
				// speed is a uint percentage passed through unchanged. No check against 100 is
				// made here.
				return helper.MapErrCode(Proxy.sncwSetMovePanTiltStartEx(Handle, codec_id, dir, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Zoom.Start") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Starts the camera to zoom in or out.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="dir">Zoom In/Zoom Out movement</param>
			/// <param name="speed">Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveZoomStartEx(int Handle, uint codec_id, ZOOM_DIRECTION dir, uint speed)
			{
				// As with pan and tilt, the speed percentage is passed on without a range check.
				return helper.MapErrCode(Proxy.sncwSetMoveZoomStartEx(Handle, codec_id, dir, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Stop") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Stops pan and tilt.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="type">Move Type</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveStopEx(int Handle, uint codec_id, MOVE_TYPE type)
			{
				// Only the movement kind named by type is stopped. SetMoveStopAllEx takes no type
				// and stops every movement.
				return helper.MapErrCode(Proxy.sncwSetMoveStopEx(Handle, codec_id, type));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.PanTilt.Ratio") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Pans to left right / tilt up down by specifying the delta from the current camera position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="dir">Pan Tilt movement</param>
			/// <param name="ratio">Pan Tilt ratio (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMovePanTiltRatioEx(int Handle, uint codec_id, MOVE_DIRECTION dir, uint ratio)
			{
				return helper.MapErrCode(Proxy.sncwSetMovePanTiltRatioEx(Handle, codec_id, dir, ratio));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.PanTilt.Absolute") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the pan tilt position and moves the camera to the specified position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">codec type id</param>
			/// <param name="pan_position">Position (degrees)</param>
			/// <param name="tilt_position">Position (degrees)</param>
			/// <param name="speed">Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMovePanTiltAbsoluteEx(int Handle, uint codec_id, double pan_position, double tilt_position, uint speed)
			{
				// Pan and tilt are sent as given, in degrees, with no check against the camera's
				// range.
				return helper.MapErrCode(Proxy.sncwSetMovePanTiltAbsoluteEx(Handle, codec_id, pan_position, tilt_position, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.PanTilt.Relative") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Pans to left right / tilt up down by specifying the delta from the current camera position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="pan_delta">Position (degrees)</param>
			/// <param name="tilt_delta">Position (degrees)</param>
			/// <param name="speed">Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMovePanTiltRelativeEx(int Handle, uint codec_id, double pan_delta, double tilt_delta, uint speed)
			{
				// The deltas are relative to the current position. This wrapper passes them on as
				// given and does not track the position itself.
				return helper.MapErrCode(Proxy.sncwSetMovePanTiltRelativeEx(Handle, codec_id, pan_delta, tilt_delta, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Zoom.Absolute") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Zooming on the lens to the specified position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="zoom_position">Position (mm)</param>
			/// <param name="speed">Speed (%)</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveZoomAbsoluteEx(int Handle, uint codec_id, double zoom_position, uint speed)
			{
				// zoom_position is passed unchanged. Any range limit is not applied in this
				// method.
				return helper.MapErrCode(Proxy.sncwSetMoveZoomAbsoluteEx(Handle, codec_id, zoom_position, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Zoom.Relative") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Zoom the lens by specifying the delta from the current camera position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="zoom_delta">Value (mm)</param>
			/// <param name="speed">Speed (%) </param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveZoomRelativeEx(int Handle, uint codec_id, double zoom_delta, uint speed)
			{
				return helper.MapErrCode(Proxy.sncwSetMoveZoomRelativeEx(Handle, codec_id, zoom_delta, speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Absolute") from SDK API.
			/// The API which was added from SNCv3.0
			/// Pans the specified item.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="pan_position">Pan Position (degrees) 215 or under</param>
			/// <param name="tilt_position">Tilt Position (degrees) 91 or under</param>
			/// <param name="zoom_position">Zoom Position (mm) 215 or under</param>
			/// <param name="focus_position">Focus Position (mm) 215 or under</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveAbsoluteEx(int Handle, uint codec_id, double pan_position, double tilt_position, double zoom_position, double focus_position)
			{
				// All four positions are passed through unchanged. The limits listed in the
				// summary are not checked in this method.
				return helper.MapErrCode(Proxy.sncwSetMoveAbsoluteEx(Handle, codec_id, pan_position, tilt_position, zoom_position, focus_position));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.PanTiltZoom2") from SDK API.
			/// The API which was added from SNCv3.1 / Continuously rotates a higher priority order.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="pan_speed">Pan speed (%) -100 or more, 100 or under</param>
			/// <param name="tilt_speed">Tilt speed (%) -100 or more, 100 or under</param>
			/// <param name="zoom_speed">Zoom speed (%) -100 or more, 100 or under</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMovePanTiltZoomEx2(int Handle, uint codec_id, int pan_speed, int tilt_speed, int zoom_speed)
			{
				// The speeds are signed ints, unlike the uint speeds of the other move calls. They
				// are passed on without any range check here, so the -100 to 100 limits in the
				// summary are not enforced by this wrapper.
				return helper.MapErrCode(Proxy.sncwSetMovePanTiltZoomEx2(Handle, codec_id, pan_speed, tilt_speed, zoom_speed));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.{id}") from SDK API.
			///
			///
			/// The API which was added from SNCv3.0 /
			/// Moves the camera head to the preset position specified by the ID.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Preset Position ID</param>
			/// <param name="speed">Speed of Preset Position Move</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionMoveEx(int Handle, uint codec_id, uint id, uint speed)
			{

				// id should lie in the range reported by IdRangePresetPositionEx. This method does
				// not check it.
				return helper.MapErrCode(Proxy.sncwSetPresetPositionMoveEx(Handle, codec_id, id, speed));
			}

			/// <summary>
			/// Corresponds to the "id_range" command ("presetposition") from SDK API.
			/// The API which was added from SNCv3.0 / Gets the range (it corresponds to the maximum value / minimum value) of the specified preset position Id.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">ID name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR IdRangePresetPositionEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// The returned range bounds the id values accepted by SetPresetPositionMoveEx and
				// the other per-preset calls. None of them check against it here.
				return helper.MapErrCode(Proxy.sncwIdRangePresetPositionEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// This function has been deprecated.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Index</param>
			/// <param name="name">Name</param>
			/// <param name="val">Flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionSetCurrentEx2(int Handle, uint codec_id, uint id, String name, bool val)
			{
				// This call still reaches the native library, despite the deprecation note in the
				// summary.
				return helper.MapErrCode(Proxy.sncwSetPresetPositionSetCurrentEx2(Handle, codec_id, id, name, val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("PresetPosition.Clear") from SDK API.
			/// The API which was added from SNCv3.0
			/// Clears the preset memory.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">ID of the preset position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionClearEx(int Handle, uint codec_id, List<uint> val)
			{
				// The IDs are copied to an array, and its Length is sent as the count. A null list
				// throws here, and an empty list sends count 0.
				uint[] i = val.ToArray();
				return helper.MapErrCode(Proxy.sncwSetPresetPositionClearEx(Handle, codec_id, i, i.Length));
			}

			/// <summary>
			/// Corresponds to the "set" command ("PresetPosition.Clear") from SDK API.
			/// The API which was added from SNCv3.0
			/// Clears the particular preset memory.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">IDs of the preset position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionThumbnailClearEx(int Handle, uint codec_id, List<uint> val)
			{
				// As in SetPresetPositionClearEx, the array length is the count, and a null list
				// throws before the native call.
				uint[] i = val.ToArray();
				return helper.MapErrCode(Proxy.sncwSetPresetPositionThumbnailClearEx(Handle, codec_id, i, i.Length));
			}

			/// <summary>
			/// Corresponds to the "set" command ("PresetPosition.Clear") from SDK API.
			/// The API which was added from SNCv3.0
			/// Deletes the thumbnail specified by the preset position Id.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Index of preset position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetPresetPositionThumbnailDeleteEx(int Handle, uint codec_id, uint id)
			{
				return helper.MapErrCode(Proxy.sncwSetPresetPositionThumbnailDeleteEx(Handle, codec_id, id));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.Preview.Start") from SDK API.
			/// The API which was added from SNCv3.0
			/// Previews the tour.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPreviewStartEx(int Handle, uint codec_id, uint id)
			{
				return helper.MapErrCode(Proxy.sncwSetTourPreviewStartEx(Handle, codec_id, id));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.Preview.Copy") from SDK API.
			/// The API which was added from SNCv3.0
			/// Copies the tour to the preview area.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourPreviewCopyEx(int Handle, uint codec_id, uint id)
			{
				return helper.MapErrCode(Proxy.sncwSetTourPreviewCopyEx(Handle, codec_id, id));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Move.Stop") from SDK API.
			///
			///
			/// The API which was added from SNCv3.1 /
			/// Stops all movings that are currently working.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetMoveStopAllEx(int Handle, uint codec_id)
			{
				// No movement type is given, in contrast to SetMoveStopEx, which stops one kind
				// only.
				return helper.MapErrCode(Proxy.sncwSetMoveStopAllEx(Handle, codec_id));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Image.Flip") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get flag for image flip function
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">flag for image flip for all codecs</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetImageFlipFunction(int Handle, ref bool val)
			{
				// There is no codec id parameter. A single flag covers all codecs.
				return helper.MapErrCode(Proxy.sncwGetImageFlipFunction(Handle, ref val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Tour.{id}.StayTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get supported range for stay time of each preset tour
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Stay time [s]</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsTourStayTimeEx(int Handle, uint id, ref RangeUint val)
			{
				// Like the other tour options calls, this one has no codec id parameter, unlike
				// its get and set partners.
				return helper.MapErrCode(Proxy.sncwOptionsTourStayTimeEx(Handle, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Tour.{id}.StayTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Get the preset tour stay time of each tour ID
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Stay time [s]</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetTourStayTimeEx(int Handle, uint codec_id, uint id, ref uint val)
			{
				return helper.MapErrCode(Proxy.sncwGetTourStayTimeEx(Handle, codec_id, id, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Tour.{id}.StayTime") from SDK API.
			/// The API which was added from SNCv3.0
			/// Set the preset tour stay time of each tour ID
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Tour ID</param>
			/// <param name="val">Stay time [s]</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetTourStayTimeEx(int Handle, uint codec_id, uint id, uint val)
			{
				return helper.MapErrCode(Proxy.sncwSetTourStayTimeEx(Handle, codec_id, id, val));
			}

			/// <summary>
			/// Corresponds to the "id_range" command ("superimpose.position") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the range (it corresponds to the minimum value / maximum value) of the specified 
			/// superimpose position id by "superimpose.position" command at camctrl.cgi.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">range id name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR IdRangeSuperimposePosition(int Handle, ref RangeUint val)
			{
				// This form has no codec id. IdRangeSuperimposePositionEx is the variant that
				// takes one.
				return helper.MapErrCode(Proxy.sncwIdRangeSuperimposePosition(Handle, ref val));
			}

			/// <summary>
			/// Corresponds to the "id_range" command ("superimpose.position") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the range (it corresponds to the minimum value / maximum value) of the specified 
			/// superimpose position id by "superimpose.position" command at camctrl.cgi.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">range id name</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR IdRangeSuperimposePositionEx(int Handle, uint codec_id, ref RangeUint val)
			{
				// This variant takes a codec id. It is otherwise the same query as
				// IdRangeSuperimposePosition.
				return helper.MapErrCode(Proxy.sncwIdRangeSuperimposePositionEx(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Superimpose.{id}.Position") from SDK API.
			/// The API which was added from SNCv3.0
			/// Enquires the position of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="val">flags</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR OptionsSuperimposePositionEx2(int Handle, uint codec_id, ref uint val)
			{
				// val is a set of flags listing the positions that can be chosen. It is not a
				// single position.
				return helper.MapErrCode(Proxy.sncwOptionsSuperimposePositionEx2(Handle, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Superimpose.{id}.Position") from SDK API.
			/// The API which was added from SNCv3.0
			/// Gets the position of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Position id</param>
			/// <param name="val">Position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetSuperimposePositionEx2(int Handle, uint codec_id, uint id, ref SUPERIMPOSE_POSITION val)
			{
				// The native call takes id before codec_id. Keep this order when editing, because
				// both are uint.
				return helper.MapErrCode(Proxy.sncwGetSuperimposePositionEx2(Handle, id, codec_id, ref val));
			}

			/// <summary>
			/// Corresponds to the "Set" command ("Superimpose.{id}.Position") from SDK API.
			/// The API which was added from SNCv3.0
			/// Sets the position of the superimpose.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="codec_id">Codec type id</param>
			/// <param name="id">Position id</param>
			/// <param name="val">Position</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetSuperimposePositionEx2(int Handle, uint codec_id, uint id, SUPERIMPOSE_POSITION val)
			{
				// Same reversed order as GetSuperimposePositionEx2: id first, then codec_id.
				return helper.MapErrCode(Proxy.sncwSetSuperimposePositionEx2(Handle, id, codec_id, val));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Image.WashedoutImageControl") from SDK API.
			/// The API which was added from SNCv3.0.2
			/// Gets washed out image control.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">Boolean flag for washed out image control</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetWashedoutImageControl(int Handle, ref bool val)
			{

				return helper.MapErrCode(Proxy.sncwGetWashedoutImageControl(Handle, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("Image.WashedoutImageControl") from SDK API.
			/// The API which was added from SNCv3.0.2
			/// Sets washed out image control.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">Value to be set</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetWashedoutImageControl(int Handle, bool val)
			{
				return helper.MapErrCode(Proxy.sncwSetWashedoutImageControl(Handle, val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("Event.Trigger") from SDK API.
			/// The API which was added from SNCv2.0
			/// Gets the supported types of the event.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">SN_EVENT_FUNCTION_FLAGE Event Flag</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SupportTypesEvent(int Handle, ref uint val)
			{
				// val is a set of event flags rather than a single event type.
				return helper.MapErrCode(Proxy.sncwSupportTypesEvent(Handle, ref val));
			}

			/// <summary>
			/// Corresponds to the "options" command ("AlarmOutput.Manual") from SDK API.
			/// The API which was added from SNCv2.0
			/// Gets the supported types of the alarm output.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="val">Supported flags of the AlarmOutput.Manual parameter.</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SupportTypesAlarmOutput(int Handle, ref uint val)
			{
				// val is a set of flags for the supported AlarmOutput.Manual settings.
				return helper.MapErrCode(Proxy.sncwSupportTypesAlarmOutput(Handle, ref val));
			}

			/// <summary>
			/// Corresponds to the "set" command ("imagezoom.{id}.Area") from SDK API.
			/// The API which was added from SNCv3.0
			/// The API that specifies the area to Zoom by align and the size.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="type">Codec type id</param>
			/// <param name="x">Align of x</param>
			/// <param name="y">Align of y</param>
			/// <param name="width">Width</param>
			/// <param name="height">Height</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetAreaZoom(int Handle, IMAGE_CODEC_TYPE type, int x, int y, int width, int height)
			{
				// The stream is chosen by codec type here, while SetAreaZoomEX chooses it by
				// streaming id. Both send x, y, width and height unchanged.
				return helper.MapErrCode(Proxy.sncwSetAreaZoom(Handle, type, x, y, width, height));
			}

			/// <summary>
			/// Corresponds to the "set" command ("imagezoom.{id}.Area") from SDK API.
			/// The API which was added from SNCv3.0
			/// The API that specifies the area to Zoom by align and the size.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="id_Streaming">Streaming id</param>
			/// <param name="x">Align of x</param>
			/// <param name="y">Align of y</param>
			/// <param name="width">Width</param>
			/// <param name="height">Height</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR SetAreaZoomEX(int Handle, uint id_Streaming, int x, int y, int width, int height)
			{
				// The stream is chosen by streaming id rather than codec type. The rectangle
				// values are passed on without checks.
				return helper.MapErrCode(Proxy.sncwSetAreaZoomEx(Handle, id_Streaming, x, y, width, height));
			}

			/// <summary>
			/// Corresponds to the "get" command ("Move.Absolute") from SDK API.
			/// The API which was added from SNCv2.0
			/// Gets the pan tilt position.
			/// </summary>
			/// <param name="Handle">Module ID</param>
			/// <param name="pan_position">Pan Position (degrees) 215 or under</param>
			/// <param name="tilt_position">Tilt Position (degrees) 91 or under</param>
			/// <param name="zoom_position">Zoom Position (mm) 215 or under</param>
			/// <param name="focus_position">Focus Position (mm) 215 or under</param>
			/// <returns>Error code</returns>
			public static CALLALIO_ERROR GetMoveAbsolute(int Handle, ref double pan_position, ref double tilt_position, ref double zoom_position, ref double focus_position)
			{
				return helper.MapErrCode(Proxy.sncwGetMoveAbsolute(Handle, ref pan_position, ref tilt_position, ref zoom_position, ref focus_position));
			}
		}
	}
