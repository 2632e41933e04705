using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Substrate object: ids and locations, state values and the location history. Setting a
    /// field changes only this object; set() writes it to the engine.
    /// </summary>
    public class DshSubst : IDisposable
    {
        public int eqid = 0;
        public string name = "";
        public string acquired_id = "";
        public string lot_id = "";
        public string location = "";
        public string source = "";
        public string destination = "";
        public string batch_location = "";
        public string pos_in_batch = "";
        public int id_status = 0;
        public int material_status = 0;
        public int proc_state = 0;
        public int state = 0;
        public int loc_state = 0;
        public int usage = 0;
        public int type = 0;
        public int hist_count = 0;
        public DshLocHist[] hist_list = new DshLocHist[0];

        private string substid = "";
        private bool disposed = false;

        public DshSubst(int eqid) { this.eqid = eqid; new_up(); }
        public DshSubst(int eqid, string substid) { this.eqid = eqid; this.substid = substid; new_up(); }
        ~DshSubst() { Dispose(); PrilavelDebug.OutLogN(167, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear_hist();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(167, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(167, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(167); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(167, ref nc, ref dc, ref fc); }

        public void clear_hist()
        {
            for (int i = 0; i < hist_count; i++) hist_list[i].Dispose();
            hist_count = 0;
            hist_list = new DshLocHist[0];
        }

        /// <summary>
        /// Appends to this object's history only; set() writes it to the engine.
        /// </summary>
        public int add_hist(string location, string time_in, string time_out)
        {
            Array.Resize(ref hist_list, hist_count + 1);
            hist_list[hist_count++] = new DshLocHist(location, time_in, time_out);
            return 0;
        }

        public void init_set(string substid, string acquired_id, string lot_id, string location,
            string source, string destination, string batch_location, string pos_in_batch,
            int id_status, int material_status, int proc_state, int state, int loc_state,
            int usage, int type)
        {
            clear_hist();
            this.substid = name = substid;
            this.acquired_id = acquired_id;
            this.lot_id = lot_id;
            this.location = location;
            this.source = source;
            this.destination = destination;
            this.batch_location = batch_location;
            this.pos_in_batch = pos_in_batch;
            this.id_status = id_status;
            this.material_status = material_status;
            this.proc_state = proc_state;
            this.state = state;
            this.loc_state = loc_state;
            this.usage = usage;
            this.type = type;
        }

        public int alloc_id(string substid)
        {
            int index = 0;
            int ret = prilavel_api.GemAllocSubstInfo(eqid, substid, ref index);
            if (ret >= 0) this.substid = name = substid;
            return ret;
        }

        public int get_id_list(string[] id_list, string[] name_list, int list_size)
        {
            IntPtr dlist = IntPtr.Zero;
            int ret = prilavel_api.GemGetSubstList(eqid, ref dlist);
            if (ret == 0) ret = PrilavelIdList.StoreText_DLIST(dlist, id_list, name_list, list_size);
            return ret;
        }

        private static string str(IntPtr p) { return Marshal.PtrToStringAnsi(p) ?? ""; }

        /// <summary>
        /// Reads the substrate and its history from the engine; -1 when it is not there.
        /// </summary>
        public int get(string substid)
        {
            TSUBST_INFO info = new TSUBST_INFO();
            if (prilavel_api.GemGetSubstInfo(eqid, substid, ref info) < 0) return -1;
            init_set(substid, str(info.acquiredID), str(info.lotID), str(info.subst_locID),
                str(info.subst_source), str(info.subst_destination), str(info.batch_locID),
                str(info.subst_pos_in_batch), info.substIDstatus, info.material_status,
                info.subst_proc_state, info.subst_state, info.subst_loc_state, info.subst_usage,
                info.subst_type);
            int n = info.hist.count;
            IntPtr[] loc = new IntPtr[n], tin = new IntPtr[n], tout = new IntPtr[n];
            if (n > 0)
            {
                Marshal.Copy(info.hist.loc, loc, 0, n);
                Marshal.Copy(info.hist.time_in, tin, 0, n);
                Marshal.Copy(info.hist.time_out, tout, 0, n);
            }
            for (int i = 0; i < n; i++) add_hist(str(loc[i]), str(tin[i]), str(tout[i]));
            dsh_lib.DshFreeTSUBST_INFO(ref info);
            return 0;
        }

        public int set()
        {
            if (string.IsNullOrEmpty(substid)) return -1;
            TSUBST_INFO info = new TSUBST_INFO();
            dsh_lib.DshInitSubstInfo(ref info, substid, acquired_id, lot_id, location, source,
                destination, batch_location, pos_in_batch, id_status, material_status, proc_state,
                state, loc_state, usage, type);
            for (int i = 0; i < hist_count; i++)
                dsh_lib.DshPutSubstLocHist(ref info, hist_list[i].location, hist_list[i].time_in, hist_list[i].time_out);
            int ret = prilavel_api.GemSetSubstInfo(eqid, ref info);
            dsh_lib.DshFreeTSUBST_INFO(ref info);
            return ret;
        }

        public int delete(string substid)
        {
            return prilavel_api.GemDelSubstInfo(eqid, substid);
        }
    }
}
