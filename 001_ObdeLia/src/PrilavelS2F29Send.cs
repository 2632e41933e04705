using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
/// <summary>
/// S2F29 Equipment Constant Namelist Request
/// </summary>
public class PrilavelS2F29Send : IDisposable
{
	/// <summary>ECIDの数</summary>
	public int count;
	/// <summary>ECIDリスト</summary>
	public uint[] vid_list;
	/// <summary>機器ID(1～64)</summary>
	public int eqid = 0;
	private bool disposed = false;

//-------------------------------------publicメソッド(本体)-------------------------------------
	//--------------------publicメソッド(コンストラクタ・デストラクタ)-------------------
	/// <summary>
	/// constructor 名 : PrilavelS2F29Send
	/// </summary>
	public PrilavelS2F29Send()
	{
		new_up();
	}

	/// <summary>
	/// constructor 名 : PrilavelS2F29Send(int eqid)
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	public PrilavelS2F29Send(int eqid)
	{
		this.eqid = eqid;
		new_up();
	}

	/// <summary>
	/// destructor 名 : ~PrilavelS2F29Send
	/// </summary>
	~PrilavelS2F29Send()
	{
		Dispose();

		PrilavelDebug.OutLogN(115, -1);
	}

	/// <summary>
	/// public関数 名 : Dispose
	/// </summary>
	public void Dispose()
	{
		if(!disposed)
		{
			clear();
			GC.SuppressFinalize(this);
			disposed = true;

			PrilavelDebug.OutLogN(115, 0);
		}
	}

	/// <summary>
	/// private関数 名 : new_up
	/// </summary>
	private void new_up()
	{
		PrilavelDebug.OutLogN(115, 1);
	}


	//--------------------public関数-------------------
	//--------------------public static メソッド-------------------
	/// <summary>
	/// public関数 名 : reset_count
	/// </summary>
	public static void reset_count()
	{
		PrilavelDebug.reset_trace_count(115);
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
		return PrilavelDebug.get_trace_count(115, ref nc, ref dc, ref fc);
	}

	//--------------------public メンバ関数-------------------
	/// <summary>
	/// メンバ関数 名 : clear
	/// </summary>
	/// <remarks>
	/// オーバーヘッド減少のため、引数チェックは行わない 
	/// </remarks>
	public void clear()
	{
		// Returning early when empty keeps a null vid_list untouched.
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
		Array.Resize(ref vid_list, count + 1);
		vid_list[count++] = vid;
	}
	/// <summary>
	/// メンバ関数 名 : send
	/// </summary>
	/// <param name="rsp_list">返信のEC属性リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send(ref DshEC_NameList rsp_list, PrilavelCallback.callback_s2f29 callback, uint upara)
	{
		return send_s2f29(ref rsp_list, callback, upara);
	}

	/// <summary>
	/// メンバ関数 名 : send_s2f29
	/// </summary>
	/// <param name="rsp_list">返信のEC属性リスト</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send_s2f29(ref DshEC_NameList rsp_list, PrilavelCallback.callback_s2f29 callback, uint upara)
	{
		// Unlike S1F3 and S2F13, an empty ECID list is passed to the native call as is; no local
		// filling is done.
		rsp_list.clear();
		TS2F29_attr_save my_data = new TS2F29_attr_save();
		my_data.callback = callback;
		my_data.upara = upara;
		my_data.name_list = rsp_list;
		// TEC_NAME_LIST 変数名用意
		TEC_NAME_LIST er = new TEC_NAME_LIST();
		// 変数 TEC_NAME_LIST のバッファ用意 
		my_data.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(er));  
		// 1構造体のメモリから blocにメモリBlock変換 sizeOf(er)バイト分コピー
		Marshal.StructureToPtr(er, my_data.erptr, false); 

		IntPtr ptr = DshLib.save_attr(my_data);  
		// On success ownership of both blocks passes to callback_S2F29.
		int res = prilavel_api.GemSendS2F29(eqid, vid_list, count, my_data.erptr, cback_s2f29, ptr);
		if(res < 0)
		{
			Marshal.FreeCoTaskMem(my_data.erptr);  
			DshLib.free_attr(ptr);  
		}
		return res;
	}
	
	/// <summary>
	/// S2F29 Callback関数
	/// </summary>
	private static prilavel_api.CallbackS2F29Ptr cback_s2f29 = new prilavel_api.CallbackS2F29Ptr(callback_S2F29);
	
	/// <summary>
	/// メンバ関数 名 : callback_S2F29
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="end_status">終了状態</param>
	/// <param name="list">EC属性リスト</param>
	/// <param name="save_ptr">予約済みポインタ</param>
	/// <returns>0=正常</returns>
	private static int callback_S2F29(int eqid,int end_status,ref TEC_NAME_LIST list,IntPtr save_ptr)
	{
		// 呼出し側へのポインタをStructureに変換(キャスト相当)
		TS2F29_attr_save my_data = (TS2F29_attr_save)DshLib.load_attr(save_ptr);
		if(end_status == 0)
		{
			// Each entry is a pointer to a TEC_NAME; name and units are read as ANSI strings and
			// copied into managed strings.
			if(list.count > 0)
			{
				IntPtr[] my_vv_ptr_list = new IntPtr[list.count];
				Marshal.Copy(list.name_list, my_vv_ptr_list, 0, list.count);
				for(int icnt=0; icnt<list.count; icnt++)
				{
					TEC_NAME my_vv = (TEC_NAME)Marshal.PtrToStructure(my_vv_ptr_list[icnt], typeof(TEC_NAME));
					string my_name = Marshal.PtrToStringAnsi(my_vv.name);
					string my_units = Marshal.PtrToStringAnsi(my_vv.units);
					my_data.name_list.add_info(my_vv.ecid, my_name, my_vv.format, my_vv.asize, my_vv.ecmin, my_vv.ecmax, my_vv.ecdef, my_units);
				}
			}
		}
		my_data.callback(eqid, end_status, ref my_data.name_list, my_data.upara);
		
		// The native name list is freed after the user callback, only on normal completion, so the
		// callback must not keep its pointers.
		if(end_status == 0) dsh_lib.DshFreeTEC_NAME_LIST(ref list);
		Marshal.FreeCoTaskMem(my_data.erptr);  
		DshLib.free_attr(save_ptr);  
		
		return 0;
	}

	public struct TS2F29_attr_save
	{
		public DshEC_NameList name_list;
		public uint upara;
		public IntPtr erptr;
		public PrilavelCallback.callback_s2f29 callback;
	}
	
	/// <summary>
	/// メンバ関数 名 : send_wait
	/// </summary>
	/// <param name="rsp_list">返信のEC属性リスト</param>
	/// <returns>0=正常</returns>
	public int send_wait(ref DshEC_NameList rsp_list)
	{
		rsp_list.clear();
		TEC_NAME_LIST list = new TEC_NAME_LIST();
		// A null callback makes the call wait and fill list directly.
		int end_status = prilavel_api.GemSendS2F29(eqid, vid_list, count, ref list, null, (IntPtr)0);
		if(end_status == 0)
		{
			if(list.count > 0)
			{
				IntPtr[] my_vv_ptr_list = new IntPtr[list.count];
				Marshal.Copy(list.name_list, my_vv_ptr_list, 0, list.count);
				for(int icnt=0; icnt<list.count; icnt++)
				{
					TEC_NAME my_vv = (TEC_NAME)Marshal.PtrToStructure(my_vv_ptr_list[icnt], typeof(TEC_NAME));
					string my_name = Marshal.PtrToStringAnsi(my_vv.name);
					string my_units = Marshal.PtrToStringAnsi(my_vv.units);
					rsp_list.add_info(my_vv.ecid, my_name, my_vv.format, my_vv.asize, my_vv.ecmin, my_vv.ecmax, my_vv.ecdef, my_units);
				}
			}
			// Freed only when the request succeeded, after all strings have been copied.
			dsh_lib.DshFreeTEC_NAME_LIST(ref list);
		}
		return end_status;
	}
}
}
