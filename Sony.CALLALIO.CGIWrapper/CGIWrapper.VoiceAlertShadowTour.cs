using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Sony.CALLALIO.CommonDef;

namespace Sony.CALLALIO.CGIWrapper
{
    public partial class CGIWrapper
    {
        /// <summary>
        /// ImageMemory SMTPサーバーアドレスを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory SMTPサーバーアドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetImageMemorySmtpServerName(int Handle, ref string val)
        {
            // val is cleared before the call, so a failed call leaves the caller with an empty
            // string rather than a stale value.
            val = "";
            // The native side writes into this managed buffer. Its length is passed along as the
            // capacity, and the length actually used comes back in size.
            byte[] cstemp = new byte[MAX_BUF_MIDDLE];
            int size = 0;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetImageMemorySmtpServerName(Handle, cstemp, cstemp.Length, ref size));
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS) return err;
            // Only the first size bytes of the buffer are converted. Anything after them in the
            // fixed-size buffer is ignored.
            val = helper.GetStringFromBuffer(cstemp, size);

            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// ImageMemory SMTPサーバーアドレスを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory SMTPサーバーアドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetImageMemorySmtpServerName(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemorySmtpServerName(Handle, val));
        }

        /// <summary>
        /// ImageMemory 受信者アドレスを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory 受信者アドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetImageMemoryRecipientEmailAddress(int Handle, ref string val)
        {
            // val is cleared before the call, so a failed call leaves an empty string.
            val = "";
            byte[] cstemp = new byte[MAX_BUF_MIDDLE];
            int size = 0;
            // The buffer's length is sent as its capacity, and size receives the number of bytes
            // written.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetImageMemoryRecipientEmailAddress(Handle, cstemp, cstemp.Length, ref size));
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS) return err;
            // Only the first size bytes are converted to a string.
            val = helper.GetStringFromBuffer(cstemp, size);

            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// ImageMemory 受信者アドレスを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory 受信者アドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetImageMemoryRecipientEmailAddress(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryRecipientEmailAddress(Handle, val));
        }

        /// <summary>
        /// ImageMemory 管理者アドレスを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory 管理者アドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetImageMemoryAdminEmailAddress(int Handle, ref string val)
        {
            // val is cleared before the call, so a failed call leaves an empty string.
            val = "";
            byte[] cstemp = new byte[MAX_BUF_MIDDLE];
            int size = 0;
            // The buffer's length is sent as its capacity, and size receives the number of bytes
            // written.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetImageMemoryAdminEmailAddress(Handle, cstemp, cstemp.Length, ref size));
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS) return err;
            // Only the first size bytes are converted to a string.
            val = helper.GetStringFromBuffer(cstemp, size);

            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// ImageMemory 管理者アドレスを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ImageMemory 管理者アドレス。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetImageMemoryAdminEmailAddress(int Handle, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetImageMemoryAdminEmailAddress(Handle, val));
        }

        /// <summary>
        /// VoiceAlertの設定は可能か問い合わせます。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">値の範囲。 スロット数。0の場合 Alert 非対応を表す。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR IdRangeVoiceAlert(int Handle, ref RangeUint val)
        {
            // A range whose slot count is 0 means voice alerts are not supported. Check this
            // before using the slot ids taken by the other VoiceAlert methods.
            return helper.MapErrCode(Proxy.sncwIdRangeVoiceAlert(Handle, ref val));
        }

        /// <summary>
        /// VoiceAlert機能を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alert機能の有無。true=有り、false=無し。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertFunction(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertFunction(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlert機能を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alert機能の有無。true=有り、false=無し。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertFunction(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertFunction(Handle, id, val));
        }

        /// <summary>
        /// VoiceAlertファイルの存在チェックを行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">有無。true=有り、false=無し。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertFileExist(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertFileExist(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlertのファイル名を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alertのファイル名。ファイル無しの場合 空文字列を返す。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertFilename(int Handle, uint id, ref string val)
        {
            // val starts as an empty string, which is also what the caller sees when the call
            // fails.
            val = "";
            // File names use the smaller buffer size, unlike the address getters, which use
            // MAX_BUF_MIDDLE.
            byte[] cstemp = new byte[MAX_BUF_SMALL];
            int size = 0;
            // Both the slot id and the buffer capacity are passed through. The valid id range is
            // left to the native side.
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetVoiceAlertFilename(Handle, id, cstemp, cstemp.Length, ref size));
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS) return err;
            // Only the first size bytes are converted. When the slot has no file, the result is an
            // empty string.
            val = helper.GetStringFromBuffer(cstemp, size);

            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// VoiceAlertのファイル名を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alertのファイル名。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertFilename(int Handle, uint id, string val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertFilename(Handle, id, val));
        }

        /// <summary>
        /// SensorIDに対するVoiceAlertの取得を行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">有効な場合は真。</param>
        /// <param name="id1">スロットのID。（1～4）。</param>
        /// <param name="id2">SensorInput 番号。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertOnSensor(int Handle, uint id1, uint id2, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertOnSensor(Handle, id1, id2, ref val));
        }

        /// <summary>
        /// SensorIDに対するVoiceAlertの設定を行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">有効にする場合は真。</param>
        /// <param name="id1">スロットのID。（1～4）。</param>
        /// <param name="id2">SensorInput 番号。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertOnSensor(int Handle, uint id1, uint id2, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertOnSensor(Handle, id1, id2, val));
        }

        /// <summary>
        /// VoiceAlert有効期間の設定可能なPeriodMode一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能なPeriodMode一覧。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsVoiceAlertPeriodMode(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsVoiceAlertPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlert有効期間のPeriodModeを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">PeriodMode。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertPeriodMode(int Handle, uint id, ref PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlert有効期間のPeriodModeを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">PeriodMode。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertPeriodMode(int Handle, uint id, PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertPeriodMode(Handle, id, val));
        }

        /// <summary>
        /// VoiceAlertの有効期間(Weekly)のスケジュールを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alertの有効期間(Weekly)のスケジュール。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertPeriodWeeklySchedule(int Handle, uint id, ref WeeklyScheduleType val)
        {
            // The schedule is filled in place through ref. What it holds after a failed call
            // depends on the native side.
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlertの有効期間(Weekly)のスケジュールを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Alertの有効期間(Weekly)のスケジュール。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertPeriodWeeklySchedule(int Handle, uint id, WeeklyScheduleType val)
        {
            // The schedule is taken by value, so the ref here points at this method's local copy.
            // Any change the native side makes to it is not seen by the caller.
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// 音声Alert再生回数の設定可能範囲を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">値の範囲。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsVoiceAlertRepeat(int Handle, uint id, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsVoiceAlertRepeat(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlert再生回数を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">再生回数。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertRepeat(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertRepeat(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlert再生回数を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">再生回数。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertRepeat(int Handle, uint id, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertRepeat(Handle, id, val));
        }

        /// <summary>
        /// VoiceAlertの手動実行機能 有効/無効を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">有効/無効。 true=有効、false=無効。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVoiceAlertManualFunction(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetVoiceAlertManualFunction(Handle, id, ref val));
        }

        /// <summary>
        /// VoiceAlertの手動実行機能 有効/無効を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">有効/無効。 true=有効、false=無効。</param>
        /// <param name="id">スロットのID。（1～4）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVoiceAlertManualFunction(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetVoiceAlertManualFunction(Handle, id, val));
        }

        /// <summary>
        /// アラーム検知時のバッファ保存時間を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="pre">アラーム検知時のバッファ保存時間(アラームbefore)。</param>
        /// <param name="post">アラーム検知時のバッファ保存時間(アラームafter)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAlarmBufferTime(int Handle, ref uint pre, ref uint post)
        {
            // pre and post are written together by one native call. Read them only when the result
            // is CALLALIO_SUCCESS.
            return helper.MapErrCode(Proxy.sncwGetAlarmBufferTime(Handle, ref pre, ref post));
        }

        /// <summary>
        /// アラーム検知時のバッファ保存時間を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="pre">アラーム検知時のバッファ保存時間(アラームbefore)。</param>
        /// <param name="post">アラーム検知時のバッファ保存時間(アラームafter)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetAlarmBufferTime(int Handle, uint pre, uint post)
        {
            // pre and post are sent together in one call, so both values are always set at once.
            return helper.MapErrCode(Proxy.sncwSetAlarmBufferTime(Handle, pre, post));
        }

        /// <summary>
        /// アラームバッファの最大時間(sec)を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="type">転送タイプ。</param>
        /// <param name="pre">アラーム検知時のバッファ保存時間(アラームbefore)の最大値の時間(秒)。</param>
        /// <param name="post">アラーム検知時のバッファ保存時間(アラームafter)の最大値の時間(秒)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAlarmBufferMaxTime(int Handle, IMAGE_CODEC_TYPE type, ref uint pre, ref uint post)
        {
            // The maximums depend on the codec type passed in. Query them again whenever the codec
            // changes.
            return helper.MapErrCode(Proxy.sncwGetAlarmBufferMaxTime(Handle, type, ref pre, ref post));
        }

        /// <summary>
        /// アラームバッファの最大時間(sec)を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="type">転送タイプ。</param>
        /// <param name="val">アラーム検知時のバッファ保存時間の最大値の時間(秒)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAlarmBufferMaxTimeTotal(int Handle, IMAGE_CODEC_TYPE type, ref uint val)
        {
            // The total limit is also specific to the codec type passed in.
            return helper.MapErrCode(Proxy.sncwGetAlarmBufferMaxTimeTotal(Handle, type, ref val));
        }

        /// <summary>
        /// トリガーバックで使われるプリセットポジション名のリストを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="names">プリセットポジション名のリスト。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsTriggerRecall(int Handle, ref List<string> names)
        {
            int size = 0;
            IntPtr val = IntPtr.Zero;
            IntPtr cshandle;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwOptionsTriggerRecall(Handle, ref val, ref size));
            // On failure names keeps whatever the caller passed in, because the list is only
            // assigned after every entry has been read.
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS)
                return err;
            List<string> strlist = new List<string>();
            // The loop runs size times, as reported by the native call. When size is 0 the result
            // is an empty list, which is not the same as leaving names untouched.
            for (int i = 0; i < size; i++)
            {
                // Each entry is read from offset i * 4 of the native array, so entry 0 is at
                // offset 0, entry 1 at offset 4 and entry 2 at offset 8. Every pointer read there
                // is turned into a managed ANSI string straight away.
                cshandle = Marshal.ReadIntPtr(val, i * 4);
                strlist.Add(Marshal.PtrToStringAnsi(cshandle));
            }
            // The caller's list reference is replaced with a new list, not filled in place, so
            // other references to the old list do not see the names.
            names = strlist;
            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// トリガーバックで実行するプリセットポジション名を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="name">プリセットポジション名。（空文字を設定した場合、トリガーバックは設定されません。）</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTriggerRecall(int Handle, string name)
        {
            // Passing an empty string means that no trigger recall is set.
            return helper.MapErrCode(Proxy.sncwSetTriggerRecall(Handle, name));
        }

        /// <summary>
        /// 排他制御の時間設定を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="wait_time">排他制御の待機時間（秒）。</param>
        /// <param name="control_time">排他制御中の最大時間（秒）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetExclusiveControlTime(int Handle, ref int wait_time, ref int control_time)
        {
            // Both times are returned in seconds and are written through ref by the native call.
            return helper.MapErrCode(Proxy.sncwGetExclusiveControlTime(Handle, ref wait_time, ref control_time));
        }

        /// <summary>
        /// AudioEchoSuppressor 機能を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">AudioEchoSuppressor 機能。trueの場合動作、false：の場合は停止状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAudioEchoSuppressor(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetAudioEchoSuppressor(Handle, ref val));
        }

        /// <summary>
        /// AudioEchoSuppressor 機能を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">AudioEchoSuppressor 機能。trueの場合動作、false：の場合は停止状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetAudioEchoSuppressor(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAudioEchoSuppressor(Handle, val));
        }

        /// <summary>
        /// 音声ノイズ抑制機能を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">音声ノイズ抑制機能。trueの場合動作、false：の場合は停止状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAudioNoiseReduction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetAudioNoiseReduction(Handle, ref val));
        }

        /// <summary>
        /// 音声ノイズ抑制機能を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">音声ノイズ抑制機能。trueの場合動作、false：の場合は停止状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetAudioNoiseReduction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetAudioNoiseReduction(Handle, val));
        }

        /// <summary>
        /// 音声入力ソースの設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な音声入力ソースの一覧。bitフィールド。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsAudioInSource(int Handle, ref uint val)
        {
            // The result is a bit field of the input sources that can be set.
            return helper.MapErrCode(Proxy.sncwOptionsAudioInSource(Handle, ref val));
        }

        /// <summary>
        /// 音声入力ソースを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">音声入力ソース。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAudioInSource(int Handle, ref AUDIO_IN_SOURCE val)
        {
            return helper.MapErrCode(Proxy.sncwGetAudioInSource(Handle, ref val));
        }

        /// <summary>
        /// 音声入力ソースを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">音声入力ソース。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetAudioInSource(int Handle, AUDIO_IN_SOURCE val)
        {
            return helper.MapErrCode(Proxy.sncwSetAudioInSource(Handle, val));
        }

        /// <summary>
        /// PTZFモードの設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能なPTZFモードの一覧。bitフィールド。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsPtzfMode(int Handle, ref uint val)
        {
            // The result is a bit field of the modes that can be set.
            return helper.MapErrCode(Proxy.sncwOptionsPtzfMode(Handle, ref val));
        }

        /// <summary>
        /// PTZFモードで使用するモードを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">PTZFモードの場合の動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetPtzfMode(int Handle, ref PTZF_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetPtzfMode(Handle, ref val));
        }

        /// <summary>
        /// PTZFモードで使用するモードを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">PTZFモードの場合の動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPtzfMode(int Handle, PTZF_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetPtzfMode(Handle, val));
        }

        /// <summary>
        /// 相対Pan Tilt動作モードの設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な相対Pan Tilt動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsRelativePanTiltMode(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsRelativePanTiltMode(Handle, ref val));
        }

        /// <summary>
        /// 相対Pan Tilt動作モードを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">相対Pan Tilt動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetRelativePanTiltMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetRelativePanTiltMode(Handle, ref val));
        }

        /// <summary>
        /// 相対Pan Tilt動作モードを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">相対Pan Tilt動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetRelativePanTiltMode(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetRelativePanTiltMode(Handle, val));
        }

        /// <summary>
        /// 相対Zoom動作モードの設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な相対Zoom動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsRelativeZoomMode(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsRelativeZoomMode(Handle, ref val));
        }

        /// <summary>
        /// 相対Zoom動作モードを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">相対Zoom動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetRelativeZoomMode(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetRelativeZoomMode(Handle, ref val));
        }

        /// <summary>
        /// 相対Zoomモードを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">相対Zoom動作モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetRelativeZoomMode(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetRelativeZoomMode(Handle, val));
        }

        /// <summary>
        /// 自動画像反転の設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な自動画像反転の一覧。bitフィールド。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsAutoFlip(int Handle, ref uint val)
        {
            // The result is a bit field of the flip settings that can be set.
            return helper.MapErrCode(Proxy.sncwOptionsAutoFlip(Handle, ref val));
        }

        /// <summary>
        ///  自動画像反転を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val"> 自動画像反転。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAutoFlip(int Handle, ref AUTO_FLIP val)
        {
            return helper.MapErrCode(Proxy.sncwGetAutoFlip(Handle, ref val));
        }

        /// <summary>
        ///  自動画像反転を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val"> 自動画像反転。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetAutoFlip(int Handle, AUTO_FLIP val)
        {
            return helper.MapErrCode(Proxy.sncwSetAutoFlip(Handle, val));
        }

        /// <summary>
        ///  自動画像反転設定モードを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val"> 反転設定モード。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetAutoFlipMode(int Handle, ref AUTO_FLIP_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetAutoFlipMode(Handle, ref val));
        }

        /// <summary>
        /// 指定のプリセットポジションを、現在の画角状態を元に上書き設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">プリセットポジション番号。</param>
        /// <param name="name">プリセットポジション名。</param>
        /// <param name="val">現在の画角状態を元に、設定中プリセットポジション名、画像記憶の機能にて撮影したプリセット方向の画像を上書き設定する場合はtrue、そうでない場合はfalse。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionSetCurrentEx(int Handle, uint id, string name, bool val)
        {
            // When val is true, the stored thumbnail is overwritten from the current view as well
            // as the name.
            return helper.MapErrCode(Proxy.sncwSetPresetPositionSetCurrentEx(Handle, id, name, val));
        }

        /// <summary>
        /// 指定のプリセットポジションの サムネイル画像を 無効に設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">プリセットポジションのID。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionThumbnailClear(int Handle, List<uint> val)
        {
            // The list is copied into an array so that a contiguous block and its element count
            // can be passed. An empty list sends a count of 0, and a null list throws before the
            // native call is made.
            uint[] cstemp = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetPresetPositionThumbnailClear(Handle, cstemp, cstemp.Length));
        }

        /// <summary>
        /// 指定のプリセットポジションの サムネイル画像を 削除 設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">プリセットポジションのID。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionThumbnailDelete(int Handle, uint id)
        {
            return helper.MapErrCode(Proxy.sncwSetPresetPositionThumbnailDelete(Handle, id));
        }

        /// <summary>
        /// プリセットポジショングループの追加を行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">追加プリセットポジション名称。対応している場合のみ有効。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionGroupAdd(int Handle, PresetPositionGroupName val)
        {
            // The group name is taken by value and passed by ref to the native call. Changes made
            // to it there stay inside this method.
            return helper.MapErrCode(Proxy.sncwSetPresetPositionGroupAdd(Handle, ref val));
        }

        /// <summary>
        /// プリセットポジショングループの一括設定を行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">グループ一覧データ。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionGroupList(int Handle, List<PresetPositionGroupName> val)
        {
            // The group entries are copied into an array together with their count. An empty list
            // sends a count of 0, and a null list throws here.
            PresetPositionGroupName[] cstemp = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetPresetPositionGroupList(Handle, cstemp, cstemp.Length));
        }

        /// <summary>
        /// プリセットポジショングループの削除を行います。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">グループID一覧。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetPresetPositionGroupClear(int Handle, List<uint> val)
        {
            // The group ids are copied into an array together with their count. An empty list
            // sends a count of 0, and a null list throws here.
            uint[] cstemp = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetPresetPositionGroupClear(Handle, cstemp, cstemp.Length));
        }

        /// <summary>
        /// 指定したTourのプレビューを開始します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">TourのID。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourPreviewStart(int Handle, uint id)
        {
            return helper.MapErrCode(Proxy.sncwSetTourPreviewStart(Handle, id));
        }

        /// <summary>
        /// 一時編集済みのTour Sequenceのプレビューを開始します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourTempPreviewStart(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetTourTempPreviewStart(Handle));
        }

        /// <summary>
        /// Tourのプレビューを終了します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourPreviewStop(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetTourPreviewStop(Handle));
        }

        /// <summary>
        /// 作成済みのTour Sequenceを編集用Bufferにコピーします。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">TourのID。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourPreviewCopy(int Handle, uint id)
        {
            // This copies the stored tour into the edit buffer, which SetTourTempPreviewStart then
            // plays.
            return helper.MapErrCode(Proxy.sncwSetTourPreviewCopy(Handle, id));
        }

        /// <summary>
        /// Tourシーケンスのプレビュー用のシーケンスリストを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Tourシーケンスのプレビュー用のシーケンスリスト。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetTourPreviewSequenceList(int Handle, ref List<uint> val)
        {
            int cssize = 0;
            IntPtr cslist = IntPtr.Zero, cshandle;
            CALLALIO_ERROR err = helper.MapErrCode(Proxy.sncwGetTourPreviewSequenceList(Handle, ref cslist, ref cssize));
            // When the native call fails, nothing is read or released and val keeps the caller's
            // list.
            if (err != CALLALIO_ERROR.CALLALIO_SUCCESS)
                return err;
            List<uint> listtemp = new List<uint>();
            for (int i = 0; i < cssize; i++)
            {
                // The address of element i is the list base plus i times sizeof(uint), which is 4.
                // For example, with cssize 3 the reads are at base, base + 4 and base + 8.
                cshandle = new IntPtr((int)cslist + (i * Marshal.SizeOf(typeof(uint))));
                // Each 32-bit value is read as a signed int and cast back to uint, so values above
                // int.MaxValue keep their bit pattern.
                listtemp.Add((uint)Marshal.ReadInt32(cshandle));
            }
            // All values are copied into managed memory before the native list is handed back.
            // After the release, cslist must not be read again. This line is reached only on
            // success, and its return value is not checked.
            Proxy.sncwReleaseTourPreviewSequenceList(Handle, ref cslist);
            // The caller's list is replaced only after the copy and release have both run. On
            // success val always holds a fresh list, which is empty when cssize is 0.
            val = listtemp;
            return CALLALIO_ERROR.CALLALIO_SUCCESS;
        }

        /// <summary>
        /// Tourシーケンスのプレビュー用のシーケンスリストを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">Tourシーケンスのプレビュー用のシーケンスリスト。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourPreviewSequenceList(int Handle, List<uint> val)
        {
            // The sequence values are copied into an array together with their count. An empty
            // list sends a count of 0, and a null list throws here.
            uint[] cstemp = val.ToArray();
            return helper.MapErrCode(Proxy.sncwSetTourPreviewSequenceList(Handle, cstemp, cstemp.Length));
        }

        /// <summary>
        /// プレビュー時の速度の設定可能範囲を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">値の範囲。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsTourPreviewSpeed(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsTourPreviewSpeed(Handle, ref val));
        }

        /// <summary>
        /// プレビュー時の速度を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">プレビュー時の速度。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetTourPreviewSpeed(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetTourPreviewSpeed(Handle, ref val));
        }

        /// <summary>
        /// プレビュー時の速度を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">プレビュー時の速度。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetTourPreviewSpeed(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetTourPreviewSpeed(Handle, val));
        }

        /// <summary>
        /// ShadowTour機能を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTour機能。trueの場合対応、falseの場合対応していない。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourFunction(Handle, ref val));
        }

        /// <summary>
        /// ShadowTour機能を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTour機能。trueの場合対応、falseの場合対応していない。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourFunction(Handle, val));
        }

        /// <summary>
        /// ShadowTourの設定可能範囲を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">値の範囲。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR IdRangeShadowTour(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwIdRangeShadowTour(Handle, ref val));
        }

        /// <summary>
        /// ShadowTourのEnable状態を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">ShadowTourのEnable状態。true=Enable、false=Disable。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourStatus(int Handle, uint id, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourStatus(Handle, id, ref val));
        }

        /// <summary>
        /// ShadowTourのEnable状態を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">ShadowTourのEnable状態。true=Enable、false=Disable。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourStatus(int Handle, uint id, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourStatus(Handle, id, val));
        }

        /// <summary>
        /// ShadowTour有効期間の設定可能なPeriodMode一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">設定可能なPeriodMode一覧。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsShadowTourPeriodMode(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsShadowTourPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// ShadowTour有効期間のPeriodModeを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">PeriodMode。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourPeriodMode(int Handle, uint id, ref PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourPeriodMode(Handle, id, ref val));
        }

        /// <summary>
        /// ShadowTour有効期間のPeriodModeを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">PeriodMode。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourPeriodMode(int Handle, uint id, PERIOD_MODE val)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourPeriodMode(Handle, id, val));
        }

        /// <summary>
        /// ShadowTourの有効期間(Weekly)のスケジュールを取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">ShadowTourの有効期間(Weekly)のスケジュール。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourPeriodWeeklySchedule(int Handle, uint id, ref WeeklyScheduleType val)
        {
            // The schedule is filled in place through ref, and the mapped error tells whether it
            // is valid.
            return helper.MapErrCode(Proxy.sncwGetShadowTourPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// ShadowTourの有効期間(Weekly)のスケジュールを設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">ShadowTourの有効期間(Weekly)のスケジュール。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourPeriodWeeklySchedule(int Handle, uint id, WeeklyScheduleType val)
        {
            // The schedule is passed by value and then sent by ref, so the caller's copy is never
            // changed by the native call.
            return helper.MapErrCode(Proxy.sncwSetShadowTourPeriodWeeklySchedule(Handle, id, ref val));
        }

        /// <summary>
        /// ShadowTourの復帰機能の設定状態を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTourの復帰機能の設定状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourResumeMode(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourResumeMode(Handle, ref val));
        }

        /// <summary>
        /// ShadowTourの復帰機能の設定状態を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTourの復帰機能の設定状態。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourResumeMode(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourResumeMode(Handle, val));
        }

        /// <summary>
        /// ShadowTourの復帰を確認するまでの時間の設定可能範囲を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">値の範囲。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsShadowTourResumeTime(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsShadowTourResumeTime(Handle, ref val));
        }

        /// <summary>
        /// ShadowTourの復帰を確認するまでの時間を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTourの復帰を確認するまでの時間（秒）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourResumeTime(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourResumeTime(Handle, ref val));
        }

        /// <summary>
        /// ShadowTourの復帰を確認するまでの時間を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ShadowTourの復帰を確認するまでの時間（秒）。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourResumeTime(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourResumeTime(Handle, val));
        }

        /// <summary>
        /// ShadowTourの在席学習を開始します。
        /// 既に登録されているデータは消去されます。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourRecordStart(int Handle, uint id)
        {
            // Starting a recording erases the data already stored in the slot.
            return helper.MapErrCode(Proxy.sncwSetShadowTourRecordStart(Handle, id));
        }

        /// <summary>
        /// ShadowTourの一時記録開始を行います。
        /// Shadow Tour Sequenceにデータが無い場合は、なにもしませんが戻り値として %SNC_SUCCESS を返します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourTempRecordStart(int Handle)
        {
            // When the sequence holds no data this does nothing, and it still returns CALLALIO_SUCCESS.
            return helper.MapErrCode(Proxy.sncwSetShadowTourTempRecordStart(Handle));
        }

        /// <summary>
        /// ShadowTourの在席学習を終了します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourRecordStop(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourRecordStop(Handle));
        }

        /// <summary>
        /// ShadowTourの学習後のプレビューを開始します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourPreviewStart(int Handle, uint id)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourPreviewStart(Handle, id));
        }

        /// <summary>
        /// ShadowTourのプレビュー一時編集プレビューを開始します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourTempPreviewStart(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourTempPreviewStart(Handle));
        }

        /// <summary>
        /// ShadowTourのプレビューを終了します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourPreviewStop(int Handle)
        {
            return helper.MapErrCode(Proxy.sncwSetShadowTourPreviewStop(Handle));
        }

        /// <summary>
        /// ShadowTourの作成済みのデータを編集用Bufferにコピーします。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetShadowTourPreviewCopy(int Handle, uint id)
        {
            // This copies the slot's data into the edit buffer used by the temporary preview.
            return helper.MapErrCode(Proxy.sncwSetShadowTourPreviewCopy(Handle, id));
        }

        /// <summary>
        /// ShadowTourの在席学習可能なデータの最大記録期間(秒)を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">在席学習可能なデータの最大記録期間(秒)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourMaxRecordTime(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourMaxRecordTime(Handle, ref val));
        }

        /// <summary>
        /// ShadowTourの在席学習中の場合の現在の記録期間(秒)を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="id">ShadowTourのスロット番号。</param>
        /// <param name="val">在席学習中の場合の現在の記録期間(秒)。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetShadowTourCurrentRecordTime(int Handle, uint id, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetShadowTourCurrentRecordTime(Handle, id, ref val));
        }

        /// <summary>
        /// LineLockモードの有効/無効を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">LineLock モードの有効/無効</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetLineLockFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetLineLockFunction(Handle, ref val));
        }

        /// <summary>
        /// LineLockモードの有効/無効を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">LineLock モードの有効/無効</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetLineLockFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetLineLockFunction(Handle, val));
        }

        /// <summary>
        /// LineLockモードで使用する位相の設定可能範囲を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能範囲。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsLineLockViscaPhase(int Handle, ref RangeUint val)
        {
            return helper.MapErrCode(Proxy.sncwOptionsLineLockViscaPhase(Handle, ref val));
        }

        /// <summary>
        /// LineLockモードで使用する位相を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">位相。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetLineLockViscaPhase(int Handle, ref uint val)
        {
            return helper.MapErrCode(Proxy.sncwGetLineLockViscaPhase(Handle, ref val));
        }

        /// <summary>
        /// LineLockモードで使用する位相を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">位相。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetLineLockViscaPhase(int Handle, uint val)
        {
            return helper.MapErrCode(Proxy.sncwSetLineLockViscaPhase(Handle, val));
        }

        /// <summary>
        /// DynaViewモードの有効/無効を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">DynaView モードの有効/無効</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetDynaViewFunction(int Handle, ref bool val)
        {
            return helper.MapErrCode(Proxy.sncwGetDynaViewFunction(Handle, ref val));
        }

        /// <summary>
        /// DynaViewモードの有効/無効を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">DynaView モードの有効/無効</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetDynaViewFunction(int Handle, bool val)
        {
            return helper.MapErrCode(Proxy.sncwSetDynaViewFunction(Handle, val));
        }

        /// <summary>
        /// 視認性支援 の ダイナビュー設定値の設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な視認性支援 の ダイナビュー設定値の一覧。bitフィールド。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsVisibilityEnhancer(int Handle, ref uint val)
        {
            // The result is a bit field of the values that can be set.
            return helper.MapErrCode(Proxy.sncwOptionsVisibilityEnhancer(Handle, ref val));
        }

        /// <summary>
        /// 視認性支援 の ダイナビュー設定値を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">視認性支援 の ダイナビュー設定値。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetVisibilityEnhancer(int Handle, ref DIGITAL_GAIN val)
        {
            return helper.MapErrCode(Proxy.sncwGetVisibilityEnhancer(Handle, ref val));
        }

        /// <summary>
        /// 視認性支援 の ダイナビュー設定値を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">視認性支援 の ダイナビュー設定値。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetVisibilityEnhancer(int Handle, DIGITAL_GAIN val)
        {
            return helper.MapErrCode(Proxy.sncwSetVisibilityEnhancer(Handle, val));
        }

        /// <summary>
        /// ダイナミックノイズリダクション の ダイナビュー設定値の設定可能値一覧を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">設定可能な ダイナミックノイズリダクション の ダイナビュー設定値の一覧。bitフィールド。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR OptionsDynamicNoiseReduction(int Handle, ref uint val)
        {
            // The result is a bit field of the values that can be set.
            return helper.MapErrCode(Proxy.sncwOptionsDynamicNoiseReduction(Handle, ref val));
        }

        /// <summary>
        /// ダイナミックノイズリダクション の ダイナビュー設定値を取得します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ダイナミックノイズリダクション の ダイナビュー設定値。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR GetDynamicNoiseReduction(int Handle, ref DIGITAL_GAIN val)
        {
            return helper.MapErrCode(Proxy.sncwGetDynamicNoiseReduction(Handle, ref val));
        }

        /// <summary>
        /// ダイナミックノイズリダクション の ダイナビュー設定値を設定します。
        /// </summary>
        /// <param name="Handle">指定するハンドル。</param>
        /// <param name="val">ダイナミックノイズリダクション の ダイナビュー設定値。</param>
        /// <returns>処理結果を表すエラーコードを返します。成功すれば %SNC_ERROR.CALLALIO_SUCCESS、失敗すれば任意のエラーコードを返します。</returns>
        public static CALLALIO_ERROR SetDynamicNoiseReduction(int Handle, DIGITAL_GAIN val)
        {
            return helper.MapErrCode(Proxy.sncwSetDynamicNoiseReduction(Handle, val));
        }
    }
}
