/*
 * Exposes camera movement, audio, image encoding, streaming network and exposure settings as
 * static methods on the partial CGIWrapper class. Each method takes an int Handle that is passed
 * unchanged to the native call, and each returns a CALLALIO_ERROR. All methods but
 * OptionsImageSize and OptionsFrameRate forward their arguments to a matching Proxy.sncw function
 * and convert its status with helper.MapErrCode. Nothing is kept on the managed side, so calls do
 * not depend on each other's order within this wrapper. Getters and Options queries write their
 * results through ref parameters. OptionsImageSize and OptionsFrameRate instead receive a native
 * pointer and a count, and copy the elements into a new managed List.
 */
namespace Sony.CALLALIO.CGIWrapper
{
    using System;
    using System.Collections.Generic;
    using Sony.CALLALIO.CommonDef;
    using System.Runtime.InteropServices;

    /// <summary>
    /// CGIWrapper API列挙
    /// </summary>
    public partial class CGIWrapper
    {
        #region camera control api

        //****************************************************************\\
        // パン・チルト・ズーム連続移動指示拡張
        //****************************************************************\\
        /// <summary>
        /// 機能名: パン・チルト・ズーム連続移動指示拡張
        /// 指示内容: パン、チルト、ズーム連続移動に関する移動方向と速度を指示します。
        /// </summary>
        public static CALLALIO_ERROR SetMovePanTiltZoomEx(
                             int Handle,
                             int pan_speed,
                             int tilt_speed,
                             int zoom_speed
                                  )
        {
            // Every method in this class has the same shape: pass the handle and arguments
            // straight to the native call and turn its raw result into CALLALIO_ERROR through
            // helper.MapErrCode. No argument is range-checked on this side, so out-of-range speeds
            // or values are rejected, if at all, by the native layer.
            return helper.MapErrCode(Proxy.sncwSetMovePanTiltZoomEx(
                             Handle,
                             pan_speed,
                             tilt_speed,
                             zoom_speed
                             ));
        }

        /// <summary>
        /// 機能名: パン・チルト・ズーム連続移動指示拡張有効確認
        /// 指示内容: パン・チルト・ズーム連続移動指示拡張が有効かどうか確認する。
        /// </summary>
        public static CALLALIO_ERROR GetMovePanTiltZoomExAvailable(
                             int Handle,
                             ref bool val
                                  )
        {
            // val is passed by ref so the native call writes the availability flag straight into
            // the caller's variable. Read it only after a CALLALIO_ERROR.NONE result, because
            // nothing in this method resets it when the call fails.
            return helper.MapErrCode(Proxy.sncwGetMovePanTiltZoomExAvailable(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: パン・チルト・ズーム連続移動指示拡張最小間隔取得
        /// 指示内容: パン・チルト・ズーム連続移動指示拡張の最小時間間隔を返します。
        /// </summary>
        public static CALLALIO_ERROR GetMovePanTiltZoomExInterval(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Writes the interval for SetMovePanTiltZoomEx into a UInt32 through ref. The wrapper
            // adds no unit or conversion, so a caller that paces repeated move calls must read the
            // value in the native layer's own terms.
            return helper.MapErrCode(Proxy.sncwGetMovePanTiltZoomExInterval(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: パン端取得
        /// 指示内容: カメラヘッドのパン動作の動作範囲を返します。
        /// </summary>
        public static CALLALIO_ERROR GetMovePanRange(
                             int Handle,
                             ref Double pan_min,
                             ref Double pan_max
                                  )
        {
            // One native call fills both bounds as Double through two separate ref arguments. The
            // argument order must match sncwGetMovePanRange, because swapping pan_min and pan_max
            // here would swap the bounds with no error.
            return helper.MapErrCode(Proxy.sncwGetMovePanRange(
                             Handle,
                             ref pan_min,
                             ref pan_max
                             ));
        }

        /// <summary>
        /// 機能名: チルト端取得
        /// 指示内容: カメラヘッドのチルト動作の動作範囲を返します。
        /// </summary>
        public static CALLALIO_ERROR GetMoveTiltRange(
                             int Handle,
                             ref Double tilt_min,
                             ref Double tilt_max
                                  )
        {
            // Works like GetMovePanRange but for the tilt axis. It uses the same two-Double ref
            // pattern with the minimum first and the maximum second, and both are filled by a
            // single native call.
            return helper.MapErrCode(Proxy.sncwGetMoveTiltRange(
                             Handle,
                             ref tilt_min,
                             ref tilt_max
                             ));
        }

        /// <summary>
        /// 機能名: ズーム端取得
        /// 指示内容: カメラヘッドのズーム動作のズーム範囲を返します。(光学、デジタル)
        /// </summary>
        public static CALLALIO_ERROR GetMoveZoomRange(
                             int Handle,
                             ref Double zoom_optical_min,
                             ref Double zoom_optical_max,
                             ref Double zoom_digit_max
                                  )
        {
            // One native call fills three ref Doubles: optical minimum, optical maximum and a
            // digital maximum. The signature has no digital minimum, and the three arguments must
            // stay in the order sncwGetMoveZoomRange expects.
            return helper.MapErrCode(Proxy.sncwGetMoveZoomRange(
                             Handle,
                             ref zoom_optical_min,
                             ref zoom_optical_max,
                             ref zoom_digit_max
                             ));
        }

        /// <summary>
        /// 機能名: パノラマモード時のパンの動作範囲取得
        /// 指示内容: パノラマモード時のパン端取得します。
        /// </summary>
        public static CALLALIO_ERROR GetMovePanoramaPanLimit(
                             int Handle,
                             ref Double pan_min,
                             ref Double pan_max
                                  )
        {
            // Reads the pan limits for panorama mode through a native query separate from
            // GetMovePanRange. SetMovePanoramaPanLimit below writes the same pair, in the same
            // minimum-then-maximum order.
            return helper.MapErrCode(Proxy.sncwGetMovePanoramaPanLimit(
                             Handle,
                             ref pan_min,
                             ref pan_max
                             ));
        }

        /// <summary>
        /// 機能名: パノラマモード時のパンの動作範囲設定
        /// 指示内容: パノラマモード時のパン動作の動作範囲を設定します。
        /// </summary>
        public static CALLALIO_ERROR SetMovePanoramaPanLimit(
                             int Handle,
                             Double pan_min,
                             Double pan_max
                                  )
        {
            // The limits are taken by value, so the caller's variables are left untouched. Whether
            // pan_min must be below pan_max is decided entirely by the native layer, which
            // receives the pair exactly as given.
            return helper.MapErrCode(Proxy.sncwSetMovePanoramaPanLimit(
                             Handle,
                             pan_min,
                             pan_max
                             ));
        }

        /// <summary>
        /// 機能名: パノラマモード時のチルトの動作範囲取得
        /// 指示内容: パノラマモード時のチルト端取得します。
        /// </summary>
        public static CALLALIO_ERROR GetMovePanoramaTiltLimit(
                             int Handle,
                             ref Double pan_min,
                             ref Double pan_max
                                  )
        {
            // These parameters are named pan_min and pan_max, but they receive the two values
            // written by sncwGetMovePanoramaTiltLimit. Callers should treat them as the tilt pair,
            // in the same order as the pan version.
            return helper.MapErrCode(Proxy.sncwGetMovePanoramaTiltLimit(
                             Handle,
                             ref pan_min,
                             ref pan_max
                             ));
        }

        /// <summary>
        /// 機能名: パノラマモード時のチルトの動作範囲設定
        /// 指示内容: パノラマモード時のチルト動作の動作範囲を設定します。
        /// </summary>
        public static CALLALIO_ERROR SetMovePanoramaTiltLimit(
                             int Handle,
                             Double pan_min,
                             Double pan_max
                                  )
        {
            // Sets the tilt limits for panorama mode. As in the getter above, the two arguments
            // are named pan_min and pan_max and are passed in that order to
            // sncwSetMovePanoramaTiltLimit.
            return helper.MapErrCode(Proxy.sncwSetMovePanoramaTiltLimit(
                             Handle,
                             pan_min,
                             pan_max
                             ));
        }

        /// <summary>
        /// 機能名: パン・チルト・ズーム固定モード取得
        /// 指示内容: カメラパン・チルト・ズームを固定する状態を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetSolidPanTiltZoom(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the lock state through ref bool. No value is cached on the managed side, so
            // every call asks the native layer again and reflects the state at that moment.
            return helper.MapErrCode(Proxy.sncwGetSolidPanTiltZoom(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: パン・チルト・ズーム固定モード設定
        /// 指示内容: カメラパン・チルト・ズームを固定するかどうかを指定します。
        /// </summary>
        public static CALLALIO_ERROR SetSolidPanTiltZoom(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the flag by value. The movement methods in this class do not read this
            // state themselves, so any effect the lock has on movement is applied by the native
            // layer.
            return helper.MapErrCode(Proxy.sncwSetSolidPanTiltZoom(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 音声入力有効確認
        /// 指示内容: 音声入力が有効かどうかを確認する。
        /// </summary>
        public static CALLALIO_ERROR GetAudioInStatus(
                             int Handle,
                             ref bool val
                                  )
        {
            // Returns the audio input enable state through ref bool. It pairs with
            // SetAudioInStatus, which takes the same flag by value.
            return helper.MapErrCode(Proxy.sncwGetAudioInStatus(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 音声入力有効設定
        /// 指示内容: 音声入力を有効にするかどうかを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetAudioInStatus(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the enable flag. The input volume and codec setters further down are
            // separate native calls, and this wrapper does not require SetAudioInStatus to be
            // called before them.
            return helper.MapErrCode(Proxy.sncwSetAudioInStatus(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 入力音声ボリューム取得
        /// 指示内容: 入力音声ボリュームの可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsAudioInVolume(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed input volume values. A caller can use it to bound
            // the UInt32 it later passes to SetAudioInVolume.
            return helper.MapErrCode(Proxy.sncwOptionsAudioInVolume(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 音声ボリューム取得
        /// 指示内容: 入力音声ボリュームの値を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetAudioInVolume(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Writes the current input volume through ref, as the same UInt32 type that
            // SetAudioInVolume accepts. A value read here can therefore be passed back unchanged.
            return helper.MapErrCode(Proxy.sncwGetAudioInVolume(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 音声ボリューム指定
        /// 指示内容: 入力音声ボリュームを指定します。
        /// </summary>
        public static CALLALIO_ERROR SetAudioInVolume(
                             int Handle,
                             UInt32 val
                                  )
        {
            // The returned CALLALIO_ERROR is the only sign of whether the native layer accepted
            // the new input volume, because the method has no other output.
            return helper.MapErrCode(Proxy.sncwSetAudioInVolume(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 出力音声入力有効確認
        /// 指示内容: 出力音声入力が有効かどうかを確認する。
        /// </summary>
        public static CALLALIO_ERROR GetAudioOutStatus(
                             int Handle,
                             ref bool val
                                  )
        {
            // Output-side counterpart of GetAudioInStatus. It makes its own native call and writes
            // its own ref bool, independent of the input state.
            return helper.MapErrCode(Proxy.sncwGetAudioOutStatus(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 出力音声入力有効設定
        /// 指示内容: 出力音声入力を有効にするかどうかを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetAudioOutStatus(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the output enable flag by value. Input and output audio are switched by
            // separate methods, so changing one here leaves the other's call untouched.
            return helper.MapErrCode(Proxy.sncwSetAudioOutStatus(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 出力音声ボリューム取得
        /// 指示内容: 出力音声ボリュームの可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsAudioOutVolume(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed output volume values. This range is queried
            // separately from the input range, so the two may differ.
            return helper.MapErrCode(Proxy.sncwOptionsAudioOutVolume(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 出力音声ボリューム取得
        /// 指示内容: 出力音声ボリュームの値を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetAudioOutVolume(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Writes the current output volume as a UInt32 through ref. The type matches
            // SetAudioOutVolume, so the value can be restored later with that call.
            return helper.MapErrCode(Proxy.sncwGetAudioOutVolume(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 出力音声ボリューム指定
        /// 指示内容: 出力音声ボリュームを指定します。
        /// </summary>
        public static CALLALIO_ERROR SetAudioOutVolume(
                             int Handle,
                             UInt32 val
                                  )
        {
            // Forwards the output volume by value. Checking it against the range from
            // OptionsAudioOutVolume first is up to the caller.
            return helper.MapErrCode(Proxy.sncwSetAudioOutVolume(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 音声圧縮方式取得
        /// 指示内容: 音声圧縮方式の可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsAudioInCodec(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the input codec options as a raw UInt32, not as AUDIO_CODEC. No conversion
            // happens here, so turning the value into the enum used by GetAudioInCodec and
            // SetAudioInCodec is left to the caller.
            return helper.MapErrCode(Proxy.sncwOptionsAudioInCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 音声圧縮方式取得
        /// 指示内容: 音声圧縮方式を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetAudioInCodec(
                             int Handle,
                             ref AUDIO_CODEC val
                                  )
        {
            // The native call writes directly into an AUDIO_CODEC variable through ref. This
            // relies on the enum's underlying type having the same size as the value
            // sncwGetAudioInCodec writes.
            return helper.MapErrCode(Proxy.sncwGetAudioInCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 音声圧縮方式指定
        /// 指示内容: 音声圧縮方式を指定します。
        /// </summary>
        public static CALLALIO_ERROR SetAudioInCodec(
                             int Handle,
                             AUDIO_CODEC val
                                  )
        {
            // Passes the AUDIO_CODEC enum by value to the native layer, which receives the enum's
            // underlying integer.
            return helper.MapErrCode(Proxy.sncwSetAudioInCodec(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 画像圧縮方式取得
        /// 指示内容: 画像圧縮方式の可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsImageCodec(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Like OptionsAudioInCodec, this returns the image codec options as a plain UInt32.
            // The caller must interpret that value against IMAGE_CODEC.
            return helper.MapErrCode(Proxy.sncwOptionsImageCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 画像圧縮方式取得
        /// 指示内容: 画像圧縮方式を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetImageCodec(
                             int Handle,
                             ref IMAGE_CODEC val
                                  )
        {
            // Writes the current codec into an IMAGE_CODEC through ref. Note that most per-stream
            // settings below take IMAGE_CODEC_TYPE instead, which is a different enum.
            return helper.MapErrCode(Proxy.sncwGetImageCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 画像圧縮方式指定
        /// 指示内容: 画像圧縮方式を指定します。
        /// </summary>
        public static CALLALIO_ERROR SetImageCodec(
                             int Handle,
                             IMAGE_CODEC val
                                  )
        {
            // Forwards the chosen IMAGE_CODEC by value. The per-stream settings below are keyed by
            // IMAGE_CODEC_TYPE, so a caller changing the codec may need to requery them.
            return helper.MapErrCode(Proxy.sncwSetImageCodec(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名:　対応フォーマットタイプ取得
        /// 指示内容: 映像圧縮フォーマットタイプの対応情報を取得します。
        /// </summary>
        public static CALLALIO_ERROR SupportTypesImageCodecType(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns a UInt32 describing which codec format types are supported. It goes through
            // the same single-ref pattern, and the wrapper does not interpret the value.
            return helper.MapErrCode(Proxy.sncwSupportTypesImageCodecType(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: アラームバッファ画像圧縮方式取得
        /// 指示内容: アラームバッファの画像圧縮方式の可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsAlarmBufferCodec(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the alarm buffer codec options as a raw UInt32, separately from the live
            // image codec options.
            return helper.MapErrCode(Proxy.sncwOptionsAlarmBufferCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: アラームバッファ画像圧縮方式取得
        /// 指示内容: アラームバッファの画像圧縮方式を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetAlarmBufferCodec(
                             int Handle,
                             ref IMAGE_CODEC_TYPE val
                                  )
        {
            // Unlike GetImageCodec, the alarm buffer codec is written as IMAGE_CODEC_TYPE. A value
            // from one method cannot be passed to the other's setter without conversion.
            return helper.MapErrCode(Proxy.sncwGetAlarmBufferCodec(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: アラームバッファ画像圧縮方式指定
        /// 指示内容: アラームバッファの画像圧縮方式を指定します。
        /// </summary>
        public static CALLALIO_ERROR SetAlarmBufferCodec(
                             int Handle,
                             IMAGE_CODEC_TYPE val
                                  )
        {
            // Forwards an IMAGE_CODEC_TYPE by value to set the alarm buffer codec. This call is
            // separate from SetImageCodec.
            return helper.MapErrCode(Proxy.sncwSetAlarmBufferCodec(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 画像サイズ取得
        /// 指示内容: 画像サイズの可能値を取得します。
        /// </summary>
        public static CALLALIO_ERROR OptionsImageSize(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref List<ImageSizeType> opts
                                  )
        {
            // num receives the element count and tmp receives the address of the native array.
            // Both start at zero before the native call fills them.
            int num = 0;
            IntPtr tmp = IntPtr.Zero;

            // Unlike the single-value getters, this native call returns, through two refs, a
            // pointer to a contiguous block of ImageSizeType records and their count for the given
            // codec type.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsImageSize(
                             Handle,
                             type,
                             ref tmp,
                             ref num
                             ));

            // On failure the method returns before reading tmp or num, so the caller's opts keeps
            // whatever list it held before the call.
            if (err != CALLALIO_ERROR.NONE) return err;

            // Elements go into a new list rather than the caller's list. The caller therefore sees
            // either the complete new set or its old list, never a partly filled one.
            List<ImageSizeType> tmpopts = new List<ImageSizeType>();
            // If num is zero or negative the loop body does not run, and opts becomes an empty
            // list with a NONE result.
            for (int i = 0; i < num; ++i)
            {
                // Each element's address is the base address plus i times the marshalled size of
                // ImageSizeType. For example, with a marshalled size of 8 bytes, i = 2 reads from
                // base + 16. This stride only works if the managed layout of ImageSizeType matches
                // the native record, and ToInt64 keeps the pointer arithmetic in 64 bits.
                IntPtr pstr = new IntPtr(tmp.ToInt64() + i * Marshal.SizeOf(typeof(ImageSizeType)));
                // PtrToStructure copies each native record into a new managed ImageSizeType. The
                // list therefore holds managed values, not views into the native block.
                tmpopts.Add((ImageSizeType)Marshal.PtrToStructure(pstr, typeof(ImageSizeType)));
            }

            // The caller's ref now points at the new list. Any other reference to the old list
            // still sees its old contents.
            opts = tmpopts;
            return CALLALIO_ERROR.NONE;
        }

        /// <summary>
        /// 機能名: 画像サイズ取得
        /// 指示内容: 画像サイズを取得します。
        /// </summary>
        public static CALLALIO_ERROR GetImageSize(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref ImageSizeType val
                                  )
        {
            // Reads the size currently set for the given codec type. It is one ImageSizeType
            // struct written in place through ref, and it can be compared with entries from
            // OptionsImageSize.
            return helper.MapErrCode(Proxy.sncwGetImageSize(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 画像サイズ指定
        /// 指示内容: 画像サイズを指定します。
        /// </summary>
        public static CALLALIO_ERROR SetImageSize(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ImageSizeType val
                                  )
        {
            // val arrives by value and is then passed to the native call by ref. The native
            // function therefore gets the address of this method's local copy, and anything it
            // writes there never reaches the caller.
            return helper.MapErrCode(Proxy.sncwSetImageSize(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 切り出し位置取得
        /// 指示内容: 切り出し位置を取得します。
        /// </summary>
        public static CALLALIO_ERROR GetAreaSet(
                             int Handle,
                             ref RectRegion val
                                  )
        {
            // Fills a RectRegion through ref in one native call, so every field of the region
            // comes from the same query.
            return helper.MapErrCode(Proxy.sncwGetAreaSet(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 切り出し位置設定
        /// 指示内容: 切り出し位置を設定します。
        /// </summary>
        public static CALLALIO_ERROR SetAreaSet(
                             int Handle,
                             RectRegion val
                                  )
        {
            // Uses the same local-copy-by-ref pattern as SetImageSize. The RectRegion is passed as
            // an address, but the caller's own struct is never modified.
            return helper.MapErrCode(Proxy.sncwSetAreaSet(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 切り出し有効確認
        /// 指示内容: 画像の切り出しが有効かどうかを確認する。
        /// </summary>
        public static CALLALIO_ERROR GetAreaSelectStatus(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref bool val
                                  )
        {
            // The selection state is kept per IMAGE_CODEC_TYPE, so the same handle can report
            // different flags for different codec types.
            return helper.MapErrCode(Proxy.sncwGetAreaSelectStatus(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 切り出し有効設定
        /// 指示内容: 画像の切り出しを有効にするかどうかを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetAreaSelectStatus(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             bool val
                                  )
        {
            // Turns selection on or off for one codec type only. The region itself is set
            // separately through SetAreaSet, which takes no codec type.
            return helper.MapErrCode(Proxy.sncwSetAreaSelectStatus(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャスト有効確認
        /// 指示内容: マルチキャストが有効かどうか確認する。
        /// </summary>
        public static CALLALIO_ERROR GetMultiCastStatus(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the multicast enable flag through ref bool. The address, ports and TTL are
            // each read by their own methods below.
            return helper.MapErrCode(Proxy.sncwGetMultiCastStatus(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャスト有効設定
        /// 指示内容: マルチキャスト有効/無効を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetMultiCastStatus(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the multicast flag by value. It does not set an address or port, which the
            // following methods handle one call at a time.
            return helper.MapErrCode(Proxy.sncwSetMultiCastStatus(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャストアドレス取得
        /// 指示内容: マルチキャストアドレスを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetMultiCastAddress(
                             int Handle,
                             ref IpAddress val
                                  )
        {
            // The native call fills an IpAddress struct in place through ref. Its layout must
            // match what sncwGetMultiCastAddress writes.
            return helper.MapErrCode(Proxy.sncwGetMultiCastAddress(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャストアドレス設定
        /// 指示内容: マルチキャストアドレスを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetMultiCastAddress(
                             int Handle,
                             IpAddress val
                                  )
        {
            // The IpAddress is passed to native code by ref, but only as this method's local copy.
            // The caller's struct is left as it was.
            return helper.MapErrCode(Proxy.sncwSetMultiCastAddress(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ビデオマルチキャストポート取得
        /// 指示内容: ビデオマルチキャストポートを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetMultiCastVideoPort(
                             int Handle,
                             ref ushort val
                                  )
        {
            // The video multicast port is a ushort, so it can only hold values from 0 to 65535. It
            // is written through ref.
            return helper.MapErrCode(Proxy.sncwGetMultiCastVideoPort(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ビデオマルチキャストポート設定
        /// 指示内容: ビデオマルチキャストポートを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetMultiCastVideoPort(
                             int Handle,
                             ushort val
                                  )
        {
            // Forwards the video port by value. The audio multicast port is set separately by
            // SetMultiCastAudioPort.
            return helper.MapErrCode(Proxy.sncwSetMultiCastVideoPort(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: オーディオマルチキャストポート取得
        /// 指示内容: オーディオマルチキャストポートを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetMultiCastAudioPort(
                             int Handle,
                             ref ushort val
                                  )
        {
            // Reads the audio multicast port as a ushort through ref. This is independent of the
            // video port read just above.
            return helper.MapErrCode(Proxy.sncwGetMultiCastAudioPort(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: オーディオマルチキャストポート設定
        /// 指示内容: オーディオマルチキャストポートを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetMultiCastAudioPort(
                             int Handle,
                             ushort val
                                  )
        {
            // Forwards the audio multicast port by value. A caller can set it to the same or a
            // different number than the video port, since the wrapper does not compare the two.
            return helper.MapErrCode(Proxy.sncwSetMultiCastAudioPort(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャストTtl取得
        /// 指示内容: マルチキャストTtl設定値の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsMultiCastTtl(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed TTL values, for use before calling
            // SetMultiCastTtl.
            return helper.MapErrCode(Proxy.sncwOptionsMultiCastTtl(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャストTtl取得
        /// 指示内容: マルチキャストTtlを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetMultiCastTtl(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // The TTL comes back as a UInt32 through ref, the same type that SetMultiCastTtl
            // accepts.
            return helper.MapErrCode(Proxy.sncwGetMultiCastTtl(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: マルチキャストTtl設定
        /// 指示内容: マルチキャストTtlを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetMultiCastTtl(
                             int Handle,
                             UInt32 val
                                  )
        {
            // Forwards the TTL by value. The native layer alone decides whether the value fits the
            // range reported by OptionsMultiCastTtl.
            return helper.MapErrCode(Proxy.sncwSetMultiCastTtl(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: ユニキャストビデオポート取得
        /// 指示内容: ユニキャストビデオポートを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetUniCastVideoPort(
                             int Handle,
                             ref ushort val
                                  )
        {
            // Unicast video port, read as a ushort through ref. It is a separate native setting
            // from the multicast video port.
            return helper.MapErrCode(Proxy.sncwGetUniCastVideoPort(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ユニキャストビデオポート設定
        /// 指示内容: ユニキャストビデオポートを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetUniCastVideoPort(
                             int Handle,
                             ushort val
                                  )
        {
            // Sets the unicast video port by value. Changing it leaves the multicast ports above
            // unaffected as far as this wrapper is concerned.
            return helper.MapErrCode(Proxy.sncwSetUniCastVideoPort(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: ユニキャストオーディオポート取得
        /// 指示内容: ユニキャストオーディオポートを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetUniCastAudioPort(
                             int Handle,
                             ref ushort val
                                  )
        {
            // Reads the unicast audio port as a ushort through ref.
            return helper.MapErrCode(Proxy.sncwGetUniCastAudioPort(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ユニキャストオーディオポート設定
        /// 指示内容: ユニキャストオーディオポートを設定する。
        /// </summary>
        public static CALLALIO_ERROR SetUniCastAudioPort(
                             int Handle,
                             ushort val
                                  )
        {
            // Forwards the unicast audio port by value, with the same ushort range of 0 to 65535
            // as the other port methods.
            return helper.MapErrCode(Proxy.sncwSetUniCastAudioPort(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: フレームレート取得
        /// 指示内容: フレームレートの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsFrameRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref List<UInt32> opts
                                  )
        {
            // Works like OptionsImageSize, but the native array holds plain UInt32 frame-rate
            // values instead of structs. The count and pointer start at zero and are filled by the
            // call.
            int num = 0;
            IntPtr tmp = IntPtr.Zero;

            // The codec type chooses which stream's frame-rate options the native layer lists.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsFrameRate(
                             Handle,
                             type,
                             ref tmp,
                             ref num
                             ));

            // A failed call returns at once, leaving the caller's opts and the unread pointer
            // untouched.
            if (err != CALLALIO_ERROR.NONE) return err;

            // A new list is built so the caller's list is swapped only after every element has
            // been read.
            List<UInt32> tmpopts = new List<UInt32>();
            // With num at zero or below, no element is read and the caller receives an empty list.
            for (int i = 0; i < num; ++i)
            {
                // The stride is Marshal.SizeOf(UInt32), which is 4 bytes, so element i is at base
                // + 4 * i. For example, i = 3 reads from base + 12.
                IntPtr pstr = new IntPtr(tmp.ToInt64() + i * Marshal.SizeOf(typeof(UInt32)));
                // PtrToStructure returns the value as object, so the cast unboxes it to UInt32
                // before it is added to the list.
                tmpopts.Add((UInt32)Marshal.PtrToStructure(pstr, typeof(UInt32)));
            }

            // Hands the completed list to the caller through ref, replacing the reference it
            // passed in.
            opts = tmpopts;
            return CALLALIO_ERROR.NONE;
        }

        /// <summary>
        /// 機能名: フレームレート取得
        /// 指示内容: フレームレートの値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetFrameRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref UInt32 val
                                  )
        {
            // Reads the frame rate currently set for one codec type. It pairs with
            // OptionsFrameRate, which lists the choices for that same type.
            return helper.MapErrCode(Proxy.sncwGetFrameRate(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: フレームレート指定
        /// 指示内容: フレームレートを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetFrameRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             UInt32 val
                                  )
        {
            // Forwards the frame rate for the given codec type. Other codec types keep their own
            // values, because every rate call is keyed by type.
            return helper.MapErrCode(Proxy.sncwSetFrameRate(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 目標ビットレート取得
        /// 指示内容: 目標ビットレートの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsBitRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref RangeUint val
                                  )
        {
            // Bitrate options are returned as one RangeUint per codec type, unlike frame rate,
            // which returns a list of discrete values.
            return helper.MapErrCode(Proxy.sncwOptionsBitRate(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 目標ビットレート取得
        /// 指示内容: 目標ビットレートの値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetBitRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref UInt32 val
                                  )
        {
            // Writes the current target bitrate for the codec type as a UInt32 through ref.
            return helper.MapErrCode(Proxy.sncwGetBitRate(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 目標ビットレート指定
        /// 指示内容: 目標ビットレートを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetBitRate(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             UInt32 val
                                  )
        {
            // Forwards the bitrate for one codec type. The SetAutoRateControl state is a separate
            // native setting that this method does not read.
            return helper.MapErrCode(Proxy.sncwSetBitRate(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム間隔取得
        /// 指示内容: Iフレーム間隔の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsIframeInterval(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed I-frame interval for the given codec type.
            return helper.MapErrCode(Proxy.sncwOptionsIframeInterval(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム間隔取得
        /// 指示内容: Iフレーム間隔の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetIframeInterval(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref UInt32 val
                                  )
        {
            // Reads the current I-frame interval for the codec type through ref UInt32.
            return helper.MapErrCode(Proxy.sncwGetIframeInterval(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム間隔指定
        /// 指示内容: Iフレーム間隔を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetIframeInterval(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             UInt32 val
                                  )
        {
            // Forwards the I-frame interval for one codec type, by value.
            return helper.MapErrCode(Proxy.sncwSetIframeInterval(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム比取得
        /// 指示内容: Iフレーム比の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsIframeRatio(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref RangeUint val
                                  )
        {
            // The I-frame ratio has its own RangeUint per codec type, queried separately from the
            // interval range.
            return helper.MapErrCode(Proxy.sncwOptionsIframeRatio(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム比取得
        /// 指示内容: Iフレーム比の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetIframeRatio(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref UInt32 val
                                  )
        {
            // Writes the current I-frame ratio for the codec type into a UInt32 through ref.
            return helper.MapErrCode(Proxy.sncwGetIframeRatio(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム比指定
        /// 指示内容: Iフレーム比を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetIframeRatio(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             UInt32 val
                                  )
        {
            // Forwards the I-frame ratio by value. This is a separate setting from the interval
            // above.
            return helper.MapErrCode(Proxy.sncwSetIframeRatio(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 自動レート制御有効/無効取得
        /// 指示内容: 自動レート制御有効/無効状態を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetAutoRateControl(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             ref bool val
                                  )
        {
            // Reads the automatic rate control flag for one codec type through ref bool.
            return helper.MapErrCode(Proxy.sncwGetAutoRateControl(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 自動レート制御有効/無効指定
        /// 指示内容: 自動レート制御有効/無効を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetAutoRateControl(
                             int Handle,
                             IMAGE_CODEC_TYPE type,
                             bool val
                                  )
        {
            // Switches automatic rate control for a single codec type. Other types keep their own
            // flags.
            return helper.MapErrCode(Proxy.sncwSetAutoRateControl(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: Iフレーム挿入
        /// 指示内容: 次のフレームをIフレームにします。
        /// </summary>
        public static CALLALIO_ERROR SetInsertIframe(
                             int Handle,
                             IMAGE_CODEC_TYPE type
                                  )
        {
            // Takes nothing but the handle and codec type. The request is a one-shot action, and
            // its return code is its only outcome.
            return helper.MapErrCode(Proxy.sncwSetInsertIframe(
                             Handle,
                             type
                             ));
        }

        /// <summary>
        /// 機能名: JPEG画質取得
        /// 指示内容: JPEG画質の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsJpegImageQuality(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Unlike the rate and I-frame settings, the JPEG quality calls take no
            // IMAGE_CODEC_TYPE and apply per handle. This one fills the allowed range as a
            // RangeUint.
            return helper.MapErrCode(Proxy.sncwOptionsJpegImageQuality(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG画質取得
        /// 指示内容: JPEG画質の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetJpegImageQuality(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Reads the current JPEG quality as a UInt32 through ref.
            return helper.MapErrCode(Proxy.sncwGetJpegImageQuality(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG画質指定
        /// 指示内容: JPEG画質を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetJpegImageQuality(
                             int Handle,
                             UInt32 val
                                  )
        {
            // Forwards the JPEG quality by value. The RangeUint from OptionsJpegImageQuality gives
            // the bounds a caller can check it against.
            return helper.MapErrCode(Proxy.sncwSetJpegImageQuality(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG目標画像サイズ率取得
        /// 指示内容: JPEG目標画像サイズ率の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsJpegTargetRatio(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed JPEG target size ratio values, keyed only by
            // handle.
            return helper.MapErrCode(Proxy.sncwOptionsJpegTargetRatio(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG目標画像サイズ率取得
        /// 指示内容: JPEG目標画像サイズ率の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetJpegTargetRatio(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Writes the current JPEG target ratio through ref as a UInt32.
            return helper.MapErrCode(Proxy.sncwGetJpegTargetRatio(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG目標画像サイズ率指定
        /// 指示内容: JPEG目標画像サイズ率を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetJpegTargetRatio(
                             int Handle,
                             UInt32 val
                                  )
        {
            // Forwards the JPEG target ratio by value. Any interaction with the quality setting is
            // left to the native layer.
            return helper.MapErrCode(Proxy.sncwSetJpegTargetRatio(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG帯域取得
        /// 指示内容: JPEG帯域の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetJpegBandWidth(
                             int Handle,
                             ref Double val
                                  )
        {
            // Bandwidth is exchanged as a Double, unlike the UInt32 quality and ratio values, so
            // the native side writes a floating-point value into val.
            return helper.MapErrCode(Proxy.sncwGetJpegBandWidth(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: JPEG帯域指定
        /// 指示内容: JPEG帯域を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetJpegBandWidth(
                             int Handle,
                             Double val
                                  )
        {
            // Forwards the JPEG bandwidth as a Double by value, with no conversion or rounding on
            // the managed side.
            return helper.MapErrCode(Proxy.sncwSetJpegBandWidth(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: RTP有効パケット時間取得
        /// 指示内容: RTP有効パケット時間の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsRtpExpiration(
                             int Handle,
                             ref RangeUint val
                                  )
        {
            // Fills a RangeUint with the allowed RTP expiration values.
            return helper.MapErrCode(Proxy.sncwOptionsRtpExpiration(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: RTP有効パケット時間取得
        /// 指示内容: RTP有効パケット時間の値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetRtpExpiration(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Reads the current RTP expiration as a UInt32 through ref.
            return helper.MapErrCode(Proxy.sncwGetRtpExpiration(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: RTP有効パケット時間指定
        /// 指示内容: RTP有効パケット時間を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetRtpExpiration(
                             int Handle,
                             UInt32 val
                                  )
        {
            // Forwards the RTP expiration by value. The RangeUint from OptionsRtpExpiration is the
            // caller's reference for valid input.
            return helper.MapErrCode(Proxy.sncwSetRtpExpiration(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: アナログビデオ方式取得
        /// 指示内容: アナログビデオ方式の可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsAnalogVideoStandardMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the analog video standard options as a raw UInt32 rather than
            // ANALOG_VIDEO_STANDARD_TYPE. Converting it is left to the caller.
            return helper.MapErrCode(Proxy.sncwOptionsAnalogVideoStandardMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: アナログビデオ方式取得
        /// 指示内容: アナログビデオ方式を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetAnalogVideoStandardMode(
                             int Handle,
                             ref ANALOG_VIDEO_STANDARD_TYPE val
                                  )
        {
            // The native call writes an ANALOG_VIDEO_STANDARD_TYPE in place through ref. The
            // enum's size must match what the native side writes.
            return helper.MapErrCode(Proxy.sncwGetAnalogVideoStandardMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: アナログビデオ方式指定
        /// 指示内容: アナログビデオ方式を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetAnalogVideoStandardMode(
                             int Handle,
                             ANALOG_VIDEO_STANDARD_TYPE val
                                  )
        {
            // Forwards the chosen analog standard enum by value as its underlying integer.
            return helper.MapErrCode(Proxy.sncwSetAnalogVideoStandardMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 上下反転有効確認
        /// 指示内容: 上下反転 ON/OFF を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetImageFlip(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the vertical flip flag through ref bool in a single native call.
            return helper.MapErrCode(Proxy.sncwGetImageFlip(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 上下反転有効設定
        /// 指示内容: 上下反転を有効/無効にするかを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetImageFlip(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the flip flag by value. It takes no codec type, so it applies to the handle
            // as a whole.
            return helper.MapErrCode(Proxy.sncwSetImageFlip(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 色モード取得
        /// 指示内容: 色モードの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsColorMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Color mode options come back as a raw UInt32, separate from the COLOR_MODE_TYPE enum
            // used by the getter and setter.
            return helper.MapErrCode(Proxy.sncwOptionsColorMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 色モード取得
        /// 指示内容: 色モードを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetColorMode(
                             int Handle,
                             ref COLOR_MODE_TYPE val
                                  )
        {
            // Writes the current color mode into a COLOR_MODE_TYPE through ref.
            return helper.MapErrCode(Proxy.sncwGetColorMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 色モード指定
        /// 指示内容: 色モードを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetColorMode(
                             int Handle,
                             COLOR_MODE_TYPE val
                                  )
        {
            // Forwards the COLOR_MODE_TYPE by value.
            return helper.MapErrCode(Proxy.sncwSetColorMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: ズームモード取得
        /// 指示内容: ズームモードの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsZoomMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Zoom mode options come back as a UInt32, following the same Options, Get, Set
            // pattern as the other mode settings.
            return helper.MapErrCode(Proxy.sncwOptionsZoomMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ズームモード取得
        /// 指示内容: ズームモードを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetZoomMode(
                             int Handle,
                             ref ZOOM_MODE_TYPE val
                                  )
        {
            // Reads the current zoom mode into a ZOOM_MODE_TYPE through ref. This is independent
            // of the zoom range returned by GetMoveZoomRange.
            return helper.MapErrCode(Proxy.sncwGetZoomMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ズームモード指定
        /// 指示内容: ズームモードを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetZoomMode(
                             int Handle,
                             ZOOM_MODE_TYPE val
                                  )
        {
            // Forwards the zoom mode enum by value.
            return helper.MapErrCode(Proxy.sncwSetZoomMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: フォーカスモード取得
        /// 指示内容: フォーカスモードの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsFocusMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the focus mode options as a raw UInt32, for the caller to check before
            // calling SetFocusMode.
            return helper.MapErrCode(Proxy.sncwOptionsFocusMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: フォーカスモード取得
        /// 指示内容: フォーカスモードを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetFocusMode(
                             int Handle,
                             ref FOCUS_MODE_TYPE val
                                  )
        {
            // Writes the current focus mode into a FOCUS_MODE_TYPE through ref.
            return helper.MapErrCode(Proxy.sncwGetFocusMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: フォーカスモード指定
        /// 指示内容: フォーカスモードを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetFocusMode(
                             int Handle,
                             FOCUS_MODE_TYPE val
                                  )
        {
            // Forwards the FOCUS_MODE_TYPE by value.
            return helper.MapErrCode(Proxy.sncwSetFocusMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスモード取得
        /// 指示内容: ホワイトバランスモードの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsWhiteBalanceMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the white balance mode options as a UInt32, separate from the gain support
            // query further down.
            return helper.MapErrCode(Proxy.sncwOptionsWhiteBalanceMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスモード取得
        /// 指示内容: ホワイトバランスモードを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetWhiteBalanceMode(
                             int Handle,
                             ref WHITE_BALANCE_MODE_TYPE val
                                  )
        {
            // Reads the current white balance mode into a WHITE_BALANCE_MODE_TYPE through ref.
            return helper.MapErrCode(Proxy.sncwGetWhiteBalanceMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスモード指定
        /// 指示内容: ホワイトバランスモードを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetWhiteBalanceMode(
                             int Handle,
                             WHITE_BALANCE_MODE_TYPE val
                                  )
        {
            // Forwards the white balance mode enum by value. Gains are set separately through
            // SetWhiteBalanceGain.
            return helper.MapErrCode(Proxy.sncwSetWhiteBalanceMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスオート調整
        /// 指示内容: ホワイトバランスのオート調整を行う。
        /// </summary>
        public static CALLALIO_ERROR SetWhiteBalanceAutoDetect(
                             int Handle
                                  )
        {
            // Takes only the handle and starts the automatic white balance adjustment. The result
            // code is its only outcome.
            return helper.MapErrCode(Proxy.sncwSetWhiteBalanceAutoDetect(
                             Handle
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスゲイン調整情報取得
        /// 指示内容: ホワイトバランスゲイン調整の対応情報を取得する。
        /// </summary>
        public static CALLALIO_ERROR SupportTypesWhiteBalanceGain(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns a UInt32 describing white balance gain support. Like
            // SupportTypesImageCodecType, it is passed through without interpretation.
            return helper.MapErrCode(Proxy.sncwSupportTypesWhiteBalanceGain(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスゲイン設定可能値取得
        /// 指示内容: ホワイトバランスゲインの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsWhiteBalanceGain(
                             int Handle,
                             WHITE_BALANCE_GAIN_TYPE type,
                             ref RangeUint val
                                  )
        {
            // Gain options are queried per WHITE_BALANCE_GAIN_TYPE, so each gain channel has its
            // own RangeUint.
            return helper.MapErrCode(Proxy.sncwOptionsWhiteBalanceGain(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスゲイン取得
        /// 指示内容: ホワイトバランスゲインの値を取得する。
        /// </summary>
        public static CALLALIO_ERROR GetWhiteBalanceGain(
                             int Handle,
                             WHITE_BALANCE_GAIN_TYPE type,
                             ref UInt32 val
                                  )
        {
            // Reads the gain for one WHITE_BALANCE_GAIN_TYPE into a UInt32 through ref.
            return helper.MapErrCode(Proxy.sncwGetWhiteBalanceGain(
                             Handle,
                             type,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: ホワイトバランスゲイン指定
        /// 指示内容: ホワイトバランスゲインを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetWhiteBalanceGain(
                             int Handle,
                             WHITE_BALANCE_GAIN_TYPE type,
                             UInt32 val
                                  )
        {
            // Forwards the gain for a single WHITE_BALANCE_GAIN_TYPE. Other gain types keep their
            // values.
            return helper.MapErrCode(Proxy.sncwSetWhiteBalanceGain(
                             Handle,
                             type,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 露出モード取得
        /// 指示内容: 露出モードの可能値を取得する。
        /// </summary>
        public static CALLALIO_ERROR OptionsExposureMode(
                             int Handle,
                             ref UInt32 val
                                  )
        {
            // Returns the exposure mode options as a raw UInt32 rather than EXPOSURE_MODE_TYPE.
            return helper.MapErrCode(Proxy.sncwOptionsExposureMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 露出モード取得
        /// 指示内容: 露出モードを取得する。
        /// </summary>
        public static CALLALIO_ERROR GetExposureMode(
                             int Handle,
                             ref EXPOSURE_MODE_TYPE val
                                  )
        {
            // Writes the current exposure mode into an EXPOSURE_MODE_TYPE through ref.
            return helper.MapErrCode(Proxy.sncwGetExposureMode(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 露出モード指定
        /// 指示内容: 露出モードを指定する。
        /// </summary>
        public static CALLALIO_ERROR SetExposureMode(
                             int Handle,
                             EXPOSURE_MODE_TYPE val
                                  )
        {
            // Forwards the EXPOSURE_MODE_TYPE by value. The gain, backlight and shutter flags
            // below are each set by their own calls.
            return helper.MapErrCode(Proxy.sncwSetExposureMode(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 自動ゲイン制御確認
        /// 指示内容: 自動ゲイン制御の有効/無効状態を確認する。
        /// </summary>
        public static CALLALIO_ERROR GetExposureAutoGainControl(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the automatic gain control flag through ref bool.
            return helper.MapErrCode(Proxy.sncwGetExposureAutoGainControl(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 自動ゲイン制御指定
        /// 指示内容: 自動ゲイン制御の有効/無効状態を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetExposureAutoGainControl(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the automatic gain control flag by value.
            return helper.MapErrCode(Proxy.sncwSetExposureAutoGainControl(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 逆光補正確認
        /// 指示内容: 逆光補正の有効/無効状態を確認する。
        /// </summary>
        public static CALLALIO_ERROR GetExposureBackLightCompensation(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the backlight compensation flag through ref bool, in its own native call
            // separate from the exposure mode.
            return helper.MapErrCode(Proxy.sncwGetExposureBackLightCompensation(
                             Handle,
                             ref val
                             ));
        }

        /// <summary>
        /// 機能名: 逆光補正指定
        /// 指示内容: 逆光補正の有効/無効状態を指定する。
        /// </summary>
        public static CALLALIO_ERROR SetExposureBackLightCompensation(
                             int Handle,
                             bool val
                                  )
        {
            // Forwards the backlight compensation flag by value.
            return helper.MapErrCode(Proxy.sncwSetExposureBackLightCompensation(
                             Handle,
                             val
                             ));
        }

        /// <summary>
        /// 機能名: 自動シャッター制御確認
        /// 指示内容: 自動シャッター制御の有効/無効状態を確認する。
        /// </summary>
        public static CALLALIO_ERROR GetExposureAutoShutter(
                             int Handle,
                             ref bool val
                                  )
        {
            // Reads the automatic shutter flag through ref bool. Like the other getters, val is
            // meaningful only after a NONE result.
            return helper.MapErrCode(Proxy.sncwGetExposureAutoShutter(
                             Handle,
                             ref val
                             ));
        }
        #endregion
    }
}
