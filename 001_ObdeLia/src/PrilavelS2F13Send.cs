/*
 * Builds and sends an S2F13 request for equipment constant ids and turns the reply into a
 * PrilavelV_ValueList, either asynchronously through a callback or synchronously. Ids collected
 * with add_vid live in vid_list, with count as their number, and an empty request stands for all
 * constants known to DshEC for eqid. send_s2f13 stores the user callback, its parameter, the
 * target list, an id snapshot and a reply buffer in a TS2F13_attr_save and passes a handle to it
 * to the native call; callback_S2F13 restores that state, converts the reply and releases it.
 * setup_val_list converts top-level values and leaves freeing the native list to its callers,
 * while setup_nest_value expands list-format values recursively from DshV definitions.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
/// <summary>
/// S2F13 Equipment Constant Request
/// </summary>
public class PrilavelS2F13Send : IDisposable
{
	/// <summary>ECIDの数</summary>
	public int count;
	/// <summary>ECIDリスト</summary>
	public uint[] vid_list;
	/// <summary>機器ID(1～64)</summary>
	public int eqid = 0;
	/// <summary>
	/// Makes Dispose run once; the finalizer's call after an explicit Dispose does nothing.
	/// </summary>
	private bool disposed = false;

//-------------------------------------publicメソッド(本体)-------------------------------------
	//--------------------publicメソッド(コンストラクタ・デストラクタ)-------------------
	/// <summary>
	/// constructor 名 : PrilavelS2F13Send
	/// </summary>
	public PrilavelS2F13Send()
	{
		new_up();
	}

	/// <summary>
	/// constructor 名 : PrilavelS2F13Send(int eqid)
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	public PrilavelS2F13Send(int eqid)
	{
		this.eqid = eqid;
		new_up();
	}

	/// <summary>
	/// destructor 名 : ~PrilavelS2F13Send
	/// </summary>
	~PrilavelS2F13Send()
	{
		Dispose();

		// Written after Dispose, so finalization logs the 0 entry and then this one.
		PrilavelDebug.OutLogN(111, -1);
	}

	/// <summary>
	/// public関数 名 : Dispose
	/// </summary>
	public void Dispose()
	{
		if(!disposed)
		{
			// Only the id list is released; the object holds no native memory between sends.
			clear();
			GC.SuppressFinalize(this);
			disposed = true;

			PrilavelDebug.OutLogN(111, 0);
		}
	}

	/// <summary>
	/// private関数 名 : new_up
	/// </summary>
	private void new_up()
	{
		PrilavelDebug.OutLogN(111, 1);
	}

	//--------------------public関数-------------------
	//--------------------public static メソッド-------------------
	/// <summary>
	/// public関数 名 : reset_count
	/// </summary>
	public static void reset_count()
	{
		PrilavelDebug.reset_trace_count(111);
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
		// Passes the class number 111 and returns PrilavelDebug's result, with the counters
		// written through the ref arguments.
		return PrilavelDebug.get_trace_count(111, ref nc, ref dc, ref fc);
	}

	//--------------------public メンバ関数-------------------
	/// <summary>
	/// メンバ関数 名 : clear
	/// </summary>
	public void clear()
	{
		// With count already 0 the array is not touched, so vid_list keeps whatever array it had,
		// null included.
		if(count == 0) return;
		count = 0;
		Array.Resize(ref vid_list, 0);
	}

	/// <summary>
	/// メンバ関数 名 : add_vid
	/// </summary>
	/// <param name="vid">ECID</param>
	public void add_vid(uint vid)
	{
		// Grows by one slot per call. With count 2, adding 7 resizes the array to 3 and stores 7
		// at index 2.
		Array.Resize(ref vid_list, count + 1);
		vid_list[count++] = vid;
	}

	/// <summary>
	/// メンバ関数 名 : send
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send(ref PrilavelV_ValueList rsp_info, PrilavelCallback.callback_s2f13 callback, uint upara)
	{
		return send_s2f13(ref rsp_info, callback, upara);
	}

	/// <summary>
	/// メンバ関数 名 : send_s2f13
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send_s2f13(ref PrilavelV_ValueList rsp_info, PrilavelCallback.callback_s2f13 callback, uint upara)
	{
		// All-constants fallback: ids are read from DshEC and kept in count and vid_list, so later
		// sends reuse them until clear is called.
		if(count == 0)
		{
			// ECID未指定時は全ECIDを対象とする
			DshEC ec = new DshEC(eqid);
			int ec_count = ec.get_id_count();
			uint[] id_list = new uint[ec_count];
			// Names are filled by get_id_list but not used.
			string[] name_list = new string[ec_count];
			ec.get_id_list(id_list, name_list, ec_count);
			count = ec_count;
			vid_list = new uint[ec_count];
			for(int icnt=0; icnt<ec_count; icnt++)
			{
				vid_list[icnt] = id_list[icnt];
			}
		}
		// Emptied before sending; the callback fills this same object.
		rsp_info.clear();
		TS2F13_attr_save my_data = new TS2F13_attr_save();
		my_data.callback = callback;
		my_data.upara = upara;
		my_data.vv_list = rsp_info;
		my_data.ec_count = count;
		// A snapshot of the ids, so changes to this object before the reply arrives do not affect
		// labeling.
		my_data.ecid_list = new uint[count];
		for(int icnt=0; icnt<count; icnt++)
		{
			my_data.ecid_list[icnt] = vid_list[icnt];
		}
		// 変数 TV_VALUE_LIST のバッファ用意
		TV_VALUE_LIST vl = new TV_VALUE_LIST();
		// Reply buffer that must survive until callback_S2F13, where it is freed; a failed send
		// frees it at once.
		my_data.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(vl));
		Marshal.StructureToPtr(vl, my_data.erptr, false);

		IntPtr ptr = DshLib.save_attr(my_data);
		// cback_s2f13 is held in a static field, which keeps the delegate given to native code
		// referenced.
		int res = prilavel_api.GemSendS2F13(eqid, vid_list, count, my_data.erptr, cback_s2f13, ptr);
		// No callback follows a negative result, so both allocations are released here; otherwise
		// callback_S2F13 owns them.
		if(res < 0)
		{
			Marshal.FreeCoTaskMem(my_data.erptr);
			DshLib.free_attr(ptr);
		}
		return res;
	}

	/// <summary>
	/// S2F13 Callback関数
	/// </summary>
	private static prilavel_api.CallbackS2F13Ptr cback_s2f13 = new prilavel_api.CallbackS2F13Ptr(callback_S2F13);

	/// <summary>
	/// メンバ関数 名 : callback_S2F13
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="end_status">終了状態</param>
	/// <param name="vlist">値リスト</param>
	/// <param name="save_ptr">予約済みポインタ</param>
	/// <returns>0=正常</returns>
	private static int callback_S2F13(int eqid,int end_status,ref TV_VALUE_LIST vlist,IntPtr save_ptr)
	{
		// 呼出し側へのポインタをStructureに変換(キャスト相当)
		TS2F13_attr_save my_data = (TS2F13_attr_save)DshLib.load_attr(save_ptr);
		// Only a successful exchange is converted, and end_status then becomes 0 or -1 from
		// setup_val_list.
		if(end_status == 0)
		{
			int ec_count = my_data.ec_count;
			// A zero snapshot count means no ids were stored at send time, so the full id list is
			// read from DshEC when the reply arrives.
			if(ec_count == 0)
			{
				DshEC ec = new DshEC(eqid);
				ec_count = ec.get_id_count();
				my_data.ecid_list = new uint[ec_count];
				string[] name_list = new string[ec_count];
				ec.get_id_list(my_data.ecid_list, name_list, ec_count);
			}
			end_status = setup_val_list(eqid, ref my_data.vv_list, ref vlist, ec_count, my_data.ecid_list);
		}
		// The user callback sees the converted list before any memory is freed.
		my_data.callback(eqid, end_status, ref my_data.vv_list, my_data.upara);

		// Frees the native reply only when end_status is still 0, that is, after a successful
		// exchange whose value count matched.
		if(end_status == 0) dsh_lib.DshFreeTV_VALUE_LIST(ref vlist);
		Marshal.FreeCoTaskMem(my_data.erptr);
		DshLib.free_attr(save_ptr);

		// Always 0 to the native side; the outcome reaches the user only through end_status.
		return 0;
	}

	/// <summary>
	/// メンバ関数 名 : send_wait
	/// </summary>
	/// <param name="rsp_info">返信の値リスト</param>
	/// <returns>0=正常</returns>
	public int send_wait(ref PrilavelV_ValueList rsp_info)
	{
		TV_VALUE_LIST list = new TV_VALUE_LIST();
		// Sent as is: with count 0 the native call receives an empty id list, and the ids are
		// resolved only after the reply.
		int res = prilavel_api.GemSendS2F13(eqid, vid_list, count, ref list, null, (IntPtr)0);
		if(res == 0)
		{
			int ec_count = count;
			// Resolves all ids for labeling and stores them in vid_list while count stays 0, so
			// the next call again sends an empty list.
			if(ec_count == 0)
			{
				DshEC ec = new DshEC(eqid);
				ec_count = ec.get_id_count();
				vid_list = new uint[ec_count];
				string[] name_list = new string[ec_count];
				ec.get_id_list(vid_list, name_list, ec_count);
			}
			// setup_val_list does not free the native list, so it is freed right after conversion.
			res = setup_val_list(eqid, ref rsp_info, ref list, ec_count, vid_list);
			dsh_lib.DshFreeTV_VALUE_LIST(ref list);
		}
		return res;
	}

	/// <summary>
	/// メンバ関数 名 : setup_val_list
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="rsp_info">格納先の値リスト</param>
	/// <param name="vlist">受信した値リスト</param>
	/// <param name="count">ECIDの数</param>
	/// <param name="vid_list">ECIDリスト</param>
	/// <returns>0=正常 -1=個数不一致</returns>
	private static int setup_val_list(int eqid, ref PrilavelV_ValueList rsp_info, ref TV_VALUE_LIST vlist, int count, uint[] vid_list)
	{
		int res = 0;
		rsp_info.eqid = eqid;
		// An empty reply returns 0 with no entries added.
		if(vlist.count > 0)
		{
			// Requested and received counts must match. For example, 4 ids requested and 5 values
			// received gives -1, and rsp_info.list is left as it was.
			if(vlist.count == count)
			{
				rsp_info.list = new PrilavelV_Value[count];
				IntPtr[] my_vv_ptr_list = new IntPtr[count];
				// Copies the per-value pointers out of vv_list before each TV_VALUE is read.
				Marshal.Copy(vlist.vv_list, my_vv_ptr_list, 0, count);
				for(int icnt=0; icnt<vlist.count; icnt++)
				{
					TV_VALUE my_vv = (TV_VALUE)Marshal.PtrToStructure(my_vv_ptr_list[icnt], typeof(TV_VALUE));
					uint vid = 0;
					if(count > 0) vid = vid_list[icnt];
					// Format 0 is a list: an entry for the list is added using a temporary buffer
					// from DataToPtr, which is freed right after, and its children go into that
					// entry's v_L_list.
					if(my_vv.format == 0)
					{
						// リスト形式は入れ子の値を展開する
						IntPtr data = DshLib.DataToPtr(my_vv.asize);
						int pos = rsp_info.add_v_info(vid, my_vv.format, my_vv.asize, data);
						Marshal.FreeCoTaskMem(data);
						// The list's value field points to a nested TV_VALUE_LIST, which is read
						// in place.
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
		// The native list is not freed here; both callers do it.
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
		// Child ids come from the DshV definition of vid, not from the reply. A definition with
		// children 201 and 202 labels the two received children with those ids.
		DshV v_info = new DshV(eqid, vid);
		// An unknown id, or a child count that differs from list_vcount, returns and leaves
		// val_list as it was.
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
				// The child entry gets an empty list before recursion, so it stays non-null if the
				// recursive call returns early.
				val_list.list[pos].v_L_list = new PrilavelV_ValueList(eqid);
				// Recurses with the child's defined id, so every level is labeled from the
				// definitions.
				setup_nest_value(eqid, v_info.list_vid_list[icnt], ref nest, ref val_list.list[pos].v_L_list);
			}
			else
			{
				val_list.add_v_info(my_vid, my_vv.format, my_vv.asize, my_vv.value);
			}
		}
	}

	/// <summary>
	/// State carried from send_s2f13 to callback_S2F13 through DshLib.save_attr and load_attr.
	/// </summary>
	public struct TS2F13_attr_save
	{
		public PrilavelV_ValueList vv_list;
		public uint upara;
		public PrilavelCallback.callback_s2f13 callback;
		public int ec_count;
		public uint[] ecid_list;
		/// <summary>
		/// Reply buffer from AllocCoTaskMem, freed by whichever side ends the request.
		/// </summary>
		public IntPtr erptr;
	}
}
}
