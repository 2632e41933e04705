/*
 * Wraps one equipment data value, known by an equipment id and a value id, around the native
 * prilavel_api library, and declares the delegate types that native callbacks use. DshDV loads the
 * value's definition in init_info. It copies the name, format, sizes, units, linked event ids and
 * list member ids into managed fields, and keeps the current, nominal, maximum and minimum values
 * as unmanaged buffers. Setters turn a managed value into a buffer, hand it to the library and
 * keep it only when the library accepts it. Getters first read the value back from the library
 * into a new buffer, then decode it. free, set_id, refresh, Dispose and the finalizer release
 * those buffers, and creation and release are counted through PrilavelDebug under the id that
 * reset_count and get_trace_count also use.
 */
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Delegate signatures for library callbacks. Most take the equipment id, an end status, a
    /// payload passed by ref or by value, and a uint user parameter. The last two are event
    /// handlers with no end status.
    /// </summary>
    public class PrilavelCallback
    {
        public delegate int callback_send_request(int eqid, int end_status, ref DshMessage rmsg, uint upara);
        public delegate int callback_s2f15(int eqid, int end_status, ref int eac, uint upara);
        public delegate int callback_s2f41(int eqid, int end_status, ref PrilavelRCmdRsp rspinfo, uint upara);
        public delegate int callback_s2f43(int eqid, int end_status, ref DshSpoolRsp rspinfo, uint upara);
        public delegate int callback_s10f1(int eqid, int end_status, ref int ackc10, uint upara);
        public delegate int callback_s10f3(int eqid, int end_status, ref int ackc10, uint upara);
        public delegate int callback_s10f5(int eqid, int end_status, ref int ackc10, uint upara);
        public delegate int callback_s14f9(int eqid, int end_status, ref ControlJobResponse erinfo, uint upara);
        public delegate int callback_s14f11(int eqid, int end_status, ref ControlJobResponse erinfo, uint upara);
        public delegate int callback_s15f13(int eqid, int end_status, ref RecipeResponse erinfo, uint upara);
        public delegate int callback_s15f17(int eqid, int end_status, ref RecipeSectionResponse erinfo, uint upara);
        public delegate int callback_s15f3(int eqid, int end_status, ref RecipeResponse erinfo, uint upara);
        public delegate int callback_s15f5(int eqid, int end_status, ref RecipeResponse erinfo, uint upara);
        public delegate int callback_s15f7(int eqid, int end_status, ref RecipeResponse erinfo, uint upara);
        public delegate int callback_s15f9(int eqid, int end_status, ref RecipeResponse erinfo, uint upara);
        public delegate int callback_s16f11(int eqid, int end_status, ref DshS16Rsp erinfo, uint upara);
        public delegate int callback_s16f15(int eqid, int end_status, ref DshS16MultiPrjRsp erinfo, uint upara);
        public delegate int callback_s16f17(int eqid, int end_status, ref DshS16MultiPrjRsp erinfo, uint upara);
        public delegate int callback_s16f19(int eqid, int end_status, ref DshPrjStateList erinfo, uint upara);
        public delegate int callback_s16f21(int eqid, int end_status, ref int prjspace, uint upara);
        public delegate int callback_s16f27(int eqid, int end_status, ref DshS16F27Rsp erinfo, uint upara);
        public delegate int callback_s16f5(int eqid, int end_status, ref DshS16Rsp erinfo, uint upara);
        public delegate int callback_s1f11(int eqid, int end_status, ref DshSV_NameList vlist, uint upara);
        public delegate int callback_s1f15(int eqid, int end_status, ref int oflack, uint upara);
        public delegate int callback_s1f17(int eqid, int end_status, ref int onlack, uint upara);
        public delegate int callback_s1f3(int eqid, int end_status, ref PrilavelV_ValueList vlist, uint upara);
        public delegate int callback_s2f13(int eqid, int end_status, ref PrilavelV_ValueList vlist, uint upara);
        public delegate int callback_s2f23(int eqid, int end_status, ref int tiaack, uint upara);
        public delegate int callback_s2f29(int eqid, int end_status, ref DshEC_NameList name_list, uint upara);
        public delegate int callback_s2f31(int eqid, int end_status, ref int tiack, uint upara);
        public delegate int callback_s2f33(int eqid, int end_status, ref int drack, uint upara);
        public delegate int callback_s2f35(int eqid, int end_status, ref int lrack, uint upara);
        public delegate int callback_s2f37(int eqid, int end_status, ref int erack, uint upara);
        public delegate int callback_s2f45(int eqid, int end_status, ref PrilavelLimitRspList rspinfo, uint upara);
        public delegate int callback_s2f47(int eqid, int end_status, ref DshS2F48LimitRspList rspinfo, uint upara);
        public delegate int callback_s2f49(int eqid, int end_status, ref PrilavelRCmdRsp rspinfo, uint upara);
        public delegate int callback_s3f17(int eqid, int end_status, ref DshCarActionRsp rspinfo, uint upara);
        public delegate int callback_s3f23(int eqid, int end_status, ref PrilavelPortActionRsp rspinfo, uint upara);
        public delegate int callback_s3f25(int eqid, int end_status, ref PrilavelPortActionRsp rspinfo, uint upara);
        public delegate int callback_s3f27(int eqid, int end_status, ref DshPortAccessRsp rspinfo, uint upara);
        public delegate int callback_s5f1(int eqid, int end_status, uint id, uint upara);
        public delegate int callback_s5f3(int eqid, int end_status, ref int ackc5, uint upara);
        public delegate int callback_s5f5(int eqid, int end_status, ref PrilavelAlarmList rsinfo, uint upara);
        public delegate int callback_s6f11(int eqid, int end_status, uint id, uint upara);
        public delegate int callback_s6f15(int eqid, int end_status, ref PrilavelCeContent rsinfo, uint upara);
        public delegate int callback_s6f19(int eqid, int end_status, ref PrilavelRpContent rsinfo, uint upara);
        public delegate int callback_s6f23(int eqid, int end_status, ref int rsda, uint upara);
        public delegate int callback_s7f1(int eqid, int end_status, ref int ack7, uint upara);
        public delegate int callback_s7f17(int eqid, int end_status, ref int ack7, uint upara);
        public delegate int callback_s7f19(int eqid, int end_status, ref PrilavelStrList id_list, uint upara);
        public delegate int callback_s7f23(int eqid, int end_status, ref int ack7, uint upara);
        public delegate int callback_s7f25(int eqid, int end_status, ref PrilavelFPP fpp_class, uint upara);
        public delegate int callback_s7f27(int eqid, int end_status, uint upara);
        public delegate int callback_s7f29(int eqid, int end_status, ref int ppgnt, uint upara);
        public delegate int callback_s7f3(int eqid, int end_status, ref int ack7, uint upara);
        public delegate int callback_s7f5(int eqid, int end_status, ref ProcessProgram rspinfo, uint upara);
        /// <summary>
        /// Same shape as callback_send_request, except the message comes as a raw pointer and is
        /// not marshalled into a DshMessage.
        /// </summary>
        public delegate int callback_send_request_ptr(int eqid, int end_status, System.IntPtr rmsg, uint upara);
        public delegate int callback_send_response(int eqid, int end_status, ref DshMessage rmsg, uint upara);
        public delegate int callback_disable(int eqid, int end_status, uint upara);
        public delegate int callback_prilavel(int eqid, int end_status, int ack, uint upara);
        public delegate int callback_enable(int eqid, int end_status, uint upara);
        public delegate void PrilavelLimitEventHandle(int eqid, uint vid, System.IntPtr value, int direction);
        public delegate void PrilavelMsgPollEventHandler(int eqid, uint trid, ref DshMessage smsg);
    }

    // DSHCLASS Data Value Class

    public class DshDV : System.IDisposable
    {
        // Public field data

        public int eqid = 0;                           // The equipment id.
        /// <summary>
        /// Meaning depends on context: a status, equipment constant or variable id. init_info sets
        /// it, and every library call on this object uses it together with eqid.
        /// </summary>
        public uint id = 0;                            // The SVID/ECID/VID.
        public string name;                     // The data value name.
        /// <summary>
        /// Set by init_info: true when GemGetDvInfo returned a count of zero or more, false
        /// otherwise. Most setters, checkers and getters return -1 while it is false.
        /// </summary>
        public bool valid = false;                     // The data value is valid or not.
        public int format = 0;                         // The value format.
        public int size = 0;                           // The data value size.
        /// <summary>
        /// For string formats, get_value sizes its read buffer as max_size + 1 so there is room for
        /// the terminating null.
        /// </summary>
        public int max_size = 1;                       // The data value maximum size. (max length of string)
        public int min_size = 1;                       // The data value minimum size. (min length of string)
        /// <summary>
        /// Unmanaged CoTaskMem buffer owned by this object. It is replaced by every successful get
        /// or set and released by free(). Zero means nothing is cached.
        /// </summary>
        public System.IntPtr value = System.IntPtr.Zero;  // The data value.
        public System.IntPtr nominal = System.IntPtr.Zero; // The data value nominal value.
        public System.IntPtr max_value = System.IntPtr.Zero;  // The data value maximum value.
        public System.IntPtr min_value = System.IntPtr.Zero;  // The data value minimum value.
        public string units = ""; // The units string of data value.
        public int lmt_state = 0;            // The data value limit state.
        /// <summary>
        /// Assigned only for non-list formats. For a list format init_info leaves whatever was here
        /// before.
        /// </summary>
        private DshLimit limit;                 // The limit of the data value, null if none exists.
        public int ce_count = 0;                 // The count of linked CEID.
        public string[] cename_list;            // The name of each linked CEID in list.
        public uint[] ceid_list;               // The list of linked CEID.
        public int c_limitid = 0;                // The Limit ID to check with.
        public int lmt_dir = 0;                  // The direction of Limit check.
        public int list_vcount = 0;              // The count of L VID list
        public uint[] list_vid_list;           // The VIDs of L VID list
        public string[] list_vname_list;        // The name of L VID list

        /// <summary>
        /// Keeps Dispose from freeing and logging a second time.
        /// </summary>
        private bool disposed = false;

        // Constructors and Destructor

        public DshDV() { new_up(); } //'default constructor
        /// <summary>
        /// eqid is still 0 here, so the definition is looked up for equipment 0.
        /// </summary>
        public DshDV(uint vid) { init_info(vid); new_up(); }    //'constructor that with specifized id. 
        public DshDV(int eqid) { this.eqid = eqid; new_up(); }  //'constructor that with specifized equipment id. 
        public DshDV(int eqid, uint vid) { this.eqid = eqid; init_info(vid); new_up(); } //'constructor that with specifized equipment id. and id. 

        /// <summary>
        /// Runs only when Dispose was never called, since Dispose suppresses finalization. It then
        /// releases the buffers through Dispose and logs twice: once from Dispose and once with -1.
        /// </summary>
        ~DshDV()
        {
            Dispose();
            PrilavelDebug.OutLogN(22, -1);
        }

        // Implements member IDisposable.Dispose
        
        public void Dispose()
        {
            if (!disposed)
            {
                free();

                // After an explicit Dispose the finalizer will not run, so the -1 log entry is
                // written only for objects that were never disposed.
                System.GC.SuppressFinalize(this);
                disposed = true;

                PrilavelDebug.OutLogN(22, 0);
            }

        }

        /// <summary>
        /// Counts one creation; Dispose and the finalizer log the matching releases under the same
        /// id.
        /// </summary>
        private void new_up() { PrilavelDebug.OutLogN(22, 1); }

        // Reset count of create and delete
        
        public static void reset_count() { PrilavelDebug.reset_trace_count(22); }
        
        // Returns prilavel_dv module trace log count
        
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(22, ref nc, ref dc, ref fc);
        }


        /// <summary>
        /// Releases only the four value buffers. valid, id and the copied lists stay as they are,
        /// so the object can be reloaded with refresh or set_id.
        /// </summary>
        public void clear() { free(); } // Free private data.

        // Private function

        private int init_info(uint vid)
        {
            // Fetches the data value definition and stores data.

            int vcount;
            // The native call fills vinfo with pointers into memory the library owns. Those
            // pointers stay readable only until PrilavelFreeTV_INFO is called below.
            TV_INFO vinfo = new TV_INFO();

            // Reset before the lookup so that a failed or non-list load does not report the
            // previous member count.
            list_vcount = 0;

            id = vid;

            // A negative result means the id is unknown or the lookup failed. The object then
            // stays invalid and the negative code is returned.
            vcount = prilavel_api.GemGetDvInfo(eqid, id, ref vinfo);

            if (vcount >= 0)
            {

                // All strings and arrays are copied out of vinfo before it is freed. Reading any
                // vinfo pointer after PrilavelFreeTV_INFO would touch released memory.
                name = Marshal.PtrToStringAnsi(vinfo.name);
                format = vinfo.format;
                size = vinfo.asize;
                max_size = vinfo.max_asize;
                min_size = vinfo.min_asize;

                // The four results are freed later by free() with FreeCoTaskMem, so this object
                // owns them from this point on.
                value = DshLib.PtrToFormatData(vinfo.val, format, size);
                nominal = DshLib.PtrToFormatData(vinfo.nominal, format, size);
                max_value = DshLib.PtrToFormatData(vinfo.max, format, size);
                min_value = DshLib.PtrToFormatData(vinfo.min, format, size);

                // Fetching the L_vid list for list data value

                if (format != DshLib.FMT_LIST)
                {

                    // A DshLimit is built only when the definition lists at least one limit id.
                    // Otherwise limit is cleared to null.
                    if (vinfo.limitid_count > 0)
                    {
                        limit = new DshLimit(eqid, id);
                    }
                    else
                    {
                        limit = null;
                    }
                }
                // list_data
                else
                {

                    // Fixed capacity of 4096 entries, passed to the library as the largest count
                    // it may write. Only the first vcount entries are copied out below.
                    uint[] vid_list = new uint[4096];

                    // This overwrites vcount, so for a list format init_info returns the member
                    // count and not the GemGetDvInfo result.
                    vcount = prilavel_api.GemGetDvListVid(eqid, id, vid_list, 4096);
                    if (vcount > 0)
                    {
                        // The members are copied into an array of exactly vcount entries so that
                        // list_vid_list.Length equals list_vcount.
                        list_vcount = vcount;
                        list_vid_list = new uint[vcount];
                        list_vname_list = new string[vcount];

                        for (int i = 0; i < vcount; i++)
                        {
                            list_vid_list[i] = vid_list[i];
                        }
                    }
                }

                ce_count = vinfo.ce_count;
                if (ce_count > 0)
                {
                    ceid_list = new uint[ce_count];
                    cename_list = new string[ce_count];

                    // The native ceid array is read as 32-bit signed ints and cast to uint item by
                    // item. For example, a stored bit pattern of -1 becomes 4294967295.
                    int[] ptr_itmp = new int[ce_count];
                    Marshal.Copy(vinfo.ceid, ptr_itmp, 0, ce_count);
                    System.IntPtr[] ptr_sptr = new System.IntPtr[ce_count];
                    // ce_name is an array of pointers to ANSI strings. Each one is turned into a
                    // managed string while vinfo is still allocated.
                    Marshal.Copy(vinfo.ce_name, ptr_sptr, 0, ce_count);

                    for (int i = 0; i < ce_count; i++)
                    {
                        ceid_list[i] = (uint)ptr_itmp[i];
                        cename_list[i] = Marshal.PtrToStringAnsi(ptr_sptr[i]);
                    }
                }


                units = Marshal.PtrToStringAnsi(vinfo.units);

                // Every field needed from vinfo has been copied before this call; nothing below
                // reads vinfo again.
                dsh_lib.DshFreeTV_INFO(ref vinfo);

                valid = true;
            }
            else
            {
                valid = false;
            }

            return vcount;
        }



        /// <summary>
        /// Frees the old buffers first, because init_info assigns new ones without releasing the
        /// previous ones. eqid is not changed.
        /// </summary>
        public int set_id(uint vid) { free(); return init_info(vid); } // Sets up new id for data value, return the value of item number. 
        
        public void free()   // Free the memory space allocated in value, nominal, max_value and min_val.
        {
            value = free_value(value);
            nominal = free_value(nominal);
            max_value = free_value(max_value);
            min_value = free_value(min_value);
        }

        /// <summary>
        /// Returns Zero so that callers can write field = free_value(field), which frees and clears
        /// in one step. A Zero input is returned unchanged without locking.
        /// </summary>
        private System.IntPtr free_value(System.IntPtr data)
        {
            if (data == System.IntPtr.Zero)
                return data;

            // Frees happen under a shared lock object from DshLib, which also guards the other
            // frees that use it.
            lock (DshLib.syncObjFree)
            {
                Marshal.FreeCoTaskMem(data);
            }

            return System.IntPtr.Zero;
        }

        /// <summary>
        /// Takes ownership of val. On a 0 result it becomes the cached value and the old buffer is
        /// freed. On a negative result, including the invalid case, it is freed here, so callers
        /// must not use val after this call.
        /// </summary>
        private int set_value(System.IntPtr val, int size)
        {
            // Sets up a data value.
            // Set the new data value and free the old one.

            int ret;

            // The library write and the swap of the cached buffer happen together under
            // DshLib.syncObjAcc, so another thread that also takes the lock cannot see the new
            // size with the old buffer.
            lock (DshLib.syncObjAcc)
            {
                if (valid)
                {
                    ret = prilavel_api.GemSetDvVal(eqid, id, val, size);
                    if (ret == 0)
                    {
                        value = free_value(value);
                        value = val;
                        // This size is the item count, or the character count for strings, and not
                        // a byte count. check_value and get_value read it later.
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

		// Overloads of SetValue
		
		public int set_value(System.IntPtr val)
        {
            // The item count given to the library: 1 for any non-string value, the ANSI string
            // length for strings (for example "ABC" gives 3), and 0 for a null pointer.
            int vsize = 1;
            if (!valid) return -1;

            if (val == System.IntPtr.Zero)
            {
                vsize = 0;
            }
            else
            {
                if (format == DshLib.FMT_STR)
                {
                    string temp = Marshal.PtrToStringAnsi(val);
                    vsize = temp.Length;
                }
            }

            // The caller's buffer is not handed over. The buffer from PtrToFormatData is the one
            // the private overload takes ownership of.
            return set_value(DshLib.PtrToFormatData(val, format, vsize), vsize);
        }

        public int set_value(sbyte val)
        {
            if (DshLib.num_format_check(format, 1) != 0) return -1;
            // sbyte is widened to short before it is packed. The format check is made against a
            // 1-byte width.
            return set_value(DshLib.DataToPtr((short)val), 1);
        }

        public int set_value(byte val)
        {
            if (DshLib.num_format_check(format, 1) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(bool val)
        {
            if (!valid || format != DshLib.FMT_BOOL) return -1;
            byte temp = 0;
            if (val)
                temp = 1;
            // Goes through the byte overload, so that overload's numeric format check applies as
            // well as the FMT_BOOL test above.
            return set_value(temp);
        }

        public int set_value(short val)
        {
            if (DshLib.num_format_check(format, 2) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(ushort val)
        {
            if (DshLib.num_format_check(format, 2) != 0) return -1;
            // ushort and uint are widened to the next larger signed type before packing, while the
            // width checked against the format stays 2 or 4 bytes.
            return set_value(DshLib.DataToPtr((int)val), 1);
        }

        public int set_value(int val)
        {
            if (DshLib.num_format_check(format, 4) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(uint val)
        {
            if (DshLib.num_format_check(format, 4) != 0) return -1;
            return set_value(DshLib.DataToPtr((long)val), 1);
        }

        public int set_value(long val)
        {
            if (DshLib.num_format_check(format, 8) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(ulong val)
        {
            if (DshLib.num_format_check(format, 8) != 0) return -1;
            // Unchecked cast: values above long.MaxValue keep their bits, so ulong.MaxValue is
            // passed as -1.
            return set_value(DshLib.DataToPtr((long)val), 1);
        }

        public int set_value(float val)
        {
            if (format != DshLib.FMT_FLOAT) return -1;
            // The cached value is released before the library call. The private overload stores
            // the new buffer only when the call returns 0.
            value = free_value(value);
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(double val)
        {
            if (format != DshLib.FMT_DOUBLE) return -1;
            value = free_value(value);
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(string val)
        {
            // Strings are accepted for FMT_STR and for format code 17; every other format returns
            // -1 without touching the cached value.
            if (format != DshLib.FMT_STR && format != 17) return -1;

            // A null string is written as an empty string with length 0.
            if (val == null) val = "";

            value = free_value(value);

            System.IntPtr ptr = Marshal.StringToCoTaskMemAnsi(val);

            // val.Length counts UTF-16 characters and is passed as the size of the ANSI buffer.
            // The buffer itself is owned and freed by the private overload.
            return set_value(ptr, val.Length);
        }

		// Resize Array
		
		public int resize_array(int new_asize)
        {
            int ret;

            if (!valid)
            {
                return -1;
            }

            ret = prilavel_api.GemResizeDvArray(eqid, id, new_asize);
            if (ret == 0)
            {
                // On success the definition is reloaded so that size, max_size and the value
                // buffers match the new array size.
                init_info(id);
            }

            return ret;
        }
		
        public int resize_L_VidList(int new_size)
        {
            int ret;

            // Unlike resize_array there is no valid check here; the library result is returned as
            // it is.
            ret = prilavel_api.GemResizeDvVidList(eqid, id, new_size);
            if (ret == 0)
            {
                init_info(id);
            }

            return ret;
        }
		
        public int set_L_VidList(uint[] vid_list, int size)
        {
            // Both set_L_VidList overloads change only the library's copy. list_vid_list and
            // list_vcount stay stale until refresh or set_id reloads them.
            return prilavel_api.GemSetDvVidListAll(eqid, id, vid_list, size);
        }

        public int set_L_VidList(System.IntPtr vid_list, int size)
        {
            return prilavel_api.GemSetDvVidListAll(eqid, id, vid_list, size);
        }
		
		public int set_L_VidList(uint vid, int pos)
        {
            // Replaces a single member at position pos, where the overloads above replace the
            // whole list with size entries.
            return prilavel_api.GemSetDvVidList(eqid, id, vid, pos);
        }

		// Update dv info
		
		public int refresh()
        {
            // Buffers are freed only when a previous load succeeded. init_info then reloads with
            // the current eqid and id.
            if (valid)
            {
                free();
            }

            return init_info(id);
        }

		// Get values
		
        private int get_value(int size)
        {
            int vsize;
            int ret = 0;
            int unit_size = DshLib.GetFormatUnitSize(format);

            if (valid)
            {
                if (format != DshLib.FMT_STR)
                {
                    // Non-string formats must pass the numeric format check at their own unit
                    // width before any buffer is allocated.
                    if (DshLib.num_format_check(format, unit_size, true) != 0) return -1;
                }

                System.IntPtr v = Marshal.AllocCoTaskMem(size * unit_size);

                // A result of 0 means success. ret receives the item count, or the character count
                // for strings.
                vsize = prilavel_api.GemGetDvVal(eqid, id, v, ref ret);
                if (vsize == 0)
                {
                    value = free_value(value);
                    value = v;
                    this.size = ret;
                    if (format == DshLib.FMT_STR)
                    {
                        // Byte count for strings counts the terminator: a 5-character string gives
                        // 6.
                        vsize = ret + 1; // Append null.
                    }
                    else
                    {
                        // For example, with a unit size of 4 and 3 items returned, the result is
                        // 12 bytes.
                        vsize = unit_size * ret;
                    }
                }
                else
                {
                    // On failure the new buffer is released and the previous cached value is kept.
                    Marshal.FreeCoTaskMem(v);
                    vsize = -1;
                }

            }
            else
            {
                vsize = -1;
            }

            return vsize;
        }

        /// <summary>
        /// val must point to caller memory of at least the returned number of bytes. For a string
        /// that is max_size + 1, otherwise size times the unit size.
        /// </summary>
        public int get_value(System.IntPtr val)
        {
            if (!valid) return -1;
            if (val == System.IntPtr.Zero) return -1;
            // Returns 0 without asking the library when nothing is cached yet, for example after
            // free().
            if (value == System.IntPtr.Zero) return 0;

            int vsize = size;
            if (format == DshLib.FMT_STR) vsize = max_size + 1;

            int ret = get_value(vsize);
            if (ret <= 0) return ret;

            // Copies exactly the byte count that the private reader reported, including the null
            // terminator for strings.
            DshLib.CopyMemory(val, value, (uint)ret);
            return ret;
        }

        public int get_value(ref bool val)
        {
            // Every typed getter resets its out value to zero or false first, so a failed read
            // leaves a known default rather than the caller's old value.
            val = false;

            int ret = get_value(1);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                // Decodes the freshly read buffer according to the stored format; the getter then
                // picks the PrilavelPtrToData field that matches its own type.
                ptd.ptr_to_value(value, format);
                val = ptd.b_bool;
            }

            return ret;
        }

        public int get_value(ref sbyte val)
        {
            val = 0;

            int ret = get_value(1);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.int_8;
            }

            return ret;
        }

        public int get_value(ref byte val)
        {
            val = 0;

            int ret = get_value(1);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.uint_8;
            }

            return ret;
        }

        public int get_value(ref short val)
        {
            val = 0;

            int ret = get_value(2);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.int_16;
            }

            return ret;
        }

        public int get_value(ref ushort val)
        {
            val = 0;

            int ret = get_value(2);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.uint_16;
            }

            return ret;

        }

        public int get_value(ref int val)
        {
            val = 0;

            int ret = get_value(4);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.int_32;
            }

            return ret;
        }

        public int get_value(ref uint val)
        {
            val = 0;

            int ret = get_value(4);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.uint_32;
            }

            return ret;
        }

        public int get_value(ref long val)
        {
            val = 0;

            int ret = get_value(8);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.int_64;
            }

            return ret;
        }

        public int get_value(ref ulong val)
        {
            val = 0;

            int ret = get_value(8);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.uint_64;
            }

            return ret;
        }

        public int get_value(ref float val)
        {
            val = 0;

            int ret = get_value(4);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.f_32;
            }

            return ret;
        }

        public int get_value(ref double val)
        {
            val = 0;

            int ret = get_value(8);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.f_64;
            }

            return ret;
        }

        /// <summary>
        /// Only FMT_STR is accepted, not format 17. Unlike the numeric getters, val keeps its old
        /// contents when the read fails.
        /// </summary>
        public int get_value(ref string val)
        {
            int ret = 0;

            if (format != DshLib.FMT_STR) return -1;

            int vsize = max_size + 1;

            ret = get_value(vsize);
            if (ret >= 0)
            {
                PrilavelPtrToData ptd = new PrilavelPtrToData();
                ptd.ptr_to_value(value, format);
                val = ptd.s_str;
            }

            return ret;
        }

		// Check values

        private int do_check_value(System.IntPtr val)
        {
            int ret = prilavel_api.GemCheckDvVal(eqid, id, val, size);
            Marshal.FreeCoTaskMem(val);
            return ret;
        }

        /// <summary>
        /// Here the caller keeps ownership of val; the pointer is checked and not freed.
        /// </summary>
        public int check_value(System.IntPtr val)
        {
            if (!valid) return -1;

            return prilavel_api.GemCheckDvVal(eqid, id, val, size);
        }

        public int check_value(sbyte val)
        {
            if (!valid || format != DshLib.FMT_INT8) return -1;
            // Each typed check requires the exact format, and widens the same way the setters do:
            // sbyte to short, ushort to int, uint and ulong to long.
            return do_check_value(DshLib.DataToPtr((short)val));
        }

        public int check_value(byte val)
        {
            if (!valid || format != DshLib.FMT_UINT8) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        /// <summary>
        /// A bool is checked as a single byte, 1 or 0.
        /// </summary>
        public int check_value(bool val)
        {
            if (!valid || format != DshLib.FMT_BOOL) return -1;
            byte temp = 0;
            if (val) temp = 1;
            return do_check_value(DshLib.DataToPtr(temp));
        }

        public int check_value(short val)
        {
            if (!valid || format != DshLib.FMT_INT16) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(ushort val)
        {
            // A ushort is also accepted against an INT16 value. It is widened to int before
            // packing.
            if (!valid || (format != DshLib.FMT_UINT16 && format != DshLib.FMT_INT16)) return -1;
            return do_check_value(DshLib.DataToPtr((int)val));
        }

        public int check_value(int val)
        {
            if (!valid || format != DshLib.FMT_INT32) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(uint val)
        {
            if (!valid || format != DshLib.FMT_UINT32) return -1;
            return do_check_value(DshLib.DataToPtr((long)val));
        }

        public int check_value(long val)
        {
            if (!valid || format != DshLib.FMT_INT64) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(ulong val)
        {
            if (!valid || format != DshLib.FMT_UINT64) return -1;
            return do_check_value(DshLib.DataToPtr((long)val));
        }

        public int check_value(float val)
        {
            if (!valid || format != DshLib.FMT_FLOAT) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(double val)
        {
            if (!valid || format != DshLib.FMT_DOUBLE) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        /// <summary>
        /// Null is checked as an empty string. The temporary ANSI buffer is freed here.
        /// </summary>
        public int check_value(string val)
        {
            if (!valid || (format != DshLib.FMT_STR && format != 17)) return -1;
            if (val == null) val = "";

            System.IntPtr ptr = Marshal.StringToCoTaskMemAnsi(val);
            // The checked string's own length is passed, not the cached value's size.
            int ret = prilavel_api.GemCheckDvVal(eqid, id, ptr, val.Length);
            Marshal.FreeCoTaskMem(ptr);

            return ret;
        }
		
		// DVID List function
		
		public int get_id_count(int eqid)
        {
            this.eqid = eqid;
            return get_id_count();
        }

        public int get_id_count()
        {
            int ret = prilavel_api.GemGetDvCount(eqid);
            // A negative library result is reported as 0 items, so callers cannot tell an error
            // apart from an empty list.
            if (ret < 0) ret = 0;
            return ret;
        }

        public int get_id_list(uint[] id_list, string[] name_list, int list_size)
        {
            System.IntPtr list;
            list = new System.IntPtr();

            // The library fills list with a pointer to its own id list. StoreBIN_DLIST copies at
            // most list_size entries into the caller's arrays and supplies the return value.
            int ret = prilavel_api.GemGetDvList(eqid, ref list);
            if (ret == 0)
            {
                ret = PrilavelIdList.StoreBIN_DLIST(list, id_list, name_list, list_size);
            }

            return ret;
        }
    }
}
