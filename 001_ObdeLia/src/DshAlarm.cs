using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class DshAlarm : IDisposable
    {
        public int eqid = 0;
        public uint alid = 0;
        public string name = "";
        public bool enabled = false;
        public int alcd = 0;                    // ALCD without the on/off bit
        public int on_off = 0;                  // ALCD bit 7 (1 = set)
        public string altx = "";
        public uint ceid_on = 0;                // event linked to the alarm set
        public uint ceid_off = 0;               // event linked to the alarm clear

        private bool disposed = false;

        public DshAlarm() { new_up(); }
        public DshAlarm(uint alid) { init_info(alid); new_up(); }
        public DshAlarm(int eqid) { this.eqid = eqid; new_up(); }

        ~DshAlarm() { Dispose(); PrilavelDebug.OutLogN(1, -1); }
        public void Dispose() {
            if (!disposed) {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(1, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(1, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(1); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(1, ref nc, ref dc, ref fc); }

        private static string to_string(byte[] buff) {
            int n = Array.IndexOf(buff, (byte)0);
            return System.Text.Encoding.Default.GetString(buff, 0, n < 0 ? buff.Length : n);
        }

        private int init_info(uint alid) {
            this.alid = alid;
            byte[] buff = new byte[256];
            int ret = prilavel_api.GemGetAlName(eqid, alid, buff);
            if (ret < 0) return ret;
            name = to_string(buff);
            enabled = prilavel_api.GemGetAlEnabled(eqid, alid) != 0;
            alcd = prilavel_api.GemGetAlcd(eqid, alid) & 127;
            buff = new byte[256];
            prilavel_api.GemGetAltx(eqid, alid, buff);
            altx = to_string(buff);
            ceid_on = prilavel_api.GemGetAlCeOn(eqid, alid);
            ceid_off = prilavel_api.GemGetAlCeOff(eqid, alid);
            return ret;
        }

        public int set_alid(uint alid) { return init_info(alid); }

        public int set_enabled(bool f) {
            enabled = f;
            return prilavel_api.GemSetAlEnabled(eqid, alid, f ? 1 : 0);
        }

        /// <summary>
        /// Reads an S5F1 alarm report; the name comes from the alarm definition on eqid.
        /// </summary>
        public int decode(ref DshMessage smsg) {
            TAL_S5F1_INFO info = new TAL_S5F1_INFO();
            if (dsh_lib.DshDecodeS5F1(ref smsg, ref info) < 0) return -1;
            alid = info.alid;
            alcd = info.alcd & 127;
            on_off = (info.alcd >> 7) & 1;
            altx = Marshal.PtrToStringAnsi(info.altx);
            dsh_lib.DshFreeTAL_S5F1_INFO(ref info);
            byte[] buff = new byte[256];
            if (prilavel_api.GemGetAlName(eqid, alid, buff) >= 0) name = to_string(buff);
            return 0;
        }

        public int get_id_count() {
            int ret = prilavel_api.GemGetAlCount(eqid);
            if (ret < 0) ret = 0;
            return ret;
        }

        public int get_id_list(uint[] id_list, string[] name_list, int list_size) {
            IntPtr list = IntPtr.Zero;
            int ret = prilavel_api.GemGetAlList(eqid, ref list);
            if (ret == 0) ret = PrilavelIdList.StoreBIN_DLIST(list, id_list, name_list, list_size);
            return ret;
        }
    }
}
