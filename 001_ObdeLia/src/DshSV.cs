using System.Runtime.InteropServices;

namespace ObdeLia
{
    // DSHCLASS Status Variable Class (modelled on DshDV)

    public class DshSV : System.IDisposable
    {
        public int eqid = 0;
        public uint id = 0;
        public string name;
        public bool valid = false;
        public int format = 0;
        public int size = 0;
        public System.IntPtr value = System.IntPtr.Zero;
        public System.IntPtr nominal = System.IntPtr.Zero;
        public System.IntPtr max_value = System.IntPtr.Zero;
        public System.IntPtr min_value = System.IntPtr.Zero;
        public string units = "";
        public int list_vcount = 0;              // The count of L VID list
        public uint[] list_vid_list;           // The VIDs of L VID list

        private bool disposed = false;

        public DshSV() { new_up(); }
        public DshSV(uint vid) { init_info(vid); new_up(); }
        public DshSV(int eqid) { this.eqid = eqid; new_up(); }
        public DshSV(int eqid, uint vid) { this.eqid = eqid; init_info(vid); new_up(); }

        ~DshSV()
        {
            Dispose();
            PrilavelDebug.OutLogN(168, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                free();
                System.GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(168, 0);
            }
        }

        private void new_up() { PrilavelDebug.OutLogN(168, 1); }

        public static void reset_count() { PrilavelDebug.reset_trace_count(168); }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(168, ref nc, ref dc, ref fc);
        }

        private int init_info(uint vid)
        {
            int vcount;
            TV_INFO vinfo = new TV_INFO();

            list_vcount = 0;
            id = vid;

            vcount = prilavel_api.GemGetSvInfo(eqid, id, ref vinfo);
            if (vcount >= 0)
            {
                name = Marshal.PtrToStringAnsi(vinfo.name);
                format = vinfo.format;
                size = vinfo.asize;
                value = DshLib.PtrToFormatData(vinfo.val, format, size);
                nominal = DshLib.PtrToFormatData(vinfo.nominal, format, size);
                max_value = DshLib.PtrToFormatData(vinfo.max, format, size);
                min_value = DshLib.PtrToFormatData(vinfo.min, format, size);

                if (format == DshLib.FMT_LIST)
                {
                    uint[] vid_list = new uint[4096];
                    vcount = prilavel_api.GemGetSvListVid(eqid, id, vid_list, 4096);
                    if (vcount > 0)
                    {
                        list_vcount = vcount;
                        list_vid_list = new uint[vcount];
                        System.Array.Copy(vid_list, list_vid_list, vcount);
                    }
                }

                units = Marshal.PtrToStringAnsi(vinfo.units);
                dsh_lib.DshFreeTV_INFO(ref vinfo);
                valid = true;
            }
            else
            {
                valid = false;
            }
            return vcount;
        }

        public int set_id(uint vid) { free(); return init_info(vid); }

        private void free()
        {
            value = free_value(value);
            nominal = free_value(nominal);
            max_value = free_value(max_value);
            min_value = free_value(min_value);
        }

        private System.IntPtr free_value(System.IntPtr data)
        {
            if (data == System.IntPtr.Zero)
                return data;

            lock (DshLib.syncObjFree)
            {
                Marshal.FreeCoTaskMem(data);
            }
            return System.IntPtr.Zero;
        }

        /// <summary>
        /// val always ends up owned here: kept as the cached value on success, freed otherwise.
        /// </summary>
        private int set_value(System.IntPtr val, int size)
        {
            int ret;

            lock (DshLib.syncObjAcc)
            {
                if (valid)
                {
                    ret = prilavel_api.GemSetSvVal(eqid, id, val, size);
                    if (ret == 0)
                    {
                        value = free_value(value);
                        value = val;
                        this.size = size;
                    }
                }
                else
                {
                    ret = -1;
                }

                if (ret < 0 && val != System.IntPtr.Zero)
                    Marshal.FreeCoTaskMem(val);
            }
            return ret;
        }

        /// <summary>
        /// One value of the variable's format at val (as DshLib.StringToFormatData makes it); val
        /// stays the caller's, a copy is set. Zero sets an empty value.
        /// </summary>
        public int set_value(System.IntPtr val)
        {
            if (!valid) return -1;
            int vsize = 1;
            if (val == System.IntPtr.Zero) vsize = 0;
            else if (format == DshLib.FMT_STR || format == DshLib.TDATA_JIS8) vsize = Marshal.PtrToStringAnsi(val).Length;
            return set_value(DshLib.PtrToFormatData(val, format, vsize), vsize);
        }

        public int set_value(int val)
        {
            if (DshLib.num_format_check(format, 4) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(string val)
        {
            if (format != DshLib.FMT_STR && format != 17) return -1;

            if (val == null) val = "";

            value = free_value(value);
            System.IntPtr ptr = Marshal.StringToCoTaskMemAnsi(val);
            return set_value(ptr, val.Length);
        }

        public int get_id_count()
        {
            int ret = prilavel_api.GemGetSvCount(eqid);
            if (ret < 0) ret = 0;
            return ret;
        }

        public int get_id_list(uint[] id_list, string[] name_list, int list_size)
        {
            System.IntPtr list = new System.IntPtr();

            int ret = prilavel_api.GemGetSvList(eqid, ref list);
            if (ret == 0)
            {
                ret = PrilavelIdList.StoreBIN_DLIST(list, id_list, name_list, list_size);
            }
            return ret;
        }
    }
}
