/*
 * Builds, for one report id, the report's variable ids and a value entry for each, read from the
 * library for equipment eqid. set_rpid clears the object, reads the report's variable ids, and for
 * each variable reads its format, size and value and appends a PrilavelV_Value through
 * add_v_value. A list-format value with a nonzero size is then filled by DshReport.setup_v_L_list.
 * free releases the values, and clear also drops the id list.
 */
using System;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  PrilavelRpContent
//--------------------------------------------------------------------

    public class PrilavelRpContent : IDisposable
    {
        public uint rpid;
        public int  count;
        public PrilavelV_Value[] v_list;
        public int  vid_count;
        public uint[] vid_list;
        public int  eqid;

        private bool disposed = false;

        public PrilavelRpContent() {
            count = 0; vid_count = 0;
            eqid = 0;
            new_up();
        }

        public PrilavelRpContent(uint rpid) {
            // set_rpid runs while eqid still holds its default of 0, so the report is read for
            // equipment 0.
            set_rpid(rpid);
            new_up();
        }

        public PrilavelRpContent(int eqid) {
            this.eqid = eqid;
            count = 0; vid_count = 0;
            new_up();
        }

        public PrilavelRpContent(int eqid, uint rpid) {
            this.eqid = eqid;
            // eqid is set before set_rpid so the report is read for this equipment.
            set_rpid(rpid);
            new_up();
        }

        ~PrilavelRpContent() {
            Dispose();
            PrilavelDebug.OutLogN(66, -1);
        }

        public void Dispose() {
            if (!disposed) {
                for (int i = 0; i < count; i++) {
                    v_list[i].Dispose();
                }
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(66, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(66, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(66);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(66, ref nc, ref dc, ref fc);
        }


        public void free() {
            for (int i = 0; i < count; i++) {
                v_list[i].free();
            }
            count = 0;
            Array.Resize<PrilavelV_Value>(ref v_list, 0);
        }

        public void clear() {
            free();
            vid_count = 0;
            Array.Resize<uint>(ref vid_list, 0);
        }

        public void set_rpid(uint rpid) {
            clear();
            this.rpid = rpid;
            DshReport drp = new DshReport(eqid, rpid);
            // vid_count caps how many values add_v_value will accept.
            vid_count = drp.v_count;
            if (vid_count > 0) {
                vid_list = new uint [vid_count];
                for (int i = 0; i < vid_count; i++) {
                    vid_list[i] = drp.vid_list[i];
                    DshV dv = new DshV(eqid, vid_list[i]);
                    // add_v_value returns the index it stored at, or -1 when full, and that index
                    // picks the entry that setup_v_L_list fills.
                    int vcount = add_v_value(dv.format, dv.size, dv.value);
                    if ((dv.format == 0) && (dv.size > 0)) {
                        int ret = DshReport.setup_v_L_list(eqid, ref dv, ref v_list[vcount]);
                        // A negative result stops the build at this variable.
                        if (ret < 0) return;
                    }
                    dv.Dispose();
                }
            }
            drp.Dispose();
        }

        public int set_vid(uint vid) {
            if (count >= vid_count) return(-1);
            vid_list[count] = vid;
            return(0);
        }

        public int add_v_value(int format, int size, IntPtr value) {
            // ret keeps the index from before count advances; e.g. the first call returns 0 and
            // leaves count at 1.
            int ret = count;
            if (count >= vid_count) return(-1);
            Array.Resize<PrilavelV_Value>(ref v_list, count+1);
            uint vid = vid_list[count];
            v_list[count] = new PrilavelV_Value(vid, format, size, value);
            // Format 0 with a positive size gets a nested list sized to size entries.
            if ((format == 0) && (size > 0)) {
                v_list[count].resize_v_L_list (size);
            }
            count++;
            return(ret);
        }
    }

}
