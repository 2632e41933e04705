using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Process job: material (carriers or material ids), recipe, start method and pause events.
    /// </summary>
    public class DshPrj : IDisposable
    {
        public int eqid = 0;
        public string prjid = "";
        public int state = 0;
        public int mf = prilavel_const.MF_CARRIER;
        public int carid_count = 0;
        public string[] carid_list = new string[0];
        public int mid_count = 0;
        public string[] mid_list = new string[0];
        public int prrecipemethod = 0;
        public string rcpid = "";
        public int prprocessstart = 0;
        public int ceid_count = 0;
        public uint[] pause_ceid_list = new uint[0];
        public bool valid = false;

        // Carrier details by carid_list index (null: only the id is known) and the recipe.
        private DshCar[] car_list = new DshCar[0];
        private DshRecipe rcp;
        private bool disposed = false;

        public DshPrj() { new_up(); }
        public DshPrj(int eqid) { this.eqid = eqid; new_up(); }
        public DshPrj(int eqid, string prjid, int mf) { this.eqid = eqid; this.prjid = prjid; this.mf = mf; new_up(); }
        ~DshPrj() { Dispose(); PrilavelDebug.OutLogN(50, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(50, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(50, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(50); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(50, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Drops material, recipe and pause events; the id, mf and methods stay.
        /// </summary>
        private void clear()
        {
            foreach (DshCar c in car_list) if (c != null) c.Dispose();
            car_list = new DshCar[0];
            carid_list = new string[0];
            mid_list = new string[0];
            pause_ceid_list = new uint[0];
            carid_count = mid_count = ceid_count = 0;
            if (rcp != null) rcp.Dispose();
            rcp = null;
            rcpid = "";
        }

        public void init_set(string prjid, int mf, int prrecipemethod, string rcpid, int prprocessstart)
        {
            clear();
            this.prjid = prjid;
            this.mf = mf;
            this.prrecipemethod = prrecipemethod;
            this.rcpid = rcpid;
            this.prprocessstart = prprocessstart;
        }

        /// <summary>
        /// Reading gives "", so carid = carid + id appends carrier id.
        /// </summary>
        public string carid
        {
            get { return ""; }
            set { add_car(value, null); }
        }

        /// <summary>
        /// A copy of the carrier with its slots: it fills in the carrier that carid has just
        /// appended under the same id, else it is appended.
        /// </summary>
        public DshCar car_class
        {
            set
            {
                DshCar c = new DshCar(value.eqid);
                value.copy(ref c);
                if (carid_count > 0 && car_list[carid_count - 1] == null && carid_list[carid_count - 1] == value.carid)
                    car_list[carid_count - 1] = c;
                else add_car(value.carid, c);
            }
        }

        private void add_car(string carid, DshCar car)
        {
            Array.Resize(ref carid_list, carid_count + 1);
            Array.Resize(ref car_list, carid_count + 1);
            car_list[carid_count] = car;
            carid_list[carid_count++] = carid;
        }

        /// <summary>
        /// Reading gives "", so mid = mid + id appends material id.
        /// </summary>
        public string mid
        {
            get { return ""; }
            set
            {
                Array.Resize(ref mid_list, mid_count + 1);
                mid_list[mid_count++] = value;
            }
        }

        public void add_ceid(uint ceid)
        {
            Array.Resize(ref pause_ceid_list, ceid_count + 1);
            pause_ceid_list[ceid_count++] = ceid;
        }

        /// <summary>
        /// The recipe and its parameters are copied.
        /// </summary>
        public DshRecipe recipe_class
        {
            set
            {
                if (rcp == null) rcp = new DshRecipe();
                value.copy(ref rcp);
                rcpid = value.rcpid;
            }
        }

        public int alloc_id(string prjid)
        {
            int index = 0;
            int ret = prilavel_api.GemAllocPrjInfo(eqid, prjid, ref index);
            if (ret >= 0)
            {
                clear();
                this.prjid = prjid;
                valid = true;
            }
            return ret;
        }

        public int get_id_list(string[] id_list, string[] name_list, int list_size)
        {
            IntPtr dlist = IntPtr.Zero;
            int ret = prilavel_api.GemGetPrjList(eqid, ref dlist);
            if (ret == 0) ret = PrilavelIdList.StoreText_DLIST(dlist, id_list, name_list, list_size);
            return ret;
        }

        /// <summary>
        /// Reads the job and its state from the engine; -1 when it is not there.
        /// </summary>
        public int get(string prjid)
        {
            TPRJ_INFO info = new TPRJ_INFO();
            clear();
            this.prjid = prjid;
            valid = false;
            if (prilavel_api.GemGetPrjInfo(eqid, prjid, ref info) < 0) return -1;
            setup_info(ref info);
            dsh_lib.DshFreeTPRJ_INFO(ref info);
            prilavel_api.GemGetPrjState(eqid, prjid, ref state);
            valid = true;
            return 0;
        }

        /// <summary>
        /// Writes the job, then its state, to the engine.
        /// </summary>
        public int set()
        {
            if (string.IsNullOrEmpty(prjid)) return -1;
            TPRJ_INFO info = new TPRJ_INFO();
            if (prepare_set(ref info) < 0) return -1;
            int ret = prilavel_api.GemSetPrjInfo(eqid, ref info);
            dsh_lib.DshFreeTPRJ_INFO(ref info);
            if (ret < 0) return ret;
            return prilavel_api.GemSetPrjState(eqid, prjid, state);
        }

        public int delete(string prjid)
        {
            return prilavel_api.GemDelPrjInfo(eqid, prjid);
        }

        /// <summary>
        /// Reads an S16F11 request; 0 on success, -1 when the engine cannot decode it.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            TPRJ_INFO info = new TPRJ_INFO();
            clear();
            if (dsh_lib.DshDecodeS16F11(ref smsg, ref info) < 0) return -1;
            setup_info(ref info);
            dsh_lib.DshFreeTPRJ_INFO(ref info);
            return 0;
        }

        public void copy(ref DshPrj dst)
        {
            dst.init_set(prjid, mf, prrecipemethod, rcpid, prprocessstart);
            dst.eqid = eqid;
            dst.state = state;
            dst.valid = valid;
            for (int i = 0; i < carid_count; i++)
            {
                if (car_list[i] == null) dst.carid = carid_list[i];
                else dst.car_class = car_list[i];
            }
            for (int i = 0; i < mid_count; i++) dst.mid = mid_list[i];
            for (int i = 0; i < ceid_count; i++) dst.add_ceid(pause_ceid_list[i]);
            if (rcp != null) dst.recipe_class = rcp;
        }

        internal void setup_info(ref TPRJ_INFO info)
        {
            prjid = Marshal.PtrToStringAnsi(info.prjobid) ?? "";
            mf = info.mf;
            prrecipemethod = info.prrecipemethod;
            prprocessstart = info.prprocessstart;
            IntPtr[] ptr = new IntPtr[info.car_count];
            if (info.car_count > 0) Marshal.Copy(info.car_list, ptr, 0, info.car_count);
            foreach (IntPtr p in ptr)
            {
                TCAR_INFO c = (TCAR_INFO)Marshal.PtrToStructure(p, typeof(TCAR_INFO));
                DshCar car = new DshCar(eqid);
                car.init_set(Marshal.PtrToStringAnsi(c.carid), c.capacity, Marshal.PtrToStringAnsi(c.usage), c.map_status,
                    c.id_status, c.acc_status, Marshal.PtrToStringAnsi(c.location));
                IntPtr[] sp = new IntPtr[c.slot_count];
                if (c.slot_count > 0) Marshal.Copy(c.slot_list, sp, 0, c.slot_count);
                foreach (IntPtr q in sp)
                {
                    TSLOT_INFO s = (TSLOT_INFO)Marshal.PtrToStructure(q, typeof(TSLOT_INFO));
                    car.add(new PrilavelCarSlot(s.slotid, Marshal.PtrToStringAnsi(s.substid),
                        Marshal.PtrToStringAnsi(s.mid), Marshal.PtrToStringAnsi(s.substloc)));
                }
                add_car(car.carid, car);
            }
            ptr = new IntPtr[info.m_count];
            if (info.m_count > 0) Marshal.Copy(info.mid_list, ptr, 0, info.m_count);
            foreach (IntPtr p in ptr) mid = Marshal.PtrToStringAnsi(p);
            int[] ceid = new int[info.ceid_count];
            if (info.ceid_count > 0) Marshal.Copy(info.ceid_list, ceid, 0, info.ceid_count);
            foreach (int id in ceid) add_ceid((uint)id);
            if (info.rcp != IntPtr.Zero)
            {
                TRCP_INFO r = (TRCP_INFO)Marshal.PtrToStructure(info.rcp, typeof(TRCP_INFO));
                rcp = new DshRecipe(eqid, Marshal.PtrToStringAnsi(r.rcpspec) ?? "");
                rcpid = rcp.rcpid;
                rcp.set_rcpbody(Marshal.PtrToStringAnsi(r.rcpbody));
                ptr = new IntPtr[r.para_count];
                if (r.para_count > 0) Marshal.Copy(r.para_list, ptr, 0, r.para_count);
                foreach (IntPtr p in ptr)
                {
                    TRCP_PARA para = (TRCP_PARA)Marshal.PtrToStructure(p, typeof(TRCP_PARA));
                    rcp.add_attr(Marshal.PtrToStringAnsi(para.rcpparnm), para.par_fmt, para.par_size, para.rcpparval);
                }
            }
        }

        /// <summary>
        /// Fills info for the engine; the caller frees it with DshFreeTPRJ_INFO. Returns -1 when
        /// a carrier, material id or pause event cannot be put.
        /// </summary>
        public int prepare_set(ref TPRJ_INFO info)
        {
            dsh_lib.DshInitPrjInfo(ref info, prjid, mf, 0, mid_count, prrecipemethod, prprocessstart, ceid_count);
            TRCP_INFO r = new TRCP_INFO();
            if (rcp != null && rcp.rcpid == rcpid) rcp.prepare_set(ref r);
            else dsh_lib.DshInitRcpInfo(ref r, rcpid, "", 0);
            dsh_lib.DshPutPrjRcpInfo(ref info, ref r);
            dsh_lib.DshFreeTRCP_INFO(ref r);
            for (int i = 0; i < carid_count; i++)
            {
                DshCar car = car_list[i];
                TCAR_INFO c = new TCAR_INFO();
                if (car == null) dsh_lib.DshInitCarInfo(ref c, carid_list[i], "", 0, 0, 0, "", 0);
                else
                {
                    dsh_lib.DshInitCarInfo(ref c, carid_list[i], car.usage, car.map_status, car.id_status,
                        car.acc_status, car.location, car.slot_count);
                    for (int j = 0; j < car.slot_count; j++)
                    {
                        PrilavelCarSlot sl = car.slot_list[j];
                        TSLOT_INFO s = new TSLOT_INFO();
                        dsh_lib.DshInitCarSlotInfo(ref s, sl.id, sl.mid, sl.substid, sl.location);
                        dsh_lib.DshPutCarSlotInfo(ref c, ref s);
                        dsh_lib.DshFreeTSLOT_INFO(ref s);
                    }
                }
                int ret = dsh_lib.DshPutPrjCarInfo(ref info, ref c);
                dsh_lib.DshFreeTCAR_INFO(ref c);
                if (ret < 0) return -1;
            }
            for (int i = 0; i < mid_count; i++)
                if (dsh_lib.DshPutPrjMid(ref info, mid_list[i]) < 0) return -1;
            for (int i = 0; i < ceid_count; i++)
                if (dsh_lib.DshPutPrjPauseCeid(ref info, (int)pause_ceid_list[i]) < 0) return -1;
            return 0;
        }
    }
}
