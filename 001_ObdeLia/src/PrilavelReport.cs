/*
 * Caches a report definition: its name and its list of variable ids and names. These are loaded
 * from the API by init_info when a report id is given. get_content reads each listed variable's
 * current value into a PrilavelRpContent, expanding list-format values recursively through
 * setup_v_L_list. set_rp_link sends a new variable link for this report id. Construction and
 * disposal log trace code 0x41.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> Report management class. </SUMMARY>
	public class DshReport : IDisposable
	{
		public int		eqid = 0;
		public uint		rpid = 0;
		public string	name;
		public int		v_count;
		public uint[]	vid_list;
		public string[]	vname_list;
		public bool		valid = false;

		private bool disposed = false;
		public DshReport() { new_up(); }
		/// <summary>
		/// Loads the definition immediately; if that fails, valid stays false and get_content will
		/// retry.
		/// </summary>
		public DshReport(uint rpid) { init_info(rpid); new_up(); }
		public DshReport(int eqid, uint rpid) { this.eqid = eqid; init_info(rpid); new_up(); }
		~DshReport() { Dispose(); PrilavelDebug.OutLogN(0x41,-1); }
		public void Dispose() {
			if(!disposed) {
				clear();
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x41,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x41,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x41); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x41,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Empties the cached definition but does not reset valid or rpid.
		/// </summary>
		public void	clear() { name = ""; Array.Resize(ref vid_list,0); Array.Resize(ref vname_list,0); v_count = 0; }

		/// <summary>
		/// The native vid array is copied as int and cast to uint. The vname array holds one string
		/// pointer per variable. valid records whether this load succeeded, and the API's code is
		/// returned.
		/// </summary>
		private int	init_info(uint rpid) {
			this.rpid = rpid;
			byte[]	title = new byte[81];
			int r;
			TRP_INFO info = new TRP_INFO();
			r = prilavel_api.GemGetRpInfo(eqid,this.rpid,ref info);
			if(r >= 0) {
				name = Marshal.PtrToStringAnsi(info.name);
				v_count = info.v_count;
				if(v_count > 0) {
					vid_list = new uint[v_count];
					vname_list = new string[v_count];
					int[]		t1 = new int[v_count];
					Marshal.Copy(info.vid,t1,0,v_count);
					IntPtr[]	t2 = new IntPtr[v_count];
					Marshal.Copy(info.vname,t2,0,v_count);
					for(int i = 0;i < v_count;i++) {
						vid_list[i] = (uint)t1[i];
						vname_list[i] = Marshal.PtrToStringAnsi(t2[i]);
					}
				}
				dsh_lib.DshFreeTRP_INFO(ref info);
				valid = true;
			}
			else valid = false;
			return r;
		}
		public int set_rpid(uint rpid) { return init_info(rpid); }
		/// <summary>
		/// Loads the definition first if it is not valid. Each DshV is disposed once its value has
		/// been added. A failure in a nested list returns -1 with rinfo partly filled.
		/// </summary>
		public int get_content(ref PrilavelRpContent rinfo) {
			if(rinfo == null) return -1;
			if(!valid) { if(init_info(rpid) < 0) return -1; }
			rinfo.free();
			rinfo.eqid = eqid;
			rinfo.vid_list = new uint[v_count];
			rinfo.vid_count = v_count;
			for(int i = 0;i < v_count;i++) {
				DshV	vinfo = new DshV(eqid,vid_list[i]);
				rinfo.vid_list[i] = vinfo.id;
				int r2idx = rinfo.add_v_value(vinfo.format,vinfo.size,vinfo.value);
				if(vinfo.format == DshLib.PRILAVEL_FMT_LIST) {
					if(vinfo.size > 0) {
						int rv = setup_v_L_list(eqid,ref vinfo,ref rinfo.v_list[r2idx]);
						vinfo.Dispose();
						if(rv < 0) {
							return -1;
						}
					}
					else { vinfo.Dispose(); }
				}
				else { vinfo.Dispose(); }
			}
			return 0;
		}
		/// <summary>
		/// The element count is read from the first int at vinfo.nominal. For example, a value of 3
		/// resizes the list to 3 entries and reads list_vid_list[0..2]. Nested list values recurse,
		/// and the loop stops at the first negative result.
		/// </summary>
		public static int setup_v_L_list(int eqid, ref DshV vinfo, ref PrilavelV_Value v) {
			int ret = 0;
			int[] t = new int[2];
			Marshal.Copy(vinfo.nominal,t,0,1);
			int count2 = t[0];
			v.resize_v_L_list(count2);
			for(int i = 0;i < count2;i++) {
				DshV	vinfo2 = new DshV(eqid,vinfo.list_vid_list[i]);
				v.v_L_list.list[i] = new PrilavelV_Value(vinfo2.id,vinfo2.format,vinfo2.size,vinfo2.value);
				if(vinfo2.format == DshLib.PRILAVEL_FMT_LIST) {
					if(vinfo2.size > 0) {
						ret = setup_v_L_list(eqid,ref vinfo2,ref v.v_L_list.list[i]);
						vinfo2.Dispose();
						if(ret < 0) break;
					}
				}
			}
			return ret;
		}

		public int get_id_count(int eqid) { this.eqid = eqid; return get_id_count(); }
		/// <summary>
		/// A negative API result is reported as 0 reports.
		/// </summary>
		public int get_id_count() {
			int rn = prilavel_api.GemGetRpCount(eqid);
			if(rn < 0) rn = 0;
			return rn;
		}
		public int get_id_list(uint[] id_list,string[] name_list,int list_size) {
			IntPtr	lptr = IntPtr.Zero;
			int rc = prilavel_api.GemGetRpList(eqid,ref lptr);
			if(rc == 0) {
				rc = PrilavelIdList.StoreBIN_DLIST(lptr,id_list,name_list,list_size);
			}
			return rc;
		}
		/// <summary>
		/// Builds a list holding exactly one TRP_DEFINE. vid_list takes 4 bytes per id, so 3 ids
		/// use 12 bytes. alist holds the struct, and aarry holds one pointer to it. All three
		/// buffers are freed after GemSetRpVLink returns.
		/// </summary>
		public int set_rp_link(int v_count, int[] v_list) {
			int ret;
			TRP_DEFINE	dbuf = new TRP_DEFINE();
			dbuf.rpid = rpid;
			dbuf.count = v_count;
			if(v_count > 0) {
				dbuf.vid_list = Marshal.AllocCoTaskMem(4 * v_count);
				Marshal.Copy(v_list,0,dbuf.vid_list,v_count);
			}
			TRP_LIST	list = new TRP_LIST();
			list.count = 1;
			IntPtr		alist = Marshal.AllocCoTaskMem(Marshal.SizeOf(dbuf));
			IntPtr		aarry = Marshal.AllocCoTaskMem(Marshal.SizeOf(alist));
			list.rp_list = aarry;
			Marshal.StructureToPtr(dbuf,alist,false);
			Marshal.WriteIntPtr(aarry, 0, alist);
			ret = prilavel_api.GemSetRpVLink(eqid,ref list);
			if(dbuf.vid_list != System.IntPtr.Zero) {
				Marshal.FreeCoTaskMem(dbuf.vid_list);
			}
			Marshal.FreeCoTaskMem(aarry);
			Marshal.FreeCoTaskMem(alist);
			return ret;
		}
	} // public class PrilavelReport
} // namespace ObdeLia
