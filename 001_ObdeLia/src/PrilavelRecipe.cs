/*
 * Holds one recipe: its id, name, body and a list of attribute parameters, tied to an equipment
 * id. The recipe can be filled from the native API with get, from an S15F13 message with decode,
 * or by hand with set_id, set_rcpbody and add_attr. It is written back with set, which builds a
 * native TRCP_INFO through prepare_set and frees it afterwards. valid is true only after a
 * successful alloc_id or get. Construction and disposal log trace code 0x3D.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> Recipe management class. </SUMMARY>
	public class DshRecipe : IDisposable
	{
		public int		eqid = 0;
		public string	rcpid = "";
		/// <summary>
		/// Set by alloc_id and get_info; reset by init.
		/// </summary>
		public bool		valid = false;
		public int		state = 0;
		public string	name = "";

		public int		attr_count = 0;
		public DshObjPara[]	attr_list;

		public string	rcpbody = "";
		/// <summary>
		/// Filled by decode from the S15F13 message; decode resets it to 0 first.
		/// </summary>
		public int		updt_flag = 0;

		private bool			disposed = false;

		public DshRecipe() { new_up(); }
		public DshRecipe(string rcpid) { this.rcpid = rcpid; new_up(); }
		public DshRecipe(int eqid) { this.eqid = eqid; new_up(); }
		public DshRecipe(int eqid, string rcpid) { this.eqid = eqid; this.rcpid = rcpid; new_up(); }
		~DshRecipe() { Dispose(); PrilavelDebug.OutLogN(0x3D,-1); }
		public void	Dispose() {
			if(!disposed) {
				for(int i = 0;i < attr_count;i++) {
					attr_list[i].Dispose();
				}
				attr_count = 0;
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x3D,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x3D,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x3D); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x3D,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Unlike clear in other classes, this also blanks rcpid, name and rcpbody, so any call
		/// that reaches free loses the recipe identity.
		/// </summary>
		private void free() {
			for(int i = 0;i < attr_count;i++) {
				attr_list[i].free();
			}
			attr_count = 0;
			Array.Resize(ref attr_list,0);
			rcpbody = rcpid = name = "";
		}

		public void clear() { free(); }

		/// <summary>
		/// init is shared by set_id, alloc_id and get_info, so each of them starts from an empty,
		/// invalid recipe.
		/// </summary>
		private void init() { free(); valid = false; }
		public void set_id(string rcpid) { init(); this.rcpid = rcpid; }
		public int alloc_id() { return alloc_id(this.rcpid); }
		/// <summary>
		/// Clears the object and then asks the API to allocate the id. Only on a non-negative
		/// result do rcpid and name take the new id and valid become true. The API's return code is
		/// passed back unchanged.
		/// </summary>
		public int alloc_id(string rcpid) {
			int rc = 0; init();
			int r;
			r = prilavel_api.GemAllocRcpInfo(eqid,rcpid,ref rc);
			if(r >= 0) {
				this.rcpid = this.name = rcpid;
				valid = true;
			}
			return r;
		}
		/// <summary>
		/// Returns -1 without calling the API when rcpid is null or empty, or when prepare_set
		/// fails.
		/// </summary>
		public int set() {
			if(rcpid == null || rcpid == "") return -1;
			int r = 0;
			TRCP_INFO info = new TRCP_INFO();
			if(prepare_set(ref info) < 0) return -1;
			r = prilavel_api.GemSetRcpInfo(eqid,ref info);
			dsh_lib.DshFreeTRCP_INFO(ref info);
			return r;
		}
		/// <summary>
		/// Puts each attribute into info in list order and stops at the first failure, returning
		/// -7. With no attributes it returns 0.
		/// </summary>
		public int prepare_set(ref TRCP_INFO info) {
			int r = 0;
			dsh_lib.DshInitRcpInfo(ref info,rcpid,rcpbody,attr_count);
			for(int i = 0;i < attr_count;i++) {
				r = dsh_lib.DshPutRcpPara(ref info,attr_list[i].name,attr_list[i].format,attr_list[i].size,attr_list[i].value);
				if(r < 0) { r = -7; break; }
			}
			return r;
		}
		public void set_rcpbody(string body) { rcpbody = body; }
		public void add_attr(string name, int format, int size, IntPtr value) {
			Array.Resize(ref attr_list,attr_count + 1);
			attr_list[attr_count++] = new DshObjPara(name,format,size,value);
		}
		public void add_attr(string name, string value) {
			if(value == null) value = "";
			IntPtr tmp = Marshal.StringToCoTaskMemAnsi(value);
			add_attr(name,DshLib.PRILAVEL_FMT_TEXT,DshLib.GetStrByteLength(value),tmp);
			Marshal.FreeCoTaskMem(tmp);
		}
		public int get() { return get_info(rcpid); }
		public int get(string rcpid) { return get_info(rcpid); }
		/// <summary>
		/// init sets attr_count to 0, so the add_attr calls below grow attr_list from length 1 up
		/// to c. This replaces the array allocated just before them. If the API call fails, the id
		/// and name still hold the requested rcpid but valid is false.
		/// </summary>
		private int get_info(string rcpid) {
			init();
			this.rcpid = rcpid;
			name = rcpid;
			TRCP_INFO info = new TRCP_INFO();
			int r;
			r = prilavel_api.GemGetRcpInfo(eqid,rcpid,ref info);
			if(r >= 0) {
				state	= info.state;
				name	= Marshal.PtrToStringAnsi(info.name);
				rcpbody	= Marshal.PtrToStringAnsi(info.rcpbody);
				int c	= info.para_count;
				if(c > 0) {
					attr_list = new DshObjPara[c];
					IntPtr[]	plist = new IntPtr[c];
					Marshal.Copy(info.para_list,plist,0,c);
					for(int i = 0;i < c;i++) {
						TRCP_PARA para	= (TRCP_PARA)Marshal.PtrToStructure(plist[i],typeof(TRCP_PARA));
						add_attr(Marshal.PtrToStringAnsi(para.rcpparnm),para.par_fmt,para.par_size,para.rcpparval);
					}
				}
				dsh_lib.DshFreeTRCP_INFO(ref info);
				valid = true;
			}
			else valid = false;
			return r;
		}
		/// <summary>
		/// name, format, size and a copy of the value come back to the caller.
		/// </summary>
		public int get_attr(int index, ref string name, ref int format, ref int size, ref IntPtr value) {
			if(index >= attr_count) return -1;
			name    = attr_list[index].name;
			format  = attr_list[index].format;
			size    = attr_list[index].size;
			value   = DshLib.PtrToFormatData(attr_list[index].value,format,size);
			return 0;
		}
		public int delete() { return delete(rcpid); }
		public int delete(string rcpid) {
			return prilavel_api.GemDelRcpInfo(eqid,rcpid);
		}
		/// <summary>
		/// The lists are filled only when GemGetRcpList returns exactly 0; otherwise its code is
		/// returned as is.
		/// </summary>
		public int get_id_list(string[] id_list, string[] name_list, int list_size) {
			IntPtr	lptr = IntPtr.Zero;
			int rc = prilavel_api.GemGetRcpList(eqid,ref lptr);
			if(rc == 0) {
				rc = PrilavelIdList.StoreText_DLIST(lptr,id_list,name_list,list_size);
			}
			return rc;
		}
		/// <summary>
		/// dst.free runs first, so dst ends up with exactly this recipe's attributes. valid and
		/// updt_flag are not copied.
		/// </summary>
		public void copy(ref DshRecipe dst) {
			dst.free();
			dst.eqid = eqid;
			dst.rcpid = rcpid;
			dst.state = state;
			dst.name = name;
			dst.rcpbody = rcpbody;
			for(int i = 0;i < attr_count;i++) {
				dst.add_attr(attr_list[i].name,attr_list[i].format,attr_list[i].size,attr_list[i].value);
			}
		}

		public int get_id_count(int eqid) { this.eqid = eqid; return get_id_count(); }
		/// <summary>
		/// A negative API result is reported as 0 recipes.
		/// </summary>
		public int get_id_count() {
			int rn = prilavel_api.GemGetRcpCount(eqid);
			if(rn < 0) rn = 0;
			return rn;
		}

		/// <summary>
		/// set_id calls init, which frees again and clears valid. A null rcpspec becomes an empty
		/// id.
		/// </summary>
		public int decode(ref DshMessage smsg) {
			updt_flag = 0;
			free();
			TRCP_INFO info = new TRCP_INFO();
			int r = dsh_lib.DshDecodeS15F13(ref smsg,ref info,ref updt_flag);
			if(r < 0) return -1;
			if(info.rcpspec == IntPtr.Zero) set_id(""); else set_id(Marshal.PtrToStringAnsi(info.rcpspec));
			set_rcpbody(Marshal.PtrToStringAnsi(info.rcpbody));
			int c = info.para_count;
			if(c > 0) {
				IntPtr[]	plist = new IntPtr[c];
				Marshal.Copy(info.para_list,plist,0,c);
				for(int i = 0;i < c;i++) {
					TRCP_PARA para	= (TRCP_PARA)Marshal.PtrToStructure(plist[i],typeof(TRCP_PARA));
					add_attr(Marshal.PtrToStringAnsi(para.rcpparnm),para.par_fmt,para.par_size,para.rcpparval);
				}
			}
			dsh_lib.DshFreeTRCP_INFO(ref info);
			return 0;
		}
	} // public class PrilavelRecipe
} // namespace ObdeLia
