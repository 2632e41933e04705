/*
 * Holds one remote command (S2F41 per the class summary) as a command string plus a list of named
 * parameters, with optional nested sub-parameters for each. The arrays list and sub_list are
 * parallel and indexed 0..count-1. Parameters arrive either from add_para calls or from decode,
 * which walks the native decoder's output and then frees it. Construction, disposal and
 * finalization each log trace code 0x39 so the static counters can be checked.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.ConstrainedExecution;
using System.Security.Permissions;
using Microsoft.Win32.SafeHandles;


namespace ObdeLia
{
	///	<summary> S2F41 remote command application class. </SUMMARY>
	public class PrilavelRCmd
	{
		public int		eqid = 0;
		public string	cmd;
		public int		count = 0;
		/// <summary>
		/// Slot i describes parameter i; it stays valid while i &lt; count.
		/// </summary>
		public DshObjPara[]		list;
		/// <summary>
		/// Slot i is non-null only when parameter i was added with format 0.
		/// </summary>
		public PrilavelObjSubPara[]	sub_list;

		private bool disposed = false;
		public PrilavelRCmd() { new_up(); }
		public PrilavelRCmd(string cmd) { set_cmd(cmd); new_up(); }
		public PrilavelRCmd(int eqid) { this.eqid = eqid; new_up(); }
		public PrilavelRCmd(int eqid, string cmd) { this.eqid = eqid; set_cmd(cmd); new_up(); }
		/// <summary>
		/// The finalizer calls Dispose and then logs -1. If Dispose already ran, its
		/// SuppressFinalize call stops this from running.
		/// </summary>
		~PrilavelRCmd() { Dispose(); PrilavelDebug.OutLogN(0x39,-1); }
		/// <summary>
		/// Disposes every parameter and any sub-list, then zeroes count. The disposed flag makes
		/// any later call do nothing.
		/// </summary>
		public void Dispose() {
			if(!disposed) {
				for(int i = 0;i < count;i++) {
					list[i].Dispose();
					if(sub_list[i] != null) sub_list[i].Dispose();
				}
				count = 0;
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(0x39,0);
			}
		}
		private void new_up() { PrilavelDebug.OutLogN(0x39,1); }
		static public void reset_count() { PrilavelDebug.reset_trace_count(0x39); }
		static public int get_trace_count(ref int nc,ref int dc,ref int fc) { return PrilavelDebug.get_trace_count(0x39,ref nc,ref dc,ref fc); }

		/// <summary>
		/// Frees the contents of the existing parameters before replacing the command. The count
		/// and the array slots are kept.
		/// </summary>
		public void set_cmd(string cmd) { free(); this.cmd = cmd; }

		/// <summary>
		/// Releases each parameter's contents and empties each sub-list, but does not change count
		/// or shrink the arrays.
		/// </summary>
		private void free() {
			for(int i = 0;i < count;i++) {
				list[i].free();
				if(sub_list[i] != null) sub_list[i].clear();
			}
		}

		/// <summary>
		/// After this, count is 0 and both arrays have length 0, so the next add_para fills index
		/// 0.
		/// </summary>
		public void clear() { free(); count = 0; Array.Resize(ref list,0); Array.Resize(ref sub_list,0); }

		public void add_para(string pname, int format, int size, IntPtr pval)
		{
			// Both arrays grow by exactly one per call. For example, with count 2 they resize to 3
			// and index 2 is filled.
			Array.Resize(ref list,count + 1);
			Array.Resize(ref sub_list,count + 1);
			list[count] = new DshObjPara(pname,format,size,pval);
			if(format == 0) {
				sub_list[count] = new PrilavelObjSubPara();
			}
			count++;
		}

		public void add_para(string pname, string value) {
			if(value == null) value = "";
			IntPtr tmp = Marshal.StringToCoTaskMemAnsi(value);
			add_para(pname,DshLib.PRILAVEL_FMT_TEXT,DshLib.GetStrByteLength(value),tmp);
			Marshal.FreeCoTaskMem(tmp);
		}

		/// <summary>
		/// Returns -1 when pos is at or beyond count; otherwise it returns 0 after appending to
		/// that parameter's sub-list.
		/// </summary>
		public int add_sub_para(int pos, int format, int size, IntPtr value) {
			if(pos >= count) return -1;
			sub_list[pos].add(format,size,value);
			return 0;
		}

		/// <summary>
		/// The ANSI buffer is freed as soon as the inner add_sub_para returns.
		/// </summary>
		public int add_sub_para(int pos, string value) {
			if(value == null) value = "";
			IntPtr tmp = Marshal.StringToCoTaskMemAnsi(value);
			int rc = add_sub_para(pos,DshLib.PRILAVEL_FMT_TEXT,DshLib.GetStrByteLength(value),tmp);
			Marshal.FreeCoTaskMem(tmp);
			return rc;
		}

		/// <summary>
		/// Clears first, so a failed decode leaves the object empty and returns -1. For list-format
		/// values, cpval points to an array of cpval_size pointers to nested TRCMD_PARA entries,
		/// which are added under index i.
		/// </summary>
		public int decode(ref DshMessage smsg) {
			clear();
			TRCMD_INFO	info = new TRCMD_INFO();
			if(dsh_lib.DshDecodeS2F41(ref smsg,ref info) < 0) return -1;
			cmd = Marshal.PtrToStringAnsi(info.rcmd);
			int c = info.cp_count;
			if(c > 0) {
				IntPtr[]	plist = new IntPtr[c];
				Marshal.Copy(info.list,plist,0,c);
				for(int i = 0;i < c;i++) {
					TRCMD_PARA para = (TRCMD_PARA)Marshal.PtrToStructure(plist[i],typeof(TRCMD_PARA));
					add_para(Marshal.PtrToStringAnsi(para.cpname), para.cpval_fmt, para.cpval_size,para.cpval);
					if(para.cpval_fmt == DshLib.PRILAVEL_FMT_LIST) {
						int c2 = para.cpval_size;
						if(c2 > 0) {
							IntPtr[]	plist2 = new IntPtr[c2];
							Marshal.Copy(para.cpval,plist2,0,c2);
							for(int j = 0;j < c2;j++) {
								TRCMD_PARA para2 = (TRCMD_PARA)Marshal.PtrToStructure(plist2[j],typeof(TRCMD_PARA));
								add_sub_para(i,para2.cpval_fmt, para2.cpval_size,para2.cpval);
							}
						}
					}
				}
			}
			// Frees the native structure only after every string and value has been handed to
			// add_para or add_sub_para.
			dsh_lib.DshFreeTRCMD_INFO(ref info);
			return 0;
		}

		/// <summary>
		/// Rebuilds dst from scratch: each DshObjPara is constructed from this object's name,
		/// format, size and value. A sub-list is created and copied only where the source slot is
		/// non-null.
		/// </summary>
		public void copy(ref PrilavelRCmd dst) {
			dst.clear();
			dst.eqid = eqid;
			dst.cmd = cmd;
			dst.count = count;
			if(count > 0) {
				Array.Resize(ref dst.list,count);
				Array.Resize(ref dst.sub_list,count);
				for(int i = 0;i < count;i++) {
					dst.list[i] = new DshObjPara(list[i].name,list[i].format,list[i].size,list[i].value);
					if(sub_list[i] != null) {
						dst.sub_list[i] = new PrilavelObjSubPara();
						sub_list[i].copy(ref dst.sub_list[i]);
					}
				}
			}
		}

	} // public class PrilavelRCmd
} // namespace ObdeLia
