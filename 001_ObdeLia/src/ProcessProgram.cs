/*
 * Wraps one process program record, keyed by eqid and ppid, around the prilavel_api Gem*Pp* calls
 * and the dsh_lib decoders. Reads go through get_info, which fills name, state and ppbody from a
 * native TPP_INFO and then frees it. Writes go through set, which builds a TPP_INFO with prepare
 * and frees it after GemSetPpInfo. decode and decode_S7F5 fill ppid and ppbody from received
 * messages instead of from the store. init, alloc_id and get_info all rewrite the same shared
 * fields and valid, and each construction, Dispose and finalization is logged under trace code
 * 0x30.
 */
namespace ObdeLia
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The native structures it uses are locals of each call, so Dispose only has to reset the
    /// managed fields.
    /// </summary>
    public class ProcessProgram : IDisposable
    {
        /// <summary>
        /// Passed to every prilavel_api call; init leaves it alone, so it survives set_id, alloc_id
        /// and Dispose.
        /// </summary>
        public int eqid = 0;
        public string ppid = "";
        /// <summary>
        /// True only after a successful alloc_id or get_info; init and a failed get_info clear it.
        /// </summary>
        public bool valid = false;
        /// <summary>
        /// Copied from TPP_INFO.state by a successful get_info; init does not reset it, so it keeps
        /// the last value read.
        /// </summary>
        public int state = 0;
        public string name = "";
        public string ppbody = "";
        private bool disposed = false;

        public ProcessProgram()
        {
            this.new_up();
        }

        public ProcessProgram(string ppid)
        {
            this.ppid = ppid;
            this.new_up();
        }

        public ProcessProgram(int eqid)
        {
            this.eqid = eqid;
            this.new_up();
        }

        public ProcessProgram(int eqid, string ppid)
        {
            this.eqid = eqid;
            this.ppid = ppid;
            this.new_up();
        }

        /// <summary>
        /// Runs only when Dispose was never called, because Dispose suppresses finalization; it
        /// then logs 0x30 with 0 from Dispose and with -1 here.
        /// </summary>
        ~ProcessProgram()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x30, -1);
        }

        /// <summary>
        /// The disposed flag turns repeat calls into no-ops, so the dispose log for 0x30 is written
        /// at most once per object.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                this.init();
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x30, 0);
            }
        }

        private void init()
        {
            this.ppbody = this.name = this.ppid = "";
            this.valid = false;
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x30, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x30);
        }

        /// <summary>
        /// Reads the three counters kept under code 0x30 into nc, dc and fc and returns
        /// PrilavelDebug's result.
        /// </summary>
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x30, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Unlike get, this clears name, ppbody and valid first, so a failed lookup cannot leave
        /// the previous program's body attached to the new id.
        /// </summary>
        public int set_id(string ppid)
        {
            this.init();
            return this.get_info(ppid);
        }

        public void set_ppbody(string ppbody)
        {
            this.ppbody = ppbody;
        }

        public int alloc_id()
        {
            // The argument is read before alloc_id(string) runs init, so the current ppid is still
            // passed even though init then clears the field.
            return this.alloc_id(this.ppid);
        }

        public int alloc_id(string ppid)
        {
            int index = 0;
            this.init();
            // On a negative result init has already run, so ppid, name and ppbody are empty and
            // valid is false.
            int ret = prilavel_api.GemAllocPpInfo(this.eqid, ppid, ref index);
            if (ret >= 0)
            {
                this.ppid = ppid;
                this.name = ppid;
                this.valid = true;
            }
            return ret;
        }

        public int set()
        {
            int ret = 0;
            // Both null and empty ids are rejected before any native structure is built.
            if ((this.ppid == null) || (this.ppid == ""))
            {
                return -1;
            }
            TPP_INFO info = new TPP_INFO();
            if (this.prepare(ref info) < 0)
            {
                return -1;
            }
            ret = prilavel_api.GemSetPpInfo(this.eqid, ref info);
            // The TPP_INFO filled by prepare is released right after GemSetPpInfo returns,
            // whatever the result.
            dsh_lib.DshFreeTPP_INFO(ref info);
            return ret;
        }

        /// <summary>
        /// Fills info from the current ppid and ppbody; the caller must release it with
        /// DshFreeTPP_INFO, as set does.
        /// </summary>
        public int prepare(ref TPP_INFO info)
        {
            int ret = 0;
            dsh_lib.DshInitPpInfo(ref info, this.ppid, this.ppbody);
            return ret;
        }

        /// <summary>
        /// Does not call init, so after a failed lookup ppbody and state keep their previous values
        /// while ppid and name show the new id.
        /// </summary>
        public int get(string ppid)
        {
            return this.get_info(ppid);
        }

        private int get_info(string ppid)
        {
            this.ppid = ppid;
            this.name = ppid;
            TPP_INFO info = new TPP_INFO();
            int ret = prilavel_api.GemGetPpInfo(this.eqid, ppid, ref info);
            if (ret < 0)
            {
                this.valid = false;
            }
            else
            {
                this.state = info.state;
                // The strings are copied out of the native structure before DshFreeTPP_INFO
                // releases it.
                this.name = Marshal.PtrToStringAnsi(info.name);
                this.ppbody = Marshal.PtrToStringAnsi(info.ppbody);
                dsh_lib.DshFreeTPP_INFO(ref info);
                this.valid = true;
            }
            return ret;
        }

        public int delete()
        {
            // Deletes by the current ppid but leaves this object's fields and valid unchanged.
            return this.delete(this.ppid);
        }

        public int delete(string ppid)
        {
            return prilavel_api.GemDelPpInfo(this.eqid, ppid);
        }

        /// <summary>
        /// On failure returns -1 and touches no field; on success it sets only ppid and ppbody,
        /// leaving name, state and valid as they were.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            TPP_INFO info = new TPP_INFO();
            if (dsh_lib.DshDecodeS7F3(ref smsg, ref info) < 0)
            {
                return -1;
            }
            this.ppid = Marshal.PtrToStringAnsi(info.ppid);
            this.ppbody = Marshal.PtrToStringAnsi(info.ppbody);
            dsh_lib.DshFreeTPP_INFO(ref info);
            return 0;
        }

        public int decode_S7F5(ref DshMessage smsg)
        {
            IntPtr zero = IntPtr.Zero;
            // Both fields are cleared first, so a failed decode leaves them empty; ppbody also
            // stays empty on success.
            this.ppid = "";
            this.ppbody = "";
            zero = Marshal.AllocCoTaskMem(0x100);
            // Only 0 counts as success here, and the decoder's own code is returned; the 0x100
            // capacity passed matches the allocation.
            int ret = dsh_lib.DshDecodeS7F5(ref smsg, zero, 0x100);
            if (ret == 0)
            {
                this.ppid = Marshal.PtrToStringAnsi(zero);
            }
            Marshal.FreeCoTaskMem(zero);
            return ret;
        }

        /// <summary>
        /// Copies eqid, name, ppid and ppbody only; dst keeps its own state and valid.
        /// </summary>
        public void copy(ref ProcessProgram dst)
        {
            dst.eqid = this.eqid;
            dst.name = this.name;
            dst.ppid = this.ppid;
            dst.ppbody = this.ppbody;
        }

        /// <summary>
        /// Also changes this object's eqid for all later calls.
        /// </summary>
        public int get_id_count(int eqid)
        {
            this.eqid = eqid;
            return this.get_id_count();
        }

        public int get_id_count()
        {
            // A negative result is turned into 0, so a failed query reads the same as an empty
            // list.
            int count = prilavel_api.GemGetPpCount(this.eqid);
            if (count < 0)
            {
                count = 0;
            }
            return count;
        }

        /// <summary>
        /// The caller supplies both arrays and list_size; StoreText_DLIST fills them only when
        /// GemGetPpList returns 0, otherwise that call's code is returned and the arrays are not
        /// touched.
        /// </summary>
        public int get_id_list(string[] id_list, string[] name_list, int list_size)
        {
            int ret = 0;
            IntPtr menu = new IntPtr();
            ret = prilavel_api.GemGetPpList(this.eqid, ref menu);
            if (ret == 0)
            {
                ret = PrilavelIdList.StoreText_DLIST(menu, id_list, name_list, list_size);
            }
            return ret;
        }
    }
}
