/*
 * Static wrappers forward camera reads and writes to Proxy entry points, and helper.MapErrCode
 * turns each raw result into the error enum. The settings covered are VMF, tampering, gamma,
 * certificates, bandwidth, serial, gain, resolution, focus, IR, emergency, audio detection and
 * edge storage. Every method passes its int Handle through unchanged and keeps no state of its
 * own, so this part of the class adds no call order beyond what the device imposes. Getters fill
 * ref arguments, setters pass values, and id or type arguments pick a channel or feature. Three
 * Options methods differ: they receive a native pointer and an element count, then copy the
 * elements into a new managed List.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections.Generic;

using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper {
 public partial class CGIWrapper {
  /// <summary>
  /// Reads the on/off flag of the VMF feature picked by type into val. The mapped code is returned
  /// without inspection, so callers should test it before relying on val.
  /// </summary>
  public static CALLALIO_ERROR GetVmfFunction(int Handle,
                                       VMF_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetVmfFunction(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the VMF flag for one type; the bool goes straight to Proxy, and any rejection surfaces
  /// only through the mapped return code.
  /// </summary>
  public static CALLALIO_ERROR SetVmfFunction(int Handle,
                                       VMF_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetVmfFunction(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Fills val with a raw uint describing supported tampering types; this layer does not decode it,
  /// so interpreting its bits or values is left to the caller.
  /// </summary>
  public static CALLALIO_ERROR SupportTypesTamperingType(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwSupportTypesTamperingType(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Per-type read of the tampering flag; type is forwarded as the enum value and is not checked
  /// here against what SupportTypesTamperingType reported.
  /// </summary>
  public static CALLALIO_ERROR GetTamperingFunction(int Handle,
                                       TAMPERING_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetTamperingFunction(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Per-type write of the tampering flag, mirroring GetTamperingFunction with the same type
  /// argument.
  /// </summary>
  public static CALLALIO_ERROR SetTamperingFunction(int Handle,
                                       TAMPERING_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetTamperingFunction(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Gets the allowed gamma values as a list. Proxy hands back a native pointer and a count, and
  /// the loop copies each double into managed memory.
  /// </summary>
  public static CALLALIO_ERROR OptionsGammaValue(int Handle,
                                       ref List<double> opts) {
    // Starts at zero so that, if the call succeeds but writes no count, the loop runs zero times
    // and an empty list is returned.
    int size=0;
    // Proxy writes the buffer address through this ref; it stays IntPtr.Zero until then.
    IntPtr ptrOpts=IntPtr.Zero;
    CALLALIO_ERROR ret=helper.MapErrCode(Proxy.sncwOptionsGammaValue(Handle, ref ptrOpts,
                                       ref size));
    // Early return on any non-success code leaves opts exactly as the caller passed it, so an old
    // list survives a failed query.
    if(ret != CALLALIO_ERROR.CAMERA_SUCCESS) {
      return ret;
    }
    // A fresh list is built instead of appending to opts, so previous contents are replaced rather
    // than merged.
    List<double> rangeOpts=new List<double>();
    for (int i = 0; i < size; i++)
    {
      // Each element sits at base + i times the element size. For doubles the size is 8, so with
      // size 3 the reads come from offsets 0, 8 and 16. Casting to Int64 lets the addition work
      // for both 32-bit and 64-bit pointers.
      IntPtr pNode = (IntPtr)((Int64)ptrOpts + i * Marshal.SizeOf(typeof(double)));
      // PtrToStructure returns a boxed double, which the cast unboxes before it is added.
      rangeOpts.Add((double)Marshal.PtrToStructure(pNode, typeof(double)));
    }
    // opts is assigned only after every element has been copied, so the caller never sees a partly
    // filled list.
    opts=rangeOpts;
    return CALLALIO_ERROR.CAMERA_SUCCESS;
  }

  /// <summary>
  /// Reads the current gamma value as a double into val.
  /// </summary>
  public static CALLALIO_ERROR GetGammaValue(int Handle,
                                       ref double val) {
    return helper.MapErrCode(Proxy.sncwGetGammaValue(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Sends the gamma value as is; nothing here checks that it appears in the list from
  /// OptionsGammaValue.
  /// </summary>
  public static CALLALIO_ERROR SetGammaValue(int Handle,
                                       double val) {
    return helper.MapErrCode(Proxy.sncwSetGammaValue(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the client certificate flag for the security type given.
  /// </summary>
  public static CALLALIO_ERROR GetClientCertificateStatus(int Handle,
                                       SECURITY_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetClientCertificateStatus(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the client certificate flag for one security type; each type is set by a separate call.
  /// </summary>
  public static CALLALIO_ERROR SetClientCertificateStatus(int Handle,
                                       SECURITY_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetClientCertificateStatus(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Reads the bandwidth for the channel selected by id as a double; id is passed unchecked.
  /// </summary>
  public static CALLALIO_ERROR GetBandWidthEx(int Handle,
                                       uint id,
                                       ref double val) {
    return helper.MapErrCode(Proxy.sncwGetBandWidthEx(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Writes the bandwidth for one id; the double is forwarded without range checks.
  /// </summary>
  public static CALLALIO_ERROR SetBandWidthEx(int Handle,
                                       uint id,
                                       double val) {
    return helper.MapErrCode(Proxy.sncwSetBandWidthEx(Handle,id,
                                                     val));
  }

  /// <summary>
  /// Reads the area select flag into val.
  /// </summary>
  public static CALLALIO_ERROR GetAreaSelectStatusEx(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetAreaSelectStatusEx(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the area select flag.
  /// </summary>
  public static CALLALIO_ERROR SetAreaSelectStatusEx(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetAreaSelectStatusEx(Handle,
                                                     val));
  }

  /// <summary>
  /// Options query returning a raw uint, while the matching getter and setter use the
  /// SERIAL_PROTOCOL enum; matching one against the other is left to the caller.
  /// </summary>
  public static CALLALIO_ERROR OptionsSerialProtocol(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsSerialProtocol(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the serial protocol straight into the enum through ref.
  /// </summary>
  public static CALLALIO_ERROR GetSerialProtocol(int Handle,
                                       ref SERIAL_PROTOCOL val) {
    return helper.MapErrCode(Proxy.sncwGetSerialProtocol(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the serial protocol enum value unchanged.
  /// </summary>
  public static CALLALIO_ERROR SetSerialProtocol(int Handle,
                                       SERIAL_PROTOCOL val) {
    return helper.MapErrCode(Proxy.sncwSetSerialProtocol(Handle,
                                                     val));
  }

  /// <summary>
  /// Read-only flag: this part of the class offers no matching setter.
  /// </summary>
  public static CALLALIO_ERROR GetPrivacyMaskingAvailable(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetPrivacyMaskingAvailable(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Returns the azimuth mode options as a raw uint, unlike the enum-typed getter and setter that
  /// follow.
  /// </summary>
  public static CALLALIO_ERROR OptionsSuperimposeAzimuthMode(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsSuperimposeAzimuthMode(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the superimpose azimuth mode into its enum.
  /// </summary>
  public static CALLALIO_ERROR GetSuperimposeAzimuthMode(int Handle,
                                       ref SUPERIMPOSE_AZIMUTH_MODE val) {
    return helper.MapErrCode(Proxy.sncwGetSuperimposeAzimuthMode(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the superimpose azimuth mode enum.
  /// </summary>
  public static CALLALIO_ERROR SetSuperimposeAzimuthMode(int Handle,
                                       SUPERIMPOSE_AZIMUTH_MODE val) {
    return helper.MapErrCode(Proxy.sncwSetSuperimposeAzimuthMode(Handle,
                                                     val));
  }

  /// <summary>
  /// Fills the caller's ImageSizeType struct through ref; the struct is read-only here, with no
  /// setter.
  /// </summary>
  public static CALLALIO_ERROR GetImageMaxSize(int Handle,
                                       ref ImageSizeType val) {
    return helper.MapErrCode(Proxy.sncwGetImageMaxSize(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the horizontal tilt limit flag.
  /// </summary>
  public static CALLALIO_ERROR GetHorizontalTiltLimitAvailable(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetHorizontalTiltLimitAvailable(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the horizontal tilt limit flag.
  /// </summary>
  public static CALLALIO_ERROR SetHorizontalTiltLimitAvailable(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetHorizontalTiltLimitAvailable(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the channel id as a uint.
  /// </summary>
  public static CALLALIO_ERROR GetChannelId(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetChannelId(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Fills a RangeUint in one call. The id taken by the alarm-buffer Ex getters below is not
  /// checked against it here.
  /// </summary>
  public static CALLALIO_ERROR IdRangeAlarmBufferMaxTime(int Handle,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwIdRangeAlarmBufferMaxTime(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Returns two values from one call: pre and post are both filled through ref for the given id.
  /// </summary>
  public static CALLALIO_ERROR GetAlarmBufferMaxTimeEx(int Handle,
                                       uint id,
                                       ref uint pre,
                                       ref uint post) {
    return helper.MapErrCode(Proxy.sncwGetAlarmBufferMaxTimeEx(Handle,id,
                                                     ref pre,
                                                     ref post));
  }

  /// <summary>
  /// Single-value counterpart of GetAlarmBufferMaxTimeEx for the same id.
  /// </summary>
  public static CALLALIO_ERROR GetAlarmBufferMaxTimeTotalEx(int Handle,
                                       uint id,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetAlarmBufferMaxTimeTotalEx(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Tampering level options arrive as a raw uint, while Get and Set below use TAMPERING_LEVEL.
  /// </summary>
  public static CALLALIO_ERROR OptionsTamperingLevel(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsTamperingLevel(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the tampering level into its enum.
  /// </summary>
  public static CALLALIO_ERROR GetTamperingLevel(int Handle,
                                       ref TAMPERING_LEVEL val) {
    return helper.MapErrCode(Proxy.sncwGetTamperingLevel(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the tampering level enum.
  /// </summary>
  public static CALLALIO_ERROR SetTamperingLevel(int Handle,
                                       TAMPERING_LEVEL val) {
    return helper.MapErrCode(Proxy.sncwSetTamperingLevel(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the current tampering status flag.
  /// </summary>
  public static CALLALIO_ERROR GetTamperingStatus(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetTamperingStatus(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Takes only the handle: the clear request carries no value.
  /// </summary>
  public static CALLALIO_ERROR SetTamperingStatusClear(int Handle) {
    return helper.MapErrCode(Proxy.sncwSetTamperingStatusClear(Handle));
  }

  /// <summary>
  /// Same pattern as OptionsGammaValue, but copies uint elements. With a 4-byte stride and size 3,
  /// it reads offsets 0, 4 and 8.
  /// </summary>
  public static CALLALIO_ERROR OptionsMaxGain(int Handle,
                                       ref List<uint> opts) {
    int size=0;
    IntPtr ptrOpts=IntPtr.Zero;
    CALLALIO_ERROR ret=helper.MapErrCode(Proxy.sncwOptionsMaxGain(Handle, ref ptrOpts,
                                       ref size));
    // On failure opts is left untouched and the mapped code is returned.
    if(ret != CALLALIO_ERROR.CAMERA_SUCCESS) {
      return ret;
    }
    List<uint> rangeOpts=new List<uint>();
    for (int i = 0; i < size; i++)
    {
      // Element i is at base + i * 4, since Marshal.SizeOf(UInt32) is 4.
      IntPtr pNode = (IntPtr)((Int64)ptrOpts + i * Marshal.SizeOf(typeof(UInt32)));
      // Unboxes each boxed UInt32 before it is added.
      rangeOpts.Add((uint)Marshal.PtrToStructure(pNode, typeof(UInt32)));
    }
    // The list is handed back only once the full copy succeeds.
    opts=rangeOpts;
    return CALLALIO_ERROR.CAMERA_SUCCESS;
  }

  /// <summary>
  /// Reads the auto gain control max gain as a uint.
  /// </summary>
  public static CALLALIO_ERROR GetAutoGainControlMaxGain(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetAutoGainControlMaxGain(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the max gain without checking it against OptionsMaxGain's list.
  /// </summary>
  public static CALLALIO_ERROR SetAutoGainControlMaxGain(int Handle,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetAutoGainControlMaxGain(Handle,
                                                     val));
  }

  /// <summary>
  /// Max gain level options as a raw uint; Get and Set use the MAX_GAIN_LEVEL enum.
  /// </summary>
  public static CALLALIO_ERROR OptionsMaxGainLevel(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsMaxGainLevel(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the max gain level into its enum.
  /// </summary>
  public static CALLALIO_ERROR GetAutoGainControlMaxGainLevel(int Handle,
                                       ref MAX_GAIN_LEVEL val) {
    return helper.MapErrCode(Proxy.sncwGetAutoGainControlMaxGainLevel(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the max gain level enum.
  /// </summary>
  public static CALLALIO_ERROR SetAutoGainControlMaxGainLevel(int Handle,
                                       MAX_GAIN_LEVEL val) {
    return helper.MapErrCode(Proxy.sncwSetAutoGainControlMaxGainLevel(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the day/night sync flag for easy focus.
  /// </summary>
  public static CALLALIO_ERROR GetDayNightSyncEasyFocus(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetDayNightSyncEasyFocus(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the day/night sync flag for easy focus.
  /// </summary>
  public static CALLALIO_ERROR SetDayNightSyncEasyFocus(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetDayNightSyncEasyFocus(Handle,
                                                     val));
  }

  /// <summary>
  /// Copies native ImageSizeType structs into a list, following the same null-safe early-return
  /// flow as the other list Options methods.
  /// </summary>
  public static CALLALIO_ERROR OptionsMaxResolution(int Handle,
                                       ref List<ImageSizeType> opts) {
    int size=0;
    IntPtr ptrOpts=IntPtr.Zero;
    CALLALIO_ERROR ret=helper.MapErrCode(Proxy.sncwOptionsMaxResolution(Handle, ref ptrOpts,
                                       ref size));
    // Failure leaves opts as passed.
    if(ret != CALLALIO_ERROR.CAMERA_SUCCESS) {
      return ret;
    }
    List<ImageSizeType> rangeOpts=new List<ImageSizeType>();
    for (int i = 0; i < size; i++)
    {
      // The stride is the unmanaged size of ImageSizeType as Marshal computes it from the struct's
      // layout, not its managed size.
      IntPtr pNode = (IntPtr)((Int64)ptrOpts + i * Marshal.SizeOf(typeof(ImageSizeType)));
      // Each element is marshalled into a new struct, so the list holds copies independent of the
      // native buffer.
      rangeOpts.Add((ImageSizeType)Marshal.PtrToStructure(pNode, typeof(ImageSizeType)));
    }
    // opts is set only after all size elements are read.
    opts=rangeOpts;
    return CALLALIO_ERROR.CAMERA_SUCCESS;
  }

  /// <summary>
  /// Reads the max resolution into the caller's struct.
  /// </summary>
  public static CALLALIO_ERROR GetMaxResolution(int Handle,
                                       ref ImageSizeType val) {
    return helper.MapErrCode(Proxy.sncwGetMaxResolution(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Takes val by value but hands Proxy a ref to this local copy, so anything written back through
  /// the ref never reaches the caller's variable.
  /// </summary>
  public static CALLALIO_ERROR SetMaxResolution(int Handle,
                                       ImageSizeType val) {
    return helper.MapErrCode(Proxy.sncwSetMaxResolution(Handle,ref 
                                                    val));
  }

  /// <summary>
  /// Reads the WideD flag.
  /// </summary>
  public static CALLALIO_ERROR GetWideDFunction(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetWideDFunction(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the WideD flag.
  /// </summary>
  public static CALLALIO_ERROR SetWideDFunction(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetWideDFunction(Handle,
                                                     val));
  }

  /// <summary>
  /// Write-only here: a uint is sent for easy focus, and no getter exists in this part of the
  /// class.
  /// </summary>
  public static CALLALIO_ERROR SetEasyFocus(int Handle,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetEasyFocus(Handle,
                                                     val));
  }

  /// <summary>
  /// Handle-only command with no payload.
  /// </summary>
  public static CALLALIO_ERROR SetFocusZoomInitialize(int Handle) {
    return helper.MapErrCode(Proxy.sncwSetFocusZoomInitialize(Handle));
  }

  /// <summary>
  /// Fills a signed RangeInt, so the relative focus steps it bounds can be negative.
  /// </summary>
  public static CALLALIO_ERROR OptionsFocusZoomRelativeFocus(int Handle,
                                       ref RangeInt val) {
    return helper.MapErrCode(Proxy.sncwOptionsFocusZoomRelativeFocus(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Sends a signed relative focus step; it is not checked against the range from
  /// OptionsFocusZoomRelativeFocus.
  /// </summary>
  public static CALLALIO_ERROR SetFocusZoomRelativeFocus(int Handle,
                                       int val) {
    return helper.MapErrCode(Proxy.sncwSetFocusZoomRelativeFocus(Handle,
                                                     val));
  }

  /// <summary>
  /// Zoom and focus steps go in a single call, both signed.
  /// </summary>
  public static CALLALIO_ERROR SetFocusZoomRelativeZoomFocus(int Handle,
                                       int zoom,
                                       int focus) {
    return helper.MapErrCode(Proxy.sncwSetFocusZoomRelativeZoomFocus(Handle,zoom,
                                                     focus));
  }

  /// <summary>
  /// Per-id I-frame ratio range as a RangeUint.
  /// </summary>
  public static CALLALIO_ERROR OptionsIframeRatioEx(int Handle,
                                       uint id,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwOptionsIframeRatioEx(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Reads the I-frame ratio for one id.
  /// </summary>
  public static CALLALIO_ERROR GetIframeRatioEx(int Handle,
                                       uint id,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetIframeRatioEx(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Writes the I-frame ratio for one id without a range check.
  /// </summary>
  public static CALLALIO_ERROR SetIframeRatioEx(int Handle,
                                       uint id,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetIframeRatioEx(Handle,id,
                                                     val));
  }

  /// <summary>
  /// Range of the IR illuminator max strength.
  /// </summary>
  public static CALLALIO_ERROR OptionsIrIlluminatorMaxStrength(int Handle,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwOptionsIrIlluminatorMaxStrength(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the IR illuminator max strength.
  /// </summary>
  public static CALLALIO_ERROR GetIrIlluminatorMaxStrength(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetIrIlluminatorMaxStrength(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the IR illuminator max strength as a uint.
  /// </summary>
  public static CALLALIO_ERROR SetIrIlluminatorMaxStrength(int Handle,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetIrIlluminatorMaxStrength(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads whether the IR illuminator follows day/night.
  /// </summary>
  public static CALLALIO_ERROR GetIrIlluminatorSyncDayNight(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetIrIlluminatorSyncDayNight(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the IR illuminator day/night sync flag.
  /// </summary>
  public static CALLALIO_ERROR SetIrIlluminatorSyncDayNight(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetIrIlluminatorSyncDayNight(Handle,
                                                     val));
  }

  /// <summary>
  /// Raw uint of supported emergency types, left undecoded.
  /// </summary>
  public static CALLALIO_ERROR SupportTypesEmergencyType(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwSupportTypesEmergencyType(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the emergency flag for one EMERGENCY_TYPE.
  /// </summary>
  public static CALLALIO_ERROR GetEmergencyFunction(int Handle,
                                       EMERGENCY_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEmergencyFunction(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the emergency flag for one type.
  /// </summary>
  public static CALLALIO_ERROR SetEmergencyFunction(int Handle,
                                       EMERGENCY_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetEmergencyFunction(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Reads the cyclic notify flag, which is kept per emergency type.
  /// </summary>
  public static CALLALIO_ERROR GetEmergencyNotifyCyclic(int Handle,
                                       EMERGENCY_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEmergencyNotifyCyclic(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the cyclic notify flag for one emergency type.
  /// </summary>
  public static CALLALIO_ERROR SetEmergencyNotifyCyclic(int Handle,
                                       EMERGENCY_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetEmergencyNotifyCyclic(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Reads the serial termination flag.
  /// </summary>
  public static CALLALIO_ERROR GetSerialTermination(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetSerialTermination(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the serial termination flag.
  /// </summary>
  public static CALLALIO_ERROR SetSerialTermination(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetSerialTermination(Handle,
                                                     val));
  }

  /// <summary>
  /// Raw uint of supported camera id types.
  /// </summary>
  public static CALLALIO_ERROR SupportTypesCameraId(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwSupportTypesCameraId(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Range for the camera id of the given CAMERA_ID_TYPE.
  /// </summary>
  public static CALLALIO_ERROR OptionsCameraId(int Handle,
                                       CAMERA_ID_TYPE type,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwOptionsCameraId(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Reads the camera id for a type.
  /// </summary>
  public static CALLALIO_ERROR GetCameraId(int Handle,
                                       CAMERA_ID_TYPE type,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetCameraId(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the camera id for a type, without checking it against OptionsCameraId.
  /// </summary>
  public static CALLALIO_ERROR SetCameraId(int Handle,
                                       CAMERA_ID_TYPE type,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetCameraId(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Raw uint of supported audio detection types.
  /// </summary>
  public static CALLALIO_ERROR SupportTypesAudioDetectionType(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwSupportTypesAudioDetectionType(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the audio detection flag for one type.
  /// </summary>
  public static CALLALIO_ERROR GetAudioDetectionFunction(int Handle,
                                       AUDIO_DETECTION_TYPE type,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetAudioDetectionFunction(Handle,type,
                                                     ref val));
  }

  /// <summary>
  /// Writes the audio detection flag for one type.
  /// </summary>
  public static CALLALIO_ERROR SetAudioDetectionFunction(int Handle,
                                       AUDIO_DETECTION_TYPE type,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetAudioDetectionFunction(Handle,type,
                                                     val));
  }

  /// <summary>
  /// Audio sensitivity options as a raw uint; Get and Set use the enum.
  /// </summary>
  public static CALLALIO_ERROR OptionsAudioDetectionSensitivity(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsAudioDetectionSensitivity(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the audio detection sensitivity enum.
  /// </summary>
  public static CALLALIO_ERROR GetAudioDetectionSensitivity(int Handle,
                                       ref AUDIO_DETECTION_SENSITIVITY val) {
    return helper.MapErrCode(Proxy.sncwGetAudioDetectionSensitivity(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the audio detection sensitivity enum.
  /// </summary>
  public static CALLALIO_ERROR SetAudioDetectionSensitivity(int Handle,
                                       AUDIO_DETECTION_SENSITIVITY val) {
    return helper.MapErrCode(Proxy.sncwSetAudioDetectionSensitivity(Handle,
                                                     val));
  }

  /// <summary>
  /// Range for the manual audio sensitivity value.
  /// </summary>
  public static CALLALIO_ERROR OptionsAudioDetectionManualSensitivity(int Handle,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwOptionsAudioDetectionManualSensitivity(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the manual audio sensitivity.
  /// </summary>
  public static CALLALIO_ERROR GetAudioDetectionManualSensitivity(int Handle,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwGetAudioDetectionManualSensitivity(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the manual audio sensitivity without a range check.
  /// </summary>
  public static CALLALIO_ERROR SetAudioDetectionManualSensitivity(int Handle,
                                       uint val) {
    return helper.MapErrCode(Proxy.sncwSetAudioDetectionManualSensitivity(Handle,
                                                     val));
  }

  /// <summary>
  /// Read-only flag with no setter here.
  /// </summary>
  public static CALLALIO_ERROR GetAllConfigurationPresetFunction(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetAllConfigurationPresetFunction(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the dynamic range compressor flag.
  /// </summary>
  public static CALLALIO_ERROR GetDynamicRangeCompressor(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetDynamicRangeCompressor(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the dynamic range compressor flag.
  /// </summary>
  public static CALLALIO_ERROR SetDynamicRangeCompressor(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetDynamicRangeCompressor(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the near-IR compensation flag.
  /// </summary>
  public static CALLALIO_ERROR GetNearIrCompensation(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetNearIrCompensation(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the near-IR compensation flag.
  /// </summary>
  public static CALLALIO_ERROR SetNearIrCompensation(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetNearIrCompensation(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads whether WideD is turned off at night, separate from the WideD flag itself.
  /// </summary>
  public static CALLALIO_ERROR GetWideDFunctionOffInNight(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetWideDFunctionOffInNight(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the WideD night-off flag.
  /// </summary>
  public static CALLALIO_ERROR SetWideDFunctionOffInNight(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetWideDFunctionOffInNight(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the edge storage on/off flag.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageFunction(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageFunction(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the edge storage on/off flag.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageFunction(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageFunction(Handle,
                                                     val));
  }

  /// <summary>
  /// Reads the edge storage overwrite flag.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageOverwrite(int Handle,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageOverwrite(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Writes the edge storage overwrite flag.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageOverwrite(int Handle,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageOverwrite(Handle,
                                                     val));
  }

  /// <summary>
  /// Fills a RangeUint. The per-channel methods below take an id that is forwarded without being
  /// checked against it.
  /// </summary>
  public static CALLALIO_ERROR IdRangeEdgeStorageRecordingChannel(int Handle,
                                       ref RangeUint val) {
    return helper.MapErrCode(Proxy.sncwIdRangeEdgeStorageRecordingChannel(Handle,
                                                     ref val));
  }

  /// <summary>
  /// Reads the recording flag for one channel id.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageRecordingChannelFunction(int Handle,
                                       uint id,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannelFunction(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Writes the recording flag for one channel id.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelFunction(int Handle,
                                       uint id,
                                       bool val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelFunction(Handle,id,
                                                     val));
  }

  /// <summary>
  /// Raw uint of recording mode options for a channel; Get and Set use RECORDING_MODE.
  /// </summary>
  public static CALLALIO_ERROR OptionsEdgeStorageRecordingChannelMode(int Handle,
                                       uint id,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsEdgeStorageRecordingChannelMode(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Reads a channel's recording mode enum.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageRecordingChannelMode(int Handle,
                                       uint id,
                                       ref RECORDING_MODE val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannelMode(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Writes a channel's recording mode enum.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelMode(int Handle,
                                       uint id,
                                       RECORDING_MODE val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelMode(Handle,id,
                                                     val));
  }

  /// <summary>
  /// Raw uint of period mode options for a channel.
  /// </summary>
  public static CALLALIO_ERROR OptionsEdgeStorageRecordingChannelPeriodMode(int Handle,
                                       uint id,
                                       ref uint val) {
    return helper.MapErrCode(Proxy.sncwOptionsEdgeStorageRecordingChannelPeriodMode(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Reads a channel's period mode enum.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageRecordingChannelPeriodMode(int Handle,
                                       uint id,
                                       ref PERIOD_MODE val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannelPeriodMode(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Writes a channel's period mode enum.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelPeriodMode(int Handle,
                                       uint id,
                                       PERIOD_MODE val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelPeriodMode(Handle,id,
                                                     val));
  }

  /// <summary>
  /// Fills the caller's WeeklyScheduleType for the channel through ref.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageRecordingChannelSchedule(int Handle,
                                       uint id,
                                       ref WeeklyScheduleType val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannelSchedule(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// The schedule is taken and forwarded by ref, so whatever Proxy writes back lands in the
  /// caller's own variable.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelSchedule(int Handle,
                                       uint id,
                                       ref WeeklyScheduleType val) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelSchedule(Handle,id,
                                                    ref val));
  }

  /// <summary>
  /// Reads whether the channel is recording.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageRecordingChannelStatus(int Handle,
                                       uint id,
                                       ref bool val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageRecordingChannelStatus(Handle,id,
                                                     ref val));
  }

  /// <summary>
  /// Start command for one channel, carrying only the id.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelStart(int Handle,
                                       uint id) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelStart(Handle,id));
  }

  /// <summary>
  /// Stop command for one channel, the counterpart of SetEdgeStorageRecordingChannelStart.
  /// </summary>
  public static CALLALIO_ERROR SetEdgeStorageRecordingChannelStop(int Handle,
                                       uint id) {
    return helper.MapErrCode(Proxy.sncwSetEdgeStorageRecordingChannelStop(Handle,id));
  }

  /// <summary>
  /// Fills the caller's IpAddress for the channel through ref; it is read-only here, with no
  /// setter.
  /// </summary>
  public static CALLALIO_ERROR GetEdgeStorageAlarmRecordingChannelWatchAddress(int Handle,
                                       uint id,
                                       ref IpAddress val) {
    return helper.MapErrCode(Proxy.sncwGetEdgeStorageAlarmRecordingChannelWatchAddress(Handle,id,
                                                     ref val));
  }
 }
} // end of sony namespace
