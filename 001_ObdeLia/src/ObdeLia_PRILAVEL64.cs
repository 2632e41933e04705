using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Threading;

namespace ObdeLia
{
    public class DshEC : IDisposable
    {
        public string   name;
        private DshLimit limit;
        public int      ce_count;
        public string[] cename_list;
        public uint[]   ceid_list;
        public int      list_vcount;
        public uint[]   list_vid_list;
        public string[] list_vname_list;
        public int      eqid        = 0;
        public uint     id          = 0;
        public bool     valid       = false;
        public int      format      = 0;
        public int      size        = 0;
        public int      max_size    = 1;
        public int      min_size    = 1;
        public IntPtr   value       = IntPtr.Zero;
        public IntPtr   nominal     = IntPtr.Zero;
        public IntPtr   max_value   = IntPtr.Zero;
        public IntPtr   min_value   = IntPtr.Zero;
        public string   units       = "";
        public int      lmt_state   = 0;
        public int      c_limitid   = 0;
        public int      lmt_dir     = 0;
        private bool    disposed    = false;

        /// <summary>
        /// Constructor: Initial Variable Handle
        ///              using set_id() to set ecid
        /// </summary>
        public DshEC()
        {
            new_up();
        }

        /// <summary>
        /// Constructor: Initial Variable Handle
        ///              using specified ecid
        /// </summary>
        /// <param name="vid">Variable ID</param>
        public DshEC(uint vid)
        {
            init_info(vid);
            new_up();
        }


        /// <summary>
        /// Constructor: Initial Variable Handle
        ///              using set_id() to set ecid
        /// </summary>
        /// <param name="eqid">Equipment ID</param>
        public DshEC(int eqid)
        {
            this.eqid    = eqid;
            new_up();
        }

        /// <summary>
        /// Constructor: Initial Variable Handle
        /// </summary>
        /// <param name="eqid">Equipment ID</param>
        /// <param name="vid">Variable ID</param>
        public DshEC(int eqid, uint vid)
        {
            this.eqid    = eqid;
            init_info(vid);
            new_up();
        }
        /// <summary>
        /// Destructor
        /// </summary>
        ~DshEC()
        {
            Dispose();
            PrilavelDebug.OutLogN(23, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                free();
                GC.SuppressFinalize(this);
                disposed    = true;
                PrilavelDebug.OutLogN(23, 0);
			}
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(23, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(23);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(23, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Free() allocated memory
        /// </summary>
        public void clear()
        {
            free();
        }

        /// <summary>
        /// Loads all metadata for vid from the engine and sets valid from the result. The four
        /// value buffers are copied into memory owned by this object and are released by free().
        /// The native TV_INFO is released before returning, so its pointers must not be kept.
        /// </summary>
        private int init_info(uint vid)
        {
            list_vcount = 0;

            id      = vid;
            int ret = 0;
            TV_INFO vinfo;

            vinfo    = new TV_INFO();
            ret      = prilavel_api.GemGetEcInfo(eqid, id, ref vinfo);
            if (ret >= 0)
			{
                name    = Marshal.PtrToStringAnsi(vinfo.name);

                format       = vinfo.format;
                size         = vinfo.asize;
                max_size     = vinfo.max_asize;
                min_size     = vinfo.min_asize;

                value        = DshLib.PtrToFormatData(vinfo.val,     format, size);
                nominal      = DshLib.PtrToFormatData(vinfo.nominal, format, size);
                max_value    = DshLib.PtrToFormatData(vinfo.max,     format, size);
                min_value    = DshLib.PtrToFormatData(vinfo.min,     format, size);

				// A limit object is made only for non-list formats that have limits. List-format
				// constants instead load the VIDs they contain.
				if (format != DshLib.TDATA_LIST)
				{
					if (vinfo.limitid_count > 0)
						limit    = new DshLimit(eqid, id);
					else
						limit    = null;
				}
				else
				{
					// The engine fills at most 4096 VIDs into this scratch buffer. Only the first
					// ret entries are copied into an array of exactly that size. list_vname_list
					// is allocated but is not filled here.
					uint[] list_vid_list    = new uint[4096];
					ret                     = prilavel_api.GemGetEcListVid(eqid, id, list_vid_list, 4096);
					if (ret > 0)
					{
						list_vcount          = ret;
                        this.list_vid_list   = new uint[list_vcount];
                        this.list_vname_list = new string[ list_vcount ];
						for (int i1 = 0; i1 < ret; ++i1)
						{
							this.list_vid_list[i1]     = list_vid_list[i1];
						}
					}
				}

				ce_count     = vinfo.ce_count;
				if (ce_count > 0)
				{
                    ceid_list   = new uint[ce_count];
                    cename_list = new string[ce_count];
					int[]   i_list  = new int[ce_count];
					// Event IDs come back as native ints and are reinterpreted as uint, so a
					// negative int turns into a large ID.
					Marshal.Copy(vinfo.ceid, i_list, 0, ce_count);
					IntPtr[] p_list  = new IntPtr[ce_count];
					Marshal.Copy(vinfo.ce_name, p_list, 0, ce_count);
					for (int i1 = 0; i1 < ce_count; ++i1)
					{
						ceid_list[i1    ] = (uint)i_list[i1];
						cename_list[i1  ] = Marshal.PtrToStringAnsi(p_list[i1]);
					}
				}

				units	= Marshal.PtrToStringAnsi(vinfo.units);

                // All strings and arrays must be copied out before this call, because it frees the
                // native memory that vinfo points into.
                dsh_lib.DshFreeTV_INFO( ref vinfo );
				valid    = true;
			}
			else
				valid    = false;

			return ret;
		}

		/// <summary>
		/// Free() old id object ,then dentify new id
		/// </summary>
		/// <param name="vid">Variable ID</param>
		/// <returns>Defined result code</returns>
		public int set_id(uint vid)
		{
			free();
			return init_info(vid);
		}

		/// <summary>
		/// Free memory
		/// </summary>
		public void free()
		{
			value     = free_value(value);
			nominal    = free_value(nominal);
			max_value    = free_value(max_value);
			min_value    = free_value(min_value);
		}

		private IntPtr free_value(IntPtr data)
		{
			if (data == IntPtr.Zero)
				return data;

			Monitor.Enter(DshLib.syncObjFree);
			try
			{
				Marshal.FreeCoTaskMem(data);
			}
			finally
			{
				Monitor.Exit(DshLib.syncObjFree);
			}

			return IntPtr.Zero;
		}

        /// <summary>
        /// Takes ownership of val. On success it replaces the cached value (the old buffer is freed
        /// first). On any failure, including valid == false, val is freed here, so callers must
        /// never free or reuse it after this call.
        /// </summary>
        private int set_value(IntPtr val, int size)
		{

			Monitor.Enter(DshLib.syncObjAcc);
			int ret;
			try
			{			
				if (valid == true)
				{
					ret     = prilavel_api.GemSetEcVal(eqid, id, val, size);
					if(ret == 0)
					{
						value    = free_value(value);
						value    = val;

						this.size   = size;
					}
				}
				else
					ret     = -1;

				// Frees the incoming buffer on failure only. On success the buffer is now held in
				// "value" and is released later by free().
				if (ret < 0 && val != IntPtr.Zero)
					Marshal.FreeCoTaskMem(val);
			}
			finally
			{
				Monitor.Exit(DshLib.syncObjAcc);
			}
			return ret;
		}
		
		/// <summary>
		/// Set Value Method which actual data is unknown
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(IntPtr val)
		{
			int count   = 1;
			if (valid == false)
				return -1;

			if (val == IntPtr.Zero)
			{
				count    = 0;
			}
			else
			{
				switch (format)
				{
					case DshLib.TDATA_ASCII:
					{
						string     logStr  = Marshal.PtrToStringAnsi(val);
						count   = logStr.Length;
						break;
					}
					case DshLib.TDATA_JIS8:
					default:
						break;
				}
			}
			// A null pointer is sent as a zero-length value. For ASCII the count is the string
			// length, e.g. "ABC" gives 3. Every other format is sent as a single element.
			return set_value(DshLib.PtrToFormatData(val, format, count), count);
		}

		/// <summary>
		/// Set I1 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(sbyte val)
		{
			if (DshLib.num_format_check(format, 1) != 0)
				return -1;

			return set_value(DshLib.DataToPtr((Int16)val), 1);
		}
		
		/// <summary>
		/// Set U1 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(byte val)
		{
			if (DshLib.num_format_check(format, 1) != 0)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}
		
		/// <summary>
		/// Set Boolean Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(bool val)
		{
			if (valid == false || format != DshLib.TDATA_BOOL)
				return -1;

			byte    bdata = 0;
			if (val == true)
				bdata   = 1;

			return set_value(bdata);
		}
		
		/// <summary>
		/// Set I2 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(Int16 val)
		{
			if (DshLib.num_format_check(format, 2) != 0)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}
		
		/// <summary>
		/// Set U2 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(UInt16 val)
		{
			if (DshLib.num_format_check(format, 2) != 0)
				return -1;

			return set_value(DshLib.DataToPtr((Int32)val), 1);
		}
		
		/// <summary>
		/// Set I4 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(Int32 val)
		{
			if (DshLib.num_format_check(format, 4) != 0)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}
		
		/// <summary>
		/// Set U4 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(UInt32 val)
		{
			if (DshLib.num_format_check(format, 4) != 0)
				return -1;

			return set_value(DshLib.DataToPtr((Int64)val), 1);
		}
		
		/// <summary>
		/// Set I8 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(Int64 val)
		{
			if (DshLib.num_format_check(format, 8) != 0)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}
		
		/// <summary>
		/// Set U8 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(UInt64 val)
		{
			if (DshLib.num_format_check(format, 8) != 0)
				return -1;

			return set_value(DshLib.DataToPtr((Int64)val), 1);
		}
		
		/// <summary>
		/// Set F4 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(float val)
		{
			if (format != DshLib.TDATA_F4)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}
		
		/// <summary>
		/// Set F8 Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(double val)
		{
			if (format != DshLib.TDATA_F8)
				return -1;

			return set_value(DshLib.DataToPtr(val), 1);
		}

		/// <summary>
		/// Set ASCII Value
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int set_value(string val)
		{
			if ( format != DshLib.TDATA_ASCII && format != DshLib.TDATA_JIS8 )
				return -1;

			if (val == null)
				val = "";
			IntPtr  pval  = Marshal.StringToCoTaskMemAnsi(val);
			return set_value(pval, val.Length);
		}
		
		/// <summary>
		/// Resize Array Size
		/// </summary>
		/// <param name="new_asize">New-Size</param>
		/// <returns>Defined result code</returns>
		public int resize_array(int new_asize)
		{
			if (valid == false)
			{
				return -1;
			}
			int ret  = prilavel_api.GemResizeEcArray(eqid, id, new_asize);

			if (ret == 0)
			{
				// After a successful resize the engine's array size has changed, so the metadata
				// and values are reloaded. The result of that reload is ignored.
				init_info(id);
			}
			return ret;
		}

		/// <summary>
		/// Resize L-Format V_ID_LIST Size
		/// </summary>
		/// <param name="new_size">New-Size</param>
		/// <returns>Defined result code</returns>
		public int resize_L_VidList(int new_size)
		{
			int ret    = prilavel_api.GemResizeEcVidList(eqid, id, new_size);
			if (ret == 0)
			{
				init_info(id);
			}
			return ret;
		}
		
		/// <summary>
		/// Set L-Format V_ID_LIST Value
		/// </summary>
		/// <param name="vid_list">Value</param>
		/// <param name="size">Value-Size</param>
		/// <returns>Defined result code</returns>
        public int set_L_VidList(uint[] vid_list, int size)
		{
            return prilavel_api.GemSetEcVidListAll(eqid, id, vid_list, size);
		}
		
		/// <summary>
		/// Set L-Format V_ID_LIST Value
		/// </summary>
		/// <param name="vid_list">Value</param>
		/// <param name="size">Value-Size</param>
		/// <returns>Defined result code</returns>
        public int set_L_VidList(IntPtr vid_list, int size)
		{
			return prilavel_api.GemSetEcVidListAll(eqid, id, vid_list, size);
		}
		
		/// <summary>
		/// Set L-Format V_ID_LIST Value
		/// </summary>
		/// <param name="vid">Value</param>
		/// <param name="pos">Position</param>
		/// <returns>Defined result code</returns>
        public int set_L_VidList(uint vid, int pos)
		{
            return prilavel_api.GemSetEcVidList(eqid, id, vid, pos);
		}

		/// <summary>
		/// Refresh id object ,then dentify new id
		/// </summary>
		/// <returns>Defined result code</returns>
		public int refresh()
		{
			if (valid == true)
			{
				free();
			}
			return init_info(id);
		}

		/// <summary>
		/// Reads the current value from the engine into a fresh buffer of size * unit-size bytes.
		/// It returns the number of bytes that are valid in that buffer, or -1 on failure. The
		/// returned buffer replaces "value" only when the read succeeds.
		/// </summary>
		private int get_value(int size)
		{
			int ret;
			int dataCount   = 0;
			int fsize       = DshLib.GetFormatUnitSize(format);

			if (valid == true)
			{
				if (format != DshLib.TDATA_ASCII)
				{
					if (DshLib.num_format_check(format, fsize, true) != 0)
						return -1;
				}

				// Callers pass a size in elements. For ASCII the unit size is multiplied in, and
				// the room for the terminator comes from the max_size + 1 that callers pass.
				IntPtr val  = Marshal.AllocCoTaskMem(size * fsize);

				ret         = prilavel_api.GemGetEcVal(eqid, id, val, ref dataCount);
				if (ret == 0)
				{
					value        = free_value(value);
					value        = val;

					this.size    = dataCount;
					// For ASCII the byte count includes the terminator, e.g. 5 characters give 6.
					// For numeric formats it is unit size times count, e.g. 3 U4 items give 12.
					if (format == DshLib.TDATA_ASCII)
						ret      = dataCount + 1;
					else
						ret      = fsize * dataCount;
			
				}
				else
				{
					// On failure the new buffer is freed and the previously cached value is kept.
					Marshal.FreeCoTaskMem(val);
					ret         = -1;
				}
			}
			else
				ret    = -1;
			
			return ret;
		}

        /// <summary>
		/// Get Value Method which actual data and bytes-count is unknown
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(IntPtr val)
		{
			if (valid == false)
				return -1;
			if (val == IntPtr.Zero)
				return -1;
			if (value == IntPtr.Zero)
				return 0;

			int ssize   = size;
			// ASCII reads are sized to the longest string allowed plus its terminator, not to the
			// current length, because the current length may have changed on the engine side.
			if (format == DshLib.TDATA_ASCII)
				ssize = max_size + 1;

			int ret = get_value(ssize);
			if (ret <= 0)
				return ret;				

			DshLib.CopyMemory(val, value, (UInt32)ret);

			return ret;
		}

		/// <summary>
		/// Get Boolean
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref bool val)
		{
			val    = false;
			int ret = get_value(1);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.b_bool;
			}

			return ret;
		}

		/// <summary>
		/// Get I1
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref sbyte val)
		{
			val    = 0;
			int ret    = get_value(1);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.int_8;
			}

			return ret;
		}

		/// <summary>
		/// Get U1
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref byte val)
		{
			val    = 0;
			int ret    = get_value(1);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.uint_8;
			}

			return ret;
		}

		/// <summary>
		/// Get I2
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref Int16 val)
		{
			val    = 0;
			int ret    = get_value(2);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val    = p_data.int_16;
			}
			
			return ret;
		}

		/// <summary>
		/// Get U2
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref UInt16 val)
		{
			val    = 0;
			int ret = get_value(2);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.uint_16;
			}
			
			return ret;
		}

		/// <summary>
		/// Get I4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref Int32 val)
		{
			val    = 0;
			int ret = get_value(4);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.int_32;
			}
			return ret;
		}

		/// <summary>
		/// Get U4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref UInt32 val)
		{
			val    = 0;
			int ret = get_value(4);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.uint_32;
			}
			return ret;
		}

		/// <summary>
		/// Get I8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref Int64 val)
		{
			val    = 0;
			int ret    = get_value(8);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.int_64;
			}

			return ret;
		}

		/// <summary>
		/// Get U8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref UInt64 val)
		{
			val    = 0;
			int ret    = get_value(8);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data    = new PrilavelPtrToData();
				p_data.ptr_to_value(value, format);
				val    = p_data.uint_64;
			}
			return ret;
		}

		/// <summary>
		/// Get F4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref float val)
		{
			val    = 0.0f;
			int ret    = get_value(4);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.f_32;
			}

			return ret;
		}

		/// <summary>
		/// Get F8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref double val)
		{
			val     = 0.0;
			int ret = get_value(8);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.f_64;
			}

			return ret;
		}
		
		///<summary>
		/// Get ASCII
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int get_value(ref string val)
		{
			int ret = 0;
			if (format != DshLib.TDATA_ASCII)
            {
                return -1;
            }

			int ssize   = max_size + 1;
			ret         = get_value(ssize);
			if (ret >= 0)
			{
				PrilavelPtrToData    p_data  = new PrilavelPtrToData();
	            p_data.ptr_to_value(value, format);
				val     = p_data.s_str;
			}

			return ret;
		}

		/// <summary>
		/// Takes ownership of val and always frees it after the check, whatever the result.
		/// </summary>
		private int do_check_value(IntPtr val)
		{
			int ret = prilavel_api.GemCheckEcVal(eqid, id, val, size);
			Marshal.FreeCoTaskMem(val);
			return ret;
		}

        /// <summary>
		/// Check Value Method which actual data and bytes-count is unknown
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(IntPtr val)
		{
			// Unlike the typed overloads, the caller keeps ownership of val and it is not freed
			// here.
			if (valid == false)
				return -1;

			return prilavel_api.GemCheckEcVal(eqid, id, val, size);
		}

		/// <summary>
		/// Check I1
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(sbyte val)
		{
            if (!valid || format != DshLib.TDATA_I1)
                return -1;

			return do_check_value(DshLib.DataToPtr((Int16)val));
		}
		
		/// <summary>
		/// Check U1
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(byte val)
		{
            if (!valid || format != DshLib.TDATA_U1)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}

        /// <summary>
        /// Check Boolean
        /// </summary>
        /// <param name="val">Value</param>
        /// <returns>Defined result code</returns>
        public int check_value(bool val)
        {
            if (!valid || format != DshLib.TDATA_BOOL)
                return -1;

            byte bdata  = 0;

            if (val == true)
                bdata = 1;

            return do_check_value(DshLib.DataToPtr(bdata));
        }
        
        /// <summary>
		/// Check I2
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(Int16 val)
		{
            if (!valid || format != DshLib.TDATA_I2)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}
		
		/// <summary>
		/// Check U2
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(UInt16 val)
		{
            if (!valid || (format != DshLib.TDATA_U2 && format != DshLib.TDATA_I2))
				return -1;

			return do_check_value(DshLib.DataToPtr((Int32)val));
		}
		
		/// <summary>
		/// Check I4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(Int32 val)
		{
            if (!valid || format != DshLib.TDATA_I4)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}
		
		/// <summary>
		/// Check U4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(UInt32 val)
		{
            if (!valid || format != DshLib.TDATA_U4)
				return -1;

			return do_check_value(DshLib.DataToPtr((Int64)val));
		}
		
		/// <summary>
		/// Check I8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(Int64 val)
		{
            if (!valid || format != DshLib.TDATA_I8)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}
		
		/// <summary>
		/// Check U8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(UInt64 val)
		{
            if (!valid || format != DshLib.TDATA_U8)
				return -1;

			return do_check_value(DshLib.DataToPtr((Int64)val));
		}
		
		/// <summary>
		/// Check F4
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(float val)
		{
            if (!valid || format != DshLib.TDATA_F4)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}
		
		/// <summary>
		/// Check F8
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(double val)
		{
            if (!valid || format != DshLib.TDATA_F8)
				return -1;

			return do_check_value(DshLib.DataToPtr(val));
		}
		
		/// <summary>
		/// Check ASCII
		/// </summary>
		/// <param name="val">Value</param>
		/// <returns>Defined result code</returns>
		public int check_value(string val)
		{
			// Because && binds tighter than ||, this rejects the call when the object is invalid,
			// or when the format is neither ASCII nor JIS8.
			if (!valid || format != DshLib.TDATA_ASCII && format != DshLib.TDATA_JIS8 )
				return -1;

			if (val == null)
				val = "";

			// The checked string's own length is passed, not the cached value's size.
			int ret;
			IntPtr p_val  = Marshal.StringToCoTaskMemAnsi(val);

			ret = prilavel_api.GemCheckEcVal(eqid, id, p_val, val.Length);
			Marshal.FreeCoTaskMem(p_val);

			return ret;
		}

        /// <summary>
        /// Get Target Equipment Data ID Count
        /// </summary>
        /// <param name="eqid">Equipment ID</param>
        /// <returns>Data ID Count</returns>
        public int get_id_count(int eqid)
		{
			this.eqid  = eqid;
            return get_id_count();
		}

		/// <summary>
		/// Get Target Equipment Data ID Count
		/// </summary>
		/// <returns>Data ID Count</returns>
		public int get_id_count()
		{
            int count = prilavel_api.GemGetEcCount(eqid);
            if (count < 0)
                count     = 0;

            return count;
		}

		/// <summary>
		/// Get ID list List（two arrays）
		/// </summary>
		/// <returns>Defined result code</returns>
		public int get_id_list(uint[] id_list, string[] name_list, int list_size)
		{
			IntPtr list = IntPtr.Zero;

			int ret     = prilavel_api.GemGetEcList(eqid, ref list);
			if (ret == 0)   // Receive BIN_DLIST 
			{
				ret    = PrilavelIdList.StoreBIN_DLIST(list, id_list, name_list, list_size);
			}
			
			return ret;
		}
    }

	/// <summary>
	/// Define Common Error Response Object
	/// </summary>
	public class PrilavelObjError : IDisposable
	{
		public int      errcode;
		public string   errtext;
		private bool    disposed    = false;

		/// <summary>
		/// Constructor
		/// </summary>
		public PrilavelObjError()
		{
			new_up();
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="code">Error-Code</param>
		/// <param name="text">Error-Text</param>
		public PrilavelObjError(int code, string text)
		{
            this.set_obj_err(code, text);
            new_up();
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="code">Error-Code</param>
		/// <param name="text">Error-Text</param>
		public PrilavelObjError(int code, IntPtr text)
		{
			this.set_obj_err(code, text);
            new_up();
		}

		///<summary>
		/// Destructor
		/// </summary>
		~PrilavelObjError()
		{
			Dispose();
            PrilavelDebug.OutLogN(37, -1);
		}

		public void Dispose()
		{
            if (!disposed)
            {
                free();
                GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(37, 0);
            }
		}

        private void new_up()
        {
            PrilavelDebug.OutLogN(37, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(37);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(37, ref nc, ref dc, ref fc);
        }

		/// <summary>
		/// Free allocate memory
		/// </summary>
		public void free()
		{
			errtext  = "";
		}

		/// <summary>
		/// Copy Error Object
		/// </summary>
		/// <param name="code">Error-Code</param>
		/// <param name="text">Error-Text</param>
		public void set_obj_err(int code, string text)
		{
			errcode  = code;
			errtext  = text;
		}

		/// <summary>
		/// Copy Error Object
		/// </summary>
		/// <param name="code">Error-Code</param>
		/// <param name="text">Error-Text</param>
		public void set_obj_err(int code, IntPtr text)
		{
			errcode  = code;
			errtext  = Marshal.PtrToStringAnsi(text);
		}

		/// <summary>
		/// Copy Error Object
		/// </summary>
		/// <param name="dst">Destination Error-Object</param>
		public void copy(ref PrilavelObjError dst)
		{
			dst.set_obj_err(errcode, errtext);
		}

		/// <summary>
		/// Convert to Error Object-LIST from Error-Pointer-LIST which receive from Libary
		/// </summary>
		/// <param name="err_ptr_list">Error-Pointer-LIST</param>
		/// <param name="count">Count</param>
		/// <param name="list">Error-Object-LIST</param>
		public static void copy_err_list(IntPtr err_ptr_list, ref PrilavelObjError[] list, int count)
		{
			if (count == 0)
				return;

			Array.Resize(ref list, count);

			IntPtr[] IntPtr_list  = new IntPtr[count];
			Marshal.Copy(err_ptr_list, IntPtr_list, 0, count);

			for (int i = 0; i < count; ++i)
			{
                TERR_INFO err_info   = (TERR_INFO)Marshal.PtrToStructure(IntPtr_list[i], typeof(TERR_INFO));
			    list[i]	= new PrilavelObjError(err_info.errcode,  Marshal.PtrToStringAnsi(err_info.errtext));
			}
		}
	}

	/// <summary>
	/// Define Common CE Response Object
	/// </summary>
	public class DshCE : IDisposable
	{
		public string   name;
		public int      rp_count;
		public uint[]   rpid_list;
		public string[] rpname_list;
		public int      eqid        = 0;
		public uint     ceid        = 0;
		public bool     valid       = false;
		public bool     enabled     = true;
		private bool    disposed    = false;

        public DshCE()
        {
            new_up();
        }

		public DshCE(uint ceid)
		{
			init_info(ceid);
            new_up();
		}

		/// <summary>
		/// Constructor: Initial Variable Handle
		///              using set_id() to set ceid
		/// </summary>
		/// <param name="eqid">Equipment ID</param>
		public DshCE(int eqid)
		{
			this.eqid  = eqid;
            new_up();
		}
		
		/// <summary>
        /// コンストラクタ：設備IDに紐づいているCE一覧の初期化
		/// </summary>
		/// <param name="eqid">設備ID</param>
		/// <param name="ceid">コレクションイベントID</param>
		public DshCE(int eqid, uint ceid)
		{
			this.eqid  = eqid;
			init_info(ceid);
            new_up();
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~DshCE()
		{
			Dispose();
            PrilavelDebug.OutLogN(9, -1);
		}

		public void Dispose()
		{
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);

                disposed = true;
                PrilavelDebug.OutLogN(9, 0);
            }
		}

        private void new_up()
        {
            PrilavelDebug.OutLogN(9, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(9);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(9, ref nc, ref dc, ref fc);
        }

		/// <summary>
		/// Free() allocated memory
		/// </summary>
		public void clear()
		{
			name	= "";
			for (int i = 0; i < rp_count; ++i)
			{
				rpname_list[i]	= "";
			}
			
            Array.Resize(ref rpid_list,    0);
            Array.Resize(ref rpname_list,  0);
            rp_count    = 0;
		}

		/// <summary>
		/// Loads the name, the enabled flag and the linked reports for ceid. The native TCE_INFO is
		/// freed once its contents have been copied. valid records whether the engine knew the ID.
		/// </summary>
		private int init_info(uint ceid)
		{
			this.ceid  = ceid;
			// This buffer is not used in this method.
			byte[] ip  = new byte[ 81 ];
			int ret;

			TCE_INFO ceinfo;
            ceinfo = new TCE_INFO();
			ret    = prilavel_api.GemGetCeInfo(eqid, ceid, ref ceinfo);
			if(ret >= 0)
			{
			    name     = Marshal.PtrToStringAnsi(ceinfo.name);
				if (ceinfo.ceed == 0)
					enabled   = false;
				else
					enabled   = true;

				rp_count  = ceinfo.rp_count;
				if (rp_count > 0)
				{
					rpid_list   = new uint[rp_count];
					rpname_list = new string[rp_count];
					int[] i_list    = new int[rp_count];
					// Report IDs come back as native ints and are reinterpreted as uint.
					Marshal.Copy(ceinfo.rpid, i_list, 0, rp_count);
					IntPtr[] p_list    = new IntPtr[rp_count];
					Marshal.Copy(ceinfo.rpname, p_list, 0, rp_count);
					for (int i1 = 0; i1 < rp_count; ++i1)
					{
						rpid_list[i1]    = (uint)i_list[i1];
						rpname_list[i1]  = Marshal.PtrToStringAnsi(p_list[i1]);
					}
				}

                dsh_lib.DshFreeTCE_INFO( ref ceinfo );
				valid    = true;
			}
			else
				valid    = false;

			return ret;
		}

		public int set_ceid(uint ceid)
		{
			return init_info(ceid);
		}

        /// <summary>
        /// The local flag is updated before the engine call, so it stays changed even if the engine
        /// rejects the request.
        /// </summary>
        public int set_enabled( bool f )
        {
            enabled = f;
            int     on = 0;
            if (f)
                on  = 1;
            return prilavel_api.GemSetCeEnabled( eqid, ceid, on );
        }
        /// <summary>
        /// Get CE Contents Data
        /// </summary>
        /// <param name="cinfo">CE Content Object</param>
        /// <returns>Defined result code</returns>
        public int get_content( ref PrilavelCeContent cinfo )
        {
            if (cinfo == null)
                return -1;

            cinfo.free();

            cinfo.eqid  = eqid;
            cinfo.ceid  = ceid;

            DshMessage  msg         = new DshMessage();
            // The encode buffer is a fixed 128 KB. It is freed after decoding, so cinfo must not
            // keep pointers into it.
            int         bufferSize  = 128*1024;   // default size 128K
            IntPtr      buff        = Marshal.AllocCoTaskMem( bufferSize );

            int         ret         = dsh_lib.DshEncodeS6F11( eqid, ceid, 0, ref msg, buff, bufferSize );
            if (ret == 0 )     // Receive PRILAVEL message
            {
                ret     = cinfo.decode( ref msg );
            }
            Marshal.FreeCoTaskMem( buff );
            return ret;
        }

        /// <summary>
        /// Get Target Equipment Data ID Count
        /// </summary>
        /// <param name="eqid">Equipment ID</param>
        /// <returns>Data ID Count</returns>
        public int get_id_count( int eqid )
		{
			this.eqid  = eqid;
			return get_id_count();
		}

		/// <summary>
		/// Get Target Equipment Data ID Count
		/// </summary>
		/// <returns>Data ID Count</returns>
		public int get_id_count()
		{
			int count = prilavel_api.GemGetCeCount(eqid);
			if (count < 0)
				count     = 0;

			return count;
		}

		/// <summary>
		/// Get ID list (two arrays）
		/// </summary>
		/// <returns>Defined result code</returns>
		public int get_id_list(uint[] id_list, string[] name_list, int list_size)
		{
			IntPtr list = new IntPtr();
			int ret     = prilavel_api.GemGetCeList(eqid, ref list);
			if (ret == 0)   // Receive BIN_DLIST 
			{
				ret    = PrilavelIdList.StoreBIN_DLIST(list, id_list, name_list, list_size);
			}
			return ret;
		}


        /// <summary>
        /// Set CE Link
        /// </summary>
        /// <param name="rp_count">RPID count</param>
        /// <param name="rp_list">RPID List</param>
        /// <returns>Defined result code</returns>
        public int set_ce_link(int rp_count, uint[] rp_list)
        {
            int rp_count_alc = rp_count;
            if (rp_count_alc == 0)
                rp_count_alc  = 1;

            int[] list  = new int [rp_count_alc];
            for( int i = 0; i < rp_count; ++i)
                list [i] = (int)rp_list[i];

            return set_ce_link(rp_count, list);
        }
        /// <summary>
        /// Set CE Link
        /// </summary>
        /// <param name="rp_count">RPID count</param>
        /// <param name="rp_list">RPID List</param>
        /// <returns>Defined result code</returns>
        public int set_ce_link(int rp_count, int[] rp_list)
        {
            int ret;

            TCE_LINK    ce_info;

            ce_info         = new TCE_LINK();
            ce_info.ceid    = ceid;
            ce_info.count   = rp_count;
            if (rp_count > 0)
            {
                // Four bytes per report ID, e.g. 3 reports need 12 bytes.
                ce_info.rpid_list  = Marshal.AllocCoTaskMem( 4 * rp_count );
                Marshal.Copy( rp_list, 0, ce_info.rpid_list, rp_count );
            }

            TCE_LIST    list;

            list        = new TCE_LIST();
            list.count  = 1;
            IntPtr      pce_link_list   = Marshal.AllocCoTaskMem( Marshal.SizeOf(ce_info) );
            IntPtr      pce_list        = Marshal.AllocCoTaskMem( Marshal.SizeOf(pce_link_list) );
            list.ce_list    = pce_list;

            Marshal.StructureToPtr( ce_info, pce_link_list, false );
            Marshal.WriteIntPtr(pce_list, 0, pce_link_list);

            ret = prilavel_api.GemSetCeRpLink( eqid, ref list );

            // Free mem
            if (rp_count > 0)
            {
                Marshal.FreeCoTaskMem( ce_info.rpid_list );
            }
            Marshal.FreeCoTaskMem( pce_list );
            Marshal.FreeCoTaskMem( pce_link_list );
            
            return ret;
        }
	}

	/// <summary> 
	/// Define Common Engine Start/Stop-Process Object
	/// </summary>
    public class DshEngine : IDisposable
    {
        private const int OK    = 0;
        private const int NG    = -1;

        // common log defination
		public string comm_file;			// Comm Defination File Path(Engine Defination)
        public string common_log_path;
	    public string common_log_file;
        public int max_eqid         = 1;
        public int common_log_max_line  = 100000;
        public IntPtr log_handle    = IntPtr.Zero;
        public int wm_log_id;
        public int wm_log_id_N;
        public bool activated       = false;

        private bool disposed        = false;
        private PrilavelDebug dbg_class   = new PrilavelDebug();   // only for class init
        public static uint rsp_sent_wait_time    = 0;

        /// <summary>
        /// Constructor
        /// max_eqid = 1
        /// </summary>
        public DshEngine()
        {
            max_eqid    = 1;
            new_up();
        }

        /// <summary>
        /// Constructor
        /// </summary>
		/// <param name="comm_def">TCP Connection Defination File</param>
		public DshEngine(string comm_def)
		{
            max_eqid   = 1;
            comm_file  = comm_def;
            new_up();
		}

        /// <summary>
        /// Constructor
        /// </summary>
		/// <param name="max_eqid">Max EQ Count</param>
		/// <param name="comm_def">TCP Connection Defination File</param>
		public DshEngine(int max_eqid, string comm_def)
		{
            this.max_eqid  = max_eqid;
            comm_file  = comm_def;
            new_up();
		}

        ~DshEngine()
        {
            Dispose();
            PrilavelDebug.OutLogN(26, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed    = true;
                PrilavelDebug.OutLogN( 26, 0 );
            }
        }

        private void new_up()
        {
            PrilavelDebug.init_PrilavelDebug();
            PrilavelDebug.OutLogN( 26, 1 );
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count( 26 );
        }

        public static int get_trace_count( ref int nc, ref int dc, ref int fc )
        {
            return PrilavelDebug.get_trace_count( 26, ref nc, ref dc, ref fc );
        }

		/// <summary>
        /// Start this Service process	
		/// </summary>
        /// <returns>Defined result code</returns>
        public int start()
        {
            if (activated)
                return NG;
            
            prilavel_api.GemSetCommonLogFile(common_log_path, common_log_file, common_log_max_line);
            prilavel_api.GemSetLogHandle(log_handle, wm_log_id);

			int ret  = prilavel_api.GemSetupLibrary(max_eqid, comm_file);
			if (ret >= 0)
			{
                activated    = true;
			}
			return ret;
			
		}

		/// <summary>
        /// Stop this Service process	
		/// </summary>
        /// <returns>Defined result code</returns>
		public int stop()
		{
            if (!activated)
				return OK; 

			prilavel_api.GemTerminateLibrary();
            activated   = false;
			return OK;
		}

		/// <summary>
		/// Get Device Serial No.
		/// </summary>
		/// <returns>Device Serial No.</returns>
		public static string get_SN()
		{
			// The serial number is read into a fixed 128-byte buffer that is freed before
			// returning. The managed string is a copy.
			IntPtr p_sn    = Marshal.AllocCoTaskMem(128);
			dsh_lib.DshGetSerialNo( p_sn );
			string ret   = Marshal.PtrToStringAnsi(p_sn);
			Marshal.FreeCoTaskMem(p_sn);
		    return ret;
		}

        public const int DATA_ID_ALID = prilavel_const.X_FMT_ALID;
        public const int DATA_ID_VID = prilavel_const.X_FMT_VID;
        public const int DATA_ID_ECID = prilavel_const.X_FMT_ECID;
        public const int DATA_ID_DVVALNAMEID = prilavel_const.X_FMT_DVID;
        public const int DATA_ID_SVID = prilavel_const.X_FMT_SVID;
        public const int DATA_ID_RPTID = prilavel_const.X_FMT_RPID;
        public const int DATA_ID_CEID = prilavel_const.X_FMT_CEID;
        public const int DATA_ID_DATAID = prilavel_const.X_FMT_DATAID;
        public const int DATA_ID_SV_VALUE = 18;     // SV values; past the X_FMT_ ids
        public const int SECS2_ITEM_FORMAT_U2 = HSMS.F_U2;
        public const int SECS2_ITEM_FORMAT_U4 = HSMS.F_U4;

        public int set_data_format(int x, int format)
		{
			return prilavel_api.GemSetDataFormat(x, format);
		}

        public int get_data_format(int x)
        {
            return prilavel_api.GemGetDataFormat(x);
        }

        public static void set_rsp_sent_wait_time(UInt32 t)
		{
			rsp_sent_wait_time   = t;
		}

		public static UInt32 get_rsp_sent_wait_time()
		{
			return rsp_sent_wait_time;
		}


		/// <summary>
		/// wait rsp sent
		/// </summary>
		/// <param name="trid">EQ trid</param>
		public static int wait_rsp_sent(UInt32 trid)
		{
			if (rsp_sent_wait_time == 0)
				return 0;

            for (int i = 0; i < rsp_sent_wait_time; ++i)
            {
                if (HSMS.D_CheckTridBusy(trid) == 0)
                    return 0;

                System.Threading.Thread.Sleep(1);
            }
            PrilavelDebug.OutLog("###### rsp timeout trid = " + trid.ToString() + " ######\n");
            return 1;
		}

		private static int  s1f13_mdln_len = 0;
		public static void mdln_len_free(int f)
		{	
			s1f13_mdln_len    = f;
			prilavel_api.GemSetMdlnLenFree(f);
		}

        public static void set_engine_debug_mode(int flag)
        {
            prilavel_api.GemSetDebug(flag);
        }
        
        public static void set_common_log_mode(int log_mode, int log_life)
        {
            prilavel_api.GemSetLogMode(log_mode, log_life);
        }
    }

	/// <summary>
	/// Equipment Dynamic-Item Object
	/// </summary>
	public class DshObjPara : IDisposable
	{
		public string   name;
		public int      format;
		public int      size;
		public IntPtr   value;
		private bool    disposed    = false;

		/// <summary>
		/// Constructor
		/// </summary>
		public DshObjPara()
		{
            new_up();
        }

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="name">Name</param>
		/// <param name="format">type</param>
		/// <param name="size">value-size</param>
		/// <param name="value">value</param>
		public DshObjPara(string name, int format, int size, IntPtr value)
		{
			this.set_para(name, format, size, value);
            new_up();
		}

		/// <summary>
		/// Constructor only for ascii item
		/// </summary>
		/// <param name="name">Name</param>
		/// <param name="value">value</param>
		public DshObjPara(string name, string value)
		{
			if (value == null)
				value = "";

			this.set_para(name, value);
            new_up();
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~DshObjPara()
		{
			Dispose();
            PrilavelDebug.OutLogN(38, -1);
		}

		public void Dispose()
		{
            if (!disposed)
            {
                free();
                GC.SuppressFinalize(this);

                disposed    = true;
                PrilavelDebug.OutLogN(38, 0);
            }
		}

        private void new_up()
        {
            PrilavelDebug.OutLogN(38, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(38);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(38, ref nc, ref dc, ref fc);
        }

		/// <summary>
		/// Free all memory
		/// </summary>
		public void free()
		{
			if (value != IntPtr.Zero)
			{
				try
				{
					Marshal.FreeCoTaskMem(value);
					value	= IntPtr.Zero;
				}
				finally
				{
					value	= IntPtr.Zero;
				}
			}				
		}

		/// <summary>
		/// The value is copied into memory owned by this object. A null value leaves the existing
		/// buffer in place, along with its earlier size.
		/// </summary>
		public void set_para(string name, int format, int size, IntPtr value)
		{
			this.name   = name;
			this.format = format;
			this.size   = size;
			if (value != IntPtr.Zero)
				this.value  = DshLib.PtrToFormatData(value, format, size);
		}

		public void set_para(string name, string value)
		{
			if (value == null)
				value   = "";

			// set_para makes its own copy, so the temporary ANSI string is freed straight away.
			IntPtr pval = Marshal.StringToCoTaskMemAnsi(value);
			this.set_para(name, DshLib.TDATA_ASCII, value.Length, pval);
			Marshal.FreeCoTaskMem(pval);
		}

		/// <summary>
		/// Copy
		/// </summary>
		/// <param name="dst">Destination</param>
		public void copy(ref DshObjPara dst)
		{
			dst.set_para(this.name, this.format, this.size, this.value);
		}
	}

	/// <summary>
	/// Equipment Dynamic-Item(Tree) Object
	/// </summary>
	public class PrilavelObjSubPara : IDisposable
	{
		public int              count;
		public PrilavelDataItem[]    list;
		private bool            disposed    = false;

		/// <summary>
		/// Constructor
		/// </summary>
		public PrilavelObjSubPara()
		{
            new_up();
		}

		/// <summary>
		/// Destructor
		/// </summary>
		~PrilavelObjSubPara()
		{
			Dispose();
            PrilavelDebug.OutLogN(40, -1);
		}

		/// <summary>
		/// Disposes every item. The list array itself is kept, and only the count is reset.
		/// </summary>
		public void Dispose()
		{
            if (!disposed)
            {
                for (int i = 0; i < count; ++i)
                    list[i].Dispose();
                count = 0;

                GC.SuppressFinalize(this);

                disposed    = true;
                PrilavelDebug.OutLogN(40, 0);
            }
		}

        private void new_up()
        {
            PrilavelDebug.OutLogN(40, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(40);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(40, ref nc, ref dc, ref fc);
        }

		/// <summary>
		/// Free all memory
		/// </summary>
		private void free()
		{
			for (int i = 0; i < count; ++i)
				list[i].free();
		}

		/// <summary>
		/// Free all memory
		/// reset all info
		/// </summary>
		public void clear()
		{
			free();
			count	= 0;
            Array.Resize(ref list, 0);
        }

		/// <summary>
		/// Add item other variable type
		/// </summary>
		/// <param name="format">type</param>
		/// <param name="size">value-Size</param>
		/// <param name="value">value</param>
		public void add(int format, int size, IntPtr value)
		{
            Array.Resize(ref list, count + 1);
            list[count++] = new PrilavelDataItem(format, size, value);
		}

		/// <summary>
		/// Add item
		/// only for ascii item
		/// </summary>
		/// <param name="value">value</param>
		public void add(string value)
		{
			if (value == null)
				value   = "";

			// The item is built from this ANSI string, which is freed as soon as add() returns.
			IntPtr pval = Marshal.StringToCoTaskMemAnsi(value);            
			this.add(DshLib.TDATA_ASCII, value.Length, pval);
			Marshal.FreeCoTaskMem(pval);
		}

		public void add(PrilavelDataItem data)
		{
            Array.Resize(ref list, count + 1);

			list[count++]   = new PrilavelDataItem(data.format, data.size, data.value);
		}

		/// <summary>
		/// Copy item
		/// </summary>
		/// <param name="dst">Destination</param>
		public void copy(ref PrilavelObjSubPara dst)
		{
            dst.clear();

			for (int i = 0; i < count; ++i)
			{
				dst.add(list[i]);
			}
		}
	}
}
