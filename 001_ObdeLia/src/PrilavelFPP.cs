using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// A formatted process program on the equipment eqid: its header and command codes, each
    /// command code with its parameters (PrilavelCCode / PrilavelPPara).
    /// </summary>
    public class PrilavelFPP : IDisposable
    {
        public int eqid = 0;
        public string fppid = "";
        public string name = "";
        public string mdln = "";
        public string softrev = "";
        public int state = 0;
        public int ccode_count = 0;
        public PrilavelCCode[] ccode_list;
        public string id { get { return fppid; } set { fppid = value; } }

        private bool disposed = false;

        public PrilavelFPP() { new_up(); }
        public PrilavelFPP(int eqid) { this.eqid = eqid; new_up(); }
        /// <summary>
        /// Loads fppid from equipment 0; fppid is "" when it is not found.
        /// </summary>
        public PrilavelFPP(string fppid) { if (get(fppid) < 0) this.fppid = ""; new_up(); }
        ~PrilavelFPP() { Dispose(); PrilavelDebug.OutLogN(179, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(179, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(179, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(179); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(179, ref nc, ref dc, ref fc); }

        private void clear() {
            for (int i = 0; i < ccode_count; i++) ccode_list[i].Dispose();
            ccode_count = 0;
            Array.Resize(ref ccode_list, 0);
        }

        private PrilavelCCode add_ccode(PrilavelCCode cc) {
            Array.Resize(ref ccode_list, ccode_count + 1);
            return ccode_list[ccode_count++] = cc;
        }

        public void copy(ref PrilavelFPP dst) {
            dst.clear();
            dst.eqid = eqid;
            dst.fppid = fppid;
            dst.name = name;
            dst.mdln = mdln;
            dst.softrev = softrev;
            dst.state = state;
            for (int i = 0; i < ccode_count; i++) {
                PrilavelCCode cc = dst.add_ccode(new PrilavelCCode());
                ccode_list[i].copy(ref cc);
            }
        }

        /// <summary>
        /// Fills info for the engine; the caller frees it with DshFreeTFPP_INFO.
        /// </summary>
        public int prepare_set(ref TFPP_INFO info) {
            int ret = 0;
            dsh_lib.DshInitFppInfo(ref info, fppid, mdln, softrev, ccode_count);
            for (int i = 0; i < ccode_count && ret >= 0; i++) {
                PrilavelCCode cc = ccode_list[i];
                int csize = cc.ccode_size * HSMS.D_GetItemCodeSize(cc.ccode_format);
                ret = dsh_lib.DshPutFppCCode(ref info, cc.ccode_format, cc.ccode_size, csize, cc.ccode, cc.para_count);
                for (int j = 0; j < cc.para_count && ret >= 0; j++) {
                    PrilavelPPara pp = cc.para_list[j];
                    int psize = pp.size * HSMS.D_GetItemCodeSize(pp.format);
                    ret = dsh_lib.DshPutFppPParaInfo(ref info, i, pp.format, pp.size, psize, pp.value);
                }
            }
            return ret;
        }

        /// <summary>
        /// Copies a native program; info stays owned by the caller.
        /// </summary>
        public int setup_info(ref TFPP_INFO info) {
            clear();
            fppid = Marshal.PtrToStringAnsi(info.ppid);
            mdln = Marshal.PtrToStringAnsi(info.mdln);
            softrev = Marshal.PtrToStringAnsi(info.softrev);
            if (info.ccode_count <= 0) return 0;
            IntPtr[] clist = new IntPtr[info.ccode_count];
            Marshal.Copy(info.ccode_list, clist, 0, info.ccode_count);
            for (int i = 0; i < info.ccode_count; i++) {
                TFPP_CCODE c = (TFPP_CCODE)Marshal.PtrToStructure(clist[i], typeof(TFPP_CCODE));
                PrilavelCCode cc = add_ccode(new PrilavelCCode(c.ccode_fmt, c.ccode_size, c.ccode));
                if (c.ppara_count <= 0) continue;
                IntPtr[] plist = new IntPtr[c.ppara_count];
                Marshal.Copy(c.ppara_list, plist, 0, c.ppara_count);
                for (int j = 0; j < c.ppara_count; j++) {
                    TFPP_PPARA p = (TFPP_PPARA)Marshal.PtrToStructure(plist[j], typeof(TFPP_PPARA));
                    cc.add_para(p.ppara_fmt, p.ppara_size, p.ppara);
                }
            }
            return 0;
        }

        public int get(string fppid) {
            this.fppid = fppid;
            TFPP_INFO info = new TFPP_INFO();
            int ret = prilavel_api.GemGetFppInfo(eqid, fppid, ref info);
            if (ret < 0) return ret;
            setup_info(ref info);
            name = Marshal.PtrToStringAnsi(info.name);
            state = info.state;
            dsh_lib.DshFreeTFPP_INFO(ref info);
            return ret;
        }

        public int set() {
            TFPP_INFO info = new TFPP_INFO();
            int ret = prepare_set(ref info);
            if (ret >= 0) ret = prilavel_api.GemSetFppInfo(eqid, ref info);
            dsh_lib.DshFreeTFPP_INFO(ref info);
            return ret;
        }

        public int alloc_id(string fppid) {
            int index = 0;
            int ret = prilavel_api.GemAllocFppInfo(eqid, fppid, ref index);
            if (ret >= 0) this.fppid = fppid;
            return ret;
        }

        public int delete(string fppid) {
            return prilavel_api.GemDelFppInfo(eqid, fppid);
        }

        public int get_id_list(string[] id_list, string[] name_list, int list_size) {
            IntPtr list = IntPtr.Zero;
            int ret = prilavel_api.GemGetFppList(eqid, ref list);
            if (ret == 0) ret = PrilavelIdList.StoreText_DLIST(list, id_list, name_list, list_size);
            return ret;
        }

        /// <summary>
        /// Reads a received S7F23 formatted program.
        /// </summary>
        public int decode(ref DshMessage smsg) {
            TFPP_INFO info = new TFPP_INFO();
            int ret = dsh_lib.DshDecodeS7F23(ref smsg, ref info);
            if (ret < 0) return ret;
            setup_info(ref info);
            dsh_lib.DshFreeTFPP_INFO(ref info);
            return ret;
        }

        /// <summary>
        /// Reads the program id of a received S7F25 request.
        /// </summary>
        public int decode_S7F25(ref DshMessage smsg) {
            IntPtr buff = Marshal.AllocCoTaskMem(0x100);
            fppid = "";
            int ret = dsh_lib.DshDecodeS7F25(ref smsg, buff, 0x100);
            if (ret == 0) fppid = Marshal.PtrToStringAnsi(buff);
            Marshal.FreeCoTaskMem(buff);
            return ret;
        }
    }
}
