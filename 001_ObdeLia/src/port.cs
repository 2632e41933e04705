/*
 * Carries a port action or a port group action with a growable list of DshObjPara parameters. The
 * list is built by hand through set_info and add_para, or from a received message by decode.
 * decode copies every field and parameter out of the native TPORT_INFO or TPORTG_INFO before
 * freeing it, and copy rebuilds the list in another instance through add_para. free releases each
 * parameter and resets count without shrinking list, while clear also shrinks list to empty.
 * count, not list.Length, gives the number of valid entries.
 */
namespace ObdeLia
{
    using System;
    using System.Runtime.InteropServices;

    public class DshPortAction : IDisposable
    {
        public int port;
        public string action;
        public int action_index;
        /// <summary>
        /// Number of valid entries in list; after free, list can be longer than count until the
        /// next add_para or clear resizes it.
        /// </summary>
        public int count;
        /// <summary>
        /// Grows by one element per add_para through Array.Resize, which copies the whole array
        /// each time.
        /// </summary>
        public DshObjPara[] list;
        public int eqid = 0;
        private bool disposed = false;

        public DshPortAction()
        {
            this.new_up();
        }

        public DshPortAction(string action, int port)
        {
            this.set_info(action, port);
            this.new_up();
        }

        public DshPortAction(int eqid)
        {
            this.eqid = eqid;
            this.new_up();
        }

        public DshPortAction(int eqid, string action, int port)
        {
            this.eqid = eqid;
            this.set_info(action, port);
            this.new_up();
        }

        /// <summary>
        /// Runs only if Dispose was never called, and then disposes every parameter still counted.
        /// </summary>
        ~DshPortAction()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x2d, -1);
        }

        /// <summary>
        /// Calls Dispose, not free, on each counted parameter; count is zeroed but list keeps its
        /// length.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                for (int i = 0; i < this.count; i++)
                {
                    this.list[i].Dispose();
                }
                this.count = 0;
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x2d, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x2d, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x2d);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x2d, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Releases any current parameters before setting port and action, so the new action starts
        /// with count 0.
        /// </summary>
        public void set_info(string action, int port)
        {
            this.free();
            this.port = port;
            this.action = action;
        }

        private void free()
        {
            for (int i = 0; i < this.count; i++)
            {
                this.list[i].free();
            }
            this.count = 0;
        }

        /// <summary>
        /// copy calls this on dst before adding the source parameters, so dst keeps none of its
        /// own.
        /// </summary>
        public void clear()
        {
            this.free();
            this.count = 0;
            Array.Resize<DshObjPara>(ref this.list, 0);
        }

        /// <summary>
        /// A null value is sent as an empty string. The string is copied to unmanaged ANSI memory
        /// with format 0x10 and its ANSI byte length, then freed right after the call. DshObjPara must
        /// therefore copy the bytes and not keep the pointer.
        /// </summary>
        public void add_para(string pname, string pval)
        {
            IntPtr zero = IntPtr.Zero;
            if (pval == null)
            {
                pval = "";
            }
            zero = Marshal.StringToCoTaskMemAnsi(pval);
            this.add_para(pname, 0x10, DshLib.GetStrByteLength(pval), zero);
            Marshal.FreeCoTaskMem(zero);
        }

        /// <summary>
        /// Appends at index count. Example: with count 2 and length 2, list grows to 3, count
        /// becomes 3 and the new entry goes in list[2]; after free with an old length of 5, the
        /// next call resizes list down to 1.
        /// </summary>
        public void add_para(string pname, int pfmt, int psize, IntPtr pval)
        {
            Array.Resize<DshObjPara>(ref this.list, this.count + 1);
            DshObjPara[] listArray1 = this.list;
            int count = this.count;
            this.count = count + 1;
            listArray1[count] = new DshObjPara(pname, pfmt, psize, pval);
        }

        public int decode(ref DshMessage smsg)
        {
            // Old parameters are released first, so they are gone even if decoding then fails.
            this.free();
            TPORT_INFO tport_infoArray = new TPORT_INFO();
            int num = dsh_lib.DshDecodeS3F25(ref smsg, ref tport_infoArray);
            if (num < 0)
            {
                // The decoder's negative code is returned unchanged.
                return num;
            }
            this.action = Marshal.PtrToStringAnsi(tport_infoArray.portaction);
            this.port = tport_infoArray.ptn;
            if (tport_infoArray.pn_count > 0)
            {
                // pn_list is a native array of pn_count pointers; they are copied into a managed
                // array and each is read as one TPORT_PARA.
                IntPtr[] destination = new IntPtr[tport_infoArray.pn_count];
                Marshal.Copy(tport_infoArray.pn_list, destination, 0, tport_infoArray.pn_count);
                for (int i = 0; i < tport_infoArray.pn_count; i++)
                {
                    TPORT_PARA tport_para = (TPORT_PARA) Marshal.PtrToStructure(destination[i], typeof(TPORT_PARA));
                    // paramval is passed as a pointer, so the DshObjPara has to take its bytes
                    // before DshFreeTPORT_INFO runs below.
                    this.add_para(Marshal.PtrToStringAnsi(tport_para.paramname), tport_para.pval_fmt, tport_para.pval_size, tport_para.paramval);
                }
            }
            dsh_lib.DshFreeTPORT_INFO(ref tport_infoArray);
            return 0;
        }

        /// <summary>
        /// Re-adds each parameter from this object's name, format, size and value, so dst gets new
        /// DshObjPara objects, not shared ones.
        /// </summary>
        public void copy(ref DshPortAction dst)
        {
            dst.clear();
            dst.eqid = this.eqid;
            dst.port = this.port;
            dst.action = this.action;
            dst.action_index = this.action_index;
            for (int i = 0; i < this.count; i++)
            {
                dst.add_para(this.list[i].name, this.list[i].format, this.list[i].size, this.list[i].value);
            }
        }
    }

    /// <summary>
    /// Same list handling as DshPortAction, keyed by group_name instead of a port number, with
    /// trace code 0x2f.
    /// </summary>
    public class DshPortGroupAction : IDisposable
    {
        public string group_name;
        public string action;
        public int action_index;
        public int count;
        public DshObjPara[] list;
        public int eqid = 0;
        private bool disposed = false;

        public DshPortGroupAction()
        {
        }

        public DshPortGroupAction(string action, string group_name)
        {
            this.set_info(action, group_name);
        }

        public DshPortGroupAction(int eqid)
        {
            this.eqid = eqid;
        }

        public DshPortGroupAction(int eqid, string action, string group_name)
        {
            this.eqid = eqid;
            this.set_info(action, group_name);
        }

        ~DshPortGroupAction()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(0x2f, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                for (int i = 0; i < this.count; i++)
                {
                    this.list[i].Dispose();
                }
                this.count = 0;
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(0x2f, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(0x2f, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(0x2f);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(0x2f, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Clears dst first, then copies the fields and re-adds every parameter as new DshObjPara
        /// objects.
        /// </summary>
        public void copy(ref DshPortGroupAction dst)
        {
            dst.clear();
            dst.eqid = this.eqid;
            dst.group_name = this.group_name;
            dst.action = this.action;
            dst.action_index = this.action_index;
            for (int i = 0; i < this.count; i++)
            {
                dst.add_para(this.list[i].name, this.list[i].format, this.list[i].size, this.list[i].value);
            }
        }

        private void free()
        {
            for (int i = 0; i < this.count; i++)
            {
                this.list[i].free();
            }
            this.count = 0;
        }

        public void clear()
        {
            this.free();
            this.count = 0;
            Array.Resize<DshObjPara>(ref this.list, 0);
        }

        public void set_info(string action, string group_name)
        {
            this.free();
            this.action = action;
            this.group_name = group_name;
        }

        /// <summary>
        /// Appends at index count after growing list by one, as in DshPortAction.add_para.
        /// </summary>
        public void add_para(string pname, int format, int size, IntPtr value)
        {
            Array.Resize<DshObjPara>(ref this.list, this.count + 1);
            DshObjPara[] listArray1 = this.list;
            int count = this.count;
            this.count = count + 1;
            listArray1[count] = new DshObjPara(pname, format, size, value);
        }

        /// <summary>
        /// Null becomes an empty string; the value then goes to co-task ANSI memory with format
        /// 0x10 and its byte length and is freed once the DshObjPara is built.
        /// </summary>
        public void add_para(string pname, string value)
        {
            IntPtr zero = IntPtr.Zero;
            if (value == null)
            {
                value = "";
            }
            zero = Marshal.StringToCoTaskMemAnsi(value);
            this.add_para(pname, 0x10, DshLib.GetStrByteLength(value), zero);
            Marshal.FreeCoTaskMem(zero);
        }

        /// <summary>
        /// Same sequence as DshPortAction.decode for the S3F23 layout: the action and group name
        /// come from portgrpaction and portgrpname, and a negative decoder code is returned
        /// unchanged.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            this.free();
            TPORTG_INFO tportg_infoArray = new TPORTG_INFO();
            int num = dsh_lib.DshDecodeS3F23(ref smsg, ref tportg_infoArray);
            if (num < 0)
            {
                return num;
            }
            this.action = Marshal.PtrToStringAnsi(tportg_infoArray.portgrpaction);
            this.group_name = Marshal.PtrToStringAnsi(tportg_infoArray.portgrpname);
            if (tportg_infoArray.pn_count > 0)
            {
                IntPtr[] destination = new IntPtr[tportg_infoArray.pn_count];
                Marshal.Copy(tportg_infoArray.pn_list, destination, 0, tportg_infoArray.pn_count);
                for (int i = 0; i < tportg_infoArray.pn_count; i++)
                {
                    TPORTG_PARA tportg_para = (TPORTG_PARA) Marshal.PtrToStructure(destination[i], typeof(TPORTG_PARA));
                    this.add_para(Marshal.PtrToStringAnsi(tportg_para.paramname), tportg_para.pval_fmt, tportg_para.pval_size, tportg_para.paramval);
                }
            }
            dsh_lib.DshFreeTPORTG_INFO(ref tportg_infoArray);
            return 0;
        }
    }
}
