using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelCeContent
//--------------------------------------------------------------------

    /// <summary>
    /// The content of a collection event (S6F11 / S6F16): one PrilavelRpContent per report.
    /// </summary>
    public class PrilavelCeContent : IDisposable
    {
        public int eqid = 0;
        public uint ceid = 0;
        public int count = 0;
        public PrilavelRpContent[] rp_list;

        private bool disposed = false;

        public PrilavelCeContent() { new_up(); }
        public PrilavelCeContent(int eqid) { this.eqid = eqid; new_up(); }
        ~PrilavelCeContent() { Dispose(); PrilavelDebug.OutLogN(10, -1); }
        public void Dispose() {
            if (!disposed) {
                free();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(10, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(10, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(10); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(10, ref nc, ref dc, ref fc); }

        public void free() {
            for (int i = 0; i < count; i++) rp_list[i].Dispose();
            count = 0;
            Array.Resize(ref rp_list, 0);
        }

        public void clear() { free(); ceid = 0; }

        /// <summary>
        /// Reads a received S6F11 event report for eqid.
        /// </summary>
        public int decode(ref DshMessage smsg) {
            TCE_CONTENT info = new TCE_CONTENT();
            int ret = dsh_lib.DshDecodeS6F11(eqid, ref smsg, ref info);
            if (ret < 0) return ret;
            ret = decode_TCE_CONTENT(ref info);
            dsh_lib.DshFreeTCE_CONTENT(ref info);
            return ret;
        }

        /// <summary>
        /// Copies a native event content; info stays owned by the caller.
        /// </summary>
        public int decode_TCE_CONTENT(ref TCE_CONTENT info) {
            int rt = 0;
            free();
            ceid = info.ceid;
            if (info.rp_count <= 0) return 0;
            IntPtr[] rptr = new IntPtr[info.rp_count];
            Marshal.Copy(info.rp_list, rptr, 0, info.rp_count);
            for (int i = 0; i < info.rp_count && rt >= 0; i++) {
                TRP_CONTENT rinfo = (TRP_CONTENT)Marshal.PtrToStructure(rptr[i], typeof(TRP_CONTENT));
                PrilavelRpContent rp = new PrilavelRpContent(eqid);
                rp.rpid = rinfo.rpid;
                rp.vid_count = rinfo.v_count;
                rp.vid_list = new uint[rinfo.v_count];
                Array.Resize(ref rp_list, count + 1);
                rp_list[count++] = rp;
                if (rinfo.v_count <= 0) continue;
                IntPtr[] vptr = new IntPtr[rinfo.v_count];
                Marshal.Copy(rinfo.v_list, vptr, 0, rinfo.v_count);
                for (int j = 0; j < rinfo.v_count; j++) {
                    TV_CONTENT vinfo = (TV_CONTENT)Marshal.PtrToStructure(vptr[j], typeof(TV_CONTENT));
                    rp.set_vid(vinfo.vid);
                    int z = rp.add_v_value(vinfo.format, vinfo.asize, vinfo.dptr);
                    if (vinfo.format == 0 && vinfo.asize > 0) {
                        rt = setup_v_L_list(ref vinfo, ref rp.v_list[z]);
                        if (rt < 0) break;
                    }
                }
            }
            return rt;
        }

        /// <summary>
        /// Fills the nested list of v from a list-format value, whose dptr points to asize
        /// TV_CONTENT pointers; v's list must already hold asize slots.
        /// </summary>
        public static int setup_v_L_list(ref TV_CONTENT info, ref PrilavelV_Value v) {
            int rt = 0;
            IntPtr[] vptr = new IntPtr[info.asize];
            Marshal.Copy(info.dptr, vptr, 0, info.asize);
            for (int i = 0; i < info.asize; i++) {
                TV_CONTENT vinfo = (TV_CONTENT)Marshal.PtrToStructure(vptr[i], typeof(TV_CONTENT));
                v.v_L_list.list[i] = new PrilavelV_Value(vinfo.vid, vinfo.format, vinfo.asize, vinfo.dptr);
                if (vinfo.format == 0 && vinfo.asize > 0) {
                    v.v_L_list.list[i].resize_v_L_list(vinfo.asize);
                    rt = setup_v_L_list(ref vinfo, ref v.v_L_list.list[i]);
                    if (rt < 0) break;
                }
            }
            return rt;
        }
    }
}
