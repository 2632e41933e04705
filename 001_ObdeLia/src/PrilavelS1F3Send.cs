/*
 * Builds and sends an S1F3 request for a list of status variable ids, either asynchronously with a
 * completion callback or synchronously, and turns the native reply into a PrilavelV_ValueList. Ids
 * are collected with add_vid into vid_list, with count as its length; when count is 0 at send
 * time, every id known to DshSV for eqid is loaded and kept in the object. The asynchronous path
 * packs the user callback, its parameter, the target list, an id snapshot and a reply buffer into
 * a TS1F3_attr_save and hands a handle to it to the native call; callback_S1F3 unpacks that state,
 * converts the reply and frees both. Conversion goes through setup_val_list, which expands
 * list-format values recursively with setup_nest_value using the definitions in DshV.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
/// <summary>
/// S1F3 Selected Equipment Status Request
/// </summary>
public class PrilavelS1F3Send : IDisposable
{
	/// <summary>SVIDの数</summary>
	public int count;
	/// <summary>SVIDリスト</summary>
	public uint[] vid_list;
	/// <summary>機器ID(1～64)</summary>
	public int eqid = 0;
	/// <summary>
	/// Set on the first Dispose, so later calls, including the one from the finalizer, do nothing.
	/// </summary>
	private bool disposed = false;

//-------------------------------------publicメソッド(本体)-------------------------------------
	//--------------------publicメソッド(コンストラクタ・デストラクタ)-------------------
	/// <summary>
	/// constructor 名 : PrilavelS1F3Send
	/// </summary>
	public PrilavelS1F3Send()
	{
		new_up();
	}

	/// <summary>
	/// constructor 名 : PrilavelS1F3Send(int eqid)
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	public PrilavelS1F3Send(int eqid)
	{
		this.eqid = eqid;
		new_up();
	}

	/// <summary>
	/// destructor 名 : ~PrilavelS1F3Send
	/// </summary>
	~PrilavelS1F3Send()
	{
		Dispose();

		// Logged after Dispose, so a finalized object writes its 0 entry and then this -1 entry.
		PrilavelDebug.OutLogN(110, -1);
	}

	/// <summary>
	/// public関数 名 : Dispose
	/// </summary>
	public void Dispose()
	{
		if(!disposed)
		{
			// Dispose only empties the id list; clear leaves vid_list as an empty array and count
			// at 0.
			clear();
			// Once the object is disposed explicitly, the finalizer is not run.
			GC.SuppressFinalize(this);
			disposed = true;

			PrilavelDebug.OutLogN(110, 0);
		}
	}

	/// <summary>
	/// private関数 名 : new_up
	/// </summary>
	private void new_up()
	{
		PrilavelDebug.OutLogN(110, 1);
	}

	//--------------------public関数-------------------
	//--------------------public static メソッド-------------------
	/// <summary>
	/// public関数 名 : reset_count
	/// </summary>
	public static void reset_count()
	{
		PrilavelDebug.reset_trace_count(110);
	}

	/// <summary>
	/// static public関数 名 : get_trace_count
	/// </summary>
	/// <param name="nc">バイト数を格納する領域へのアドレス</param>
	/// <param name="dc">コール数を格納する領域へのアドレス</param>
	/// <param name="fc">コール数を格納する領域へのアドレス</param>
	/// <returns>0</returns>
	/// <remarks>
	/// クラスの呼出し回数とバイト数を取得する
	/// </remarks>
	public static int get_trace_count(ref int nc, ref int dc, ref int fc)
	{
		// Returns whatever PrilavelDebug reports for this class's number, with the three counters
		// written through the ref arguments.
		return PrilavelDebug.get_trace_count(110, ref nc, ref dc, ref fc);
	}

	//--------------------public メンバ関数-------------------
	/// <summary>
	/// メンバ関数 名 : clear
	/// </summary>
	public void clear()
	{
		count = 0;
		// Array.Resize on a null array creates an empty one, so vid_list is never null after
		// clear.
		Array.Resize(ref vid_list, 0);
	}

	/// <summary>
	/// メンバ関数 名 : add_vid
	/// </summary>
	/// <param name="vid">SVID</param>
	public void add_vid(uint vid)
	{
		// Grows the array by exactly one slot per call; adding ids 10, 20 and 30 in turn gives
		// vid_list {10, 20, 30} and count 3.
		Array.Resize(ref vid_list, count + 1);
		vid_list[count++] = vid;
	}

	/// <summary>
	/// メンバ関数 名 : send
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send(ref PrilavelV_ValueList rsp_info, PrilavelCallback.callback_s1f3 callback, uint upara)
	{
		return send_s1f3(ref rsp_info, callback, upara);
	}

	/// <summary>
	/// メンバ関数 名 : send_s1f3
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send_s1f3(ref PrilavelV_ValueList rsp_info, PrilavelCallback.callback_s1f3 callback, uint upara)
	{
		// An empty request means all status variables. The full id list is read from DshSV and
		// stored in count and vid_list, so it stays in effect for later sends until clear is
		// called.
		if(count == 0)
		{
			// SVID未指定時は全SVIDを対象とする
			DshSV sv = new DshSV(eqid);
			int sv_count = sv.get_id_count();
			uint[] id_list = new uint[sv_count];
			// get_id_list fills names alongside the ids; the names are not used here.
			string[] name_list = new string[sv_count];
			sv.get_id_list(id_list, name_list, sv_count);
			count = sv_count;
			vid_list = new uint[sv_count];
			for(int icnt=0; icnt<sv_count; icnt++)
			{
				vid_list[icnt] = id_list[icnt];
			}
		}
		// The caller's list is emptied before sending, and the callback later fills this same
		// object.
		rsp_info.clear();
		TS1F3_attr_save my_data = new TS1F3_attr_save();
		my_data.callback = callback;
		my_data.upara = upara;
		my_data.vv_list = rsp_info;
		my_data.sv_count = count;
		// A separate copy of the ids, so that add_vid or clear called on this object before the
		// reply arrives does not change how reply values are labeled.
		my_data.svid_list = new uint[count];
		for(int icnt=0; icnt<count; icnt++)
		{
			my_data.svid_list[icnt] = vid_list[icnt];
		}
		// 変数 TV_VALUE_LIST のバッファ用意
		TV_VALUE_LIST vl = new TV_VALUE_LIST();
		// Reply buffer for the native call, initialised from an empty TV_VALUE_LIST. It must
		// outlive this method and is freed in callback_S1F3, or right here if the send fails.
		my_data.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(vl));
		Marshal.StructureToPtr(vl, my_data.erptr, false);

		IntPtr ptr = DshLib.save_attr(my_data);
		// cback_s1f3 is a static field, so the delegate handed to native code stays referenced for
		// as long as the class is loaded.
		int res = prilavel_api.GemSendS1F3(eqid, vid_list, count, my_data.erptr, cback_s1f3, ptr);
		// A negative result means no callback will come, so the buffer and the saved state are
		// released now; 0 or a positive result leaves both to callback_S1F3.
		if(res < 0)
		{
			Marshal.FreeCoTaskMem(my_data.erptr);
			DshLib.free_attr(ptr);
		}
		return res;
	}

	/// <summary>
	/// S1F3 Callback関数
	/// </summary>
	private static prilavel_api.CallbackS1F3Ptr cback_s1f3 = new prilavel_api.CallbackS1F3Ptr(callback_S1F3);

	/// <summary>
	/// メンバ関数 名 : callback_S1F3
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="end_status">終了状態</param>
	/// <param name="vlist">値リスト</param>
	/// <param name="save_ptr">予約済みポインタ</param>
	/// <returns>0=正常</returns>
	private static int callback_S1F3(int eqid,int end_status,ref TV_VALUE_LIST vlist,IntPtr save_ptr)
	{
		// 呼出し側へのポインタをStructureに変換(キャスト相当)
		TS1F3_attr_save my_data = (TS1F3_attr_save)DshLib.load_attr(save_ptr);
		// Only a successful exchange is converted. Its status is then replaced by the result of
		// setup_val_list: 0, or -1 on a count mismatch.
		if(end_status == 0)
		{
			end_status = setup_val_list(eqid, ref my_data.vv_list, ref vlist, my_data.sv_count, my_data.svid_list);
		}
		// The user callback runs before the reply buffer and the saved state are released.
		my_data.callback(eqid, end_status, ref my_data.vv_list, my_data.upara);
		Marshal.FreeCoTaskMem(my_data.erptr);
		DshLib.free_attr(save_ptr);

		// The native side always gets 0; the outcome reaches the user only through end_status.
		return 0;
	}

	/// <summary>
	/// メンバ関数 名 : send_wait
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <returns>0=正常</returns>
	public int send_wait(ref PrilavelV_ValueList rsp_info)
	{
		// Same all-ids fallback as in send_s1f3.
		if(count == 0)
		{
			// SVID未指定時は全SVIDを対象とする
			DshSV sv = new DshSV(eqid);
			int sv_count = sv.get_id_count();
			uint[] id_list = new uint[sv_count];
			string[] name_list = new string[sv_count];
			sv.get_id_list(id_list, name_list, sv_count);
			count = sv_count;
			vid_list = new uint[sv_count];
			for(int icnt=0; icnt<sv_count; icnt++)
			{
				vid_list[icnt] = id_list[icnt];
			}
		}
		rsp_info.clear();
		TV_VALUE_LIST list = new TV_VALUE_LIST();
		// Synchronous form: no callback and a zero handle, with the reply written straight into
		// list.
		int res = prilavel_api.GemSendS1F3(eqid, vid_list, count, ref list, null, (IntPtr)0);
		if(res == 0)
		{
			// Conversion runs only on success, and setup_val_list also frees the native list.
			res = setup_val_list(eqid, ref rsp_info, ref list, count, vid_list);
		}
		return res;
	}

	/// <summary>
	/// メンバ関数 名 : setup_val_list
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="rsp_info">格納先の値リスト</param>
	/// <param name="vlist">受信した値リスト</param>
	/// <param name="count">SVIDの数</param>
	/// <param name="vid_list">SVIDリスト</param>
	/// <returns>0=正常 -1=個数不一致</returns>
	private static int setup_val_list(int eqid, ref PrilavelV_ValueList rsp_info, ref TV_VALUE_LIST vlist, int count, uint[] vid_list)
	{
		int res = 0;
		rsp_info.eqid = eqid;
		// An empty reply is not an error: res stays 0 and rsp_info gets no entries.
		if(vlist.count > 0)
		{
			// The reply count must equal the requested count. For example, 3 ids requested and 2
			// values received gives -1, and nothing is added.
			if(vlist.count == count)
			{
				rsp_info.list = new PrilavelV_Value[count];
				IntPtr[] my_vv_ptr_list = new IntPtr[count];
				// vv_list is an array of pointers, one per TV_VALUE, copied out before each value
				// is read.
				Marshal.Copy(vlist.vv_list, my_vv_ptr_list, 0, count);
				for(int icnt=0; icnt<vlist.count; icnt++)
				{
					TV_VALUE my_vv = (TV_VALUE)Marshal.PtrToStructure(my_vv_ptr_list[icnt], typeof(TV_VALUE));
					uint vid = 0;
					if(count > 0) vid = vid_list[icnt];
					// Format 0 marks a list value: an entry is added for the list itself, then its
					// children are converted into that entry's v_L_list.
					if(my_vv.format == 0)
					{
						// リスト形式は入れ子の値を展開する
						IntPtr data = DshLib.DataToPtr(my_vv.asize);
						int pos = rsp_info.add_v_info(vid, my_vv.format, my_vv.asize, data);
						// The temporary buffer from DataToPtr is freed right after add_v_info
						// returns.
						Marshal.FreeCoTaskMem(data);
						TV_VALUE_LIST nest = (TV_VALUE_LIST)Marshal.PtrToStructure(my_vv.value, typeof(TV_VALUE_LIST));
						setup_nest_value(eqid, vid, ref nest, ref rsp_info.list[pos].v_L_list);
					}
					else
					{
						rsp_info.add_v_info(vid, my_vv.format, my_vv.asize, my_vv.value);
					}
				}
			}
			else
			{
				res = -1;
			}
		}
		// The native reply is freed on every path, including the mismatch and empty cases.
		dsh_lib.DshFreeTV_VALUE_LIST(ref vlist);
		return res;
	}

	/// <summary>
	/// メンバ関数 名 : setup_nest_value
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="vid">VID</param>
	/// <param name="vlist">受信した入れ子の値リスト</param>
	/// <param name="val_list">格納先の値リスト</param>
	private static void setup_nest_value(int eqid, uint vid, ref TV_VALUE_LIST vlist, ref PrilavelV_ValueList val_list)
	{
		// Nested values are labeled from the variable's own definition. A list variable whose DshV
		// entry lists child ids 101 and 102 gets its two received children tagged 101 and 102.
		DshV v_info = new DshV(eqid, vid);
		// An unknown variable, or a child count that differs from the definition, leaves val_list
		// unchanged and reports no error.
		if(!v_info.valid) return;
		if(vlist.count != v_info.list_vcount) return;
		val_list = new PrilavelV_ValueList(eqid);
		val_list.list = new PrilavelV_Value[vlist.count];
		IntPtr[] my_vv_ptr_list = new IntPtr[vlist.count];
		Marshal.Copy(vlist.vv_list, my_vv_ptr_list, 0, vlist.count);
		for(int icnt=0; icnt<vlist.count; icnt++)
		{
			TV_VALUE my_vv = (TV_VALUE)Marshal.PtrToStructure(my_vv_ptr_list[icnt], typeof(TV_VALUE));
			uint my_vid = 0;
			if(vlist.count > 0) my_vid = v_info.list_vid_list[icnt];
			if(my_vv.format == 0)
			{
				IntPtr data = DshLib.DataToPtr(my_vv.asize);
				int pos = val_list.add_v_info(my_vid, my_vv.format, my_vv.asize, data);
				Marshal.FreeCoTaskMem(data);
				TV_VALUE_LIST nest = (TV_VALUE_LIST)Marshal.PtrToStructure(my_vv.value, typeof(TV_VALUE_LIST));
				// Gives the child entry an empty list first, so it is non-null even if the
				// recursive call returns early on an unknown or mismatched definition.
				val_list.list[pos].v_L_list = new PrilavelV_ValueList(eqid);
				// Recurses with the child's id from the definition, so deeper levels are labeled
				// the same way.
				setup_nest_value(eqid, v_info.list_vid_list[icnt], ref nest, ref val_list.list[pos].v_L_list);
			}
			else
			{
				val_list.add_v_info(my_vid, my_vv.format, my_vv.asize, my_vv.value);
			}
		}
		// Releases the definition looked up at the top.
		v_info.Dispose();
	}

	/// <summary>
	/// State carried from send_s1f3 to callback_S1F3 through DshLib.save_attr and load_attr.
	/// </summary>
	public struct TS1F3_attr_save
	{
		public PrilavelV_ValueList vv_list;
		public uint upara;
		public PrilavelCallback.callback_s1f3 callback;
		public int sv_count;
		public uint[] svid_list;
		/// <summary>
		/// Reply buffer allocated with AllocCoTaskMem and freed by whichever side ends the request.
		/// </summary>
		public IntPtr erptr;
	}
}
}
