using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
/// <summary>
/// S2F15 Equipment Constant Send
/// </summary>
public class PrilavelS2F15Send : IDisposable
{
	/// <summary>送信する値リスト</summary>
	public PrilavelV_ValueList v_list;
	/// <summary>機器ID(1～64)</summary>
	public int eqid = 0;
	private bool disposed = false;
	/// <summary>
	/// Native value list rebuilt from v_list on each send.
	/// </summary>
	private TV_VALUE_LIST val_list = new TV_VALUE_LIST();

//-------------------------------------publicメソッド(本体)-------------------------------------
	//--------------------publicメソッド(コンストラクタ・デストラクタ)-------------------
	/// <summary>
	/// constructor 名 : PrilavelS2F15Send
	/// </summary>
	public PrilavelS2F15Send()
	{
		v_list = new PrilavelV_ValueList();
		new_up();
	}

	/// <summary>
	/// constructor 名 : PrilavelS2F15Send(int eqid)
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	public PrilavelS2F15Send(int eqid)
	{
		this.eqid = eqid;
		v_list = new PrilavelV_ValueList();
		new_up();
	}

	/// <summary>
	/// destructor 名 : ~PrilavelS2F15Send
	/// </summary>
	~PrilavelS2F15Send()
	{
		Dispose();

		PrilavelDebug.OutLogN(112, -1);
	}

	/// <summary>
	/// public関数 名 : Dispose
	/// </summary>
	public void Dispose()
	{
		if(!disposed)
		{
			if(v_list != null) {v_list.Dispose(); v_list = null;}
			GC.SuppressFinalize(this);
			disposed = true;

			PrilavelDebug.OutLogN(112, 0);
		}
	}

	/// <summary>
	/// private関数 名 : new_up
	/// </summary>
	private void new_up()
	{
		PrilavelDebug.OutLogN(112, 1);
	}


	//--------------------public関数-------------------
	//--------------------public static メソッド-------------------
	/// <summary>
	/// public関数 名 : reset_count
	/// </summary>
	public static void reset_count()
	{
		PrilavelDebug.reset_trace_count(112);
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
		return PrilavelDebug.get_trace_count(112, ref nc, ref dc, ref fc);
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
		v_list.clear();
	}

	/// <summary>
	/// メンバ関数 名 : add_v_info
	/// </summary>
	/// <param name="vid">VID</param>
	/// <param name="format">データ形式</param>
	/// <param name="size">データの大きさ</param>
	/// <param name="value">値</param>
	public void add_v_info(uint vid, int format, int size, IntPtr value)
	{
		v_list.add_v_info(vid, format, size, value);
	}
	/// <summary>
	/// メンバ関数 名 : send
	/// </summary>
	/// <param name="eac">EAC(S2F16 ACKC) 0:ACCEPT 1:DENIED</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send(ref int eac, PrilavelCallback.callback_s2f15 callback, uint upara)
	{
		return send_s2f15(ref eac, callback, upara);
	}

	/// <summary>
	/// メンバ関数 名 : send_s2f15
	/// </summary>
	/// <param name="eac">EAC(S2F16 ACKC) 0:ACCEPT 1:DENIED</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send_s2f15(ref int eac, PrilavelCallback.callback_s2f15 callback, uint upara)
	{
		int res = 0;
		TS2F15_attr_save my_data = new TS2F15_attr_save();
		my_data.callback = callback;
		my_data.upara = upara;
		// eac is stored only as an integer value inside the state block; the callback receives eac
		// from native code.
		my_data.eac = (IntPtr)eac;

		IntPtr ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(my_data));  
		Marshal.StructureToPtr(my_data, ptr, false); 
		int cnt = v_list.count;
		// Copies every managed value into the native list; a failed add frees what was built and
		// returns its error without sending.
		dsh_lib.DshInitTV_VALUE_LIST(ref val_list, cnt);
		for(int icnt=0; icnt<cnt; icnt++)
		{
			res = dsh_lib.DshAddTV_VALUE_LIST(ref val_list, v_list.list[icnt].vid, v_list.list[icnt].format, v_list.list[icnt].size, v_list.list[icnt].value);
			if(res < 0)
			{
				dsh_lib.DshFreeTV_VALUE_LIST(ref val_list);
				Marshal.FreeCoTaskMem(ptr);
				return res;
			}
		}
		res = prilavel_api.GemSendS2F15(eqid, ref val_list, ref eac, cback_s2f15, ptr);
		// On failure no callback will run, so the state block is freed here.
		if(res < 0)
		{
			Marshal.FreeCoTaskMem(ptr);
		}
		// The native list is freed right after the call in the callback form, whatever the result.
		dsh_lib.DshFreeTV_VALUE_LIST(ref val_list);
		return res;
	}
	
	/// <summary>
	/// S2F15 Callback関数
	/// </summary>
	private static prilavel_api.CallbackS2F15Ptr cback_s2f15 = new prilavel_api.CallbackS2F15Ptr(callback_S2F15);
	
	/// <summary>
	/// メンバ関数 名 : callback_S2F15
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="end_status">終了状態</param>
	/// <param name="eac">EAC(S2F16 ACKC) 0:ACCEPT 1:DENIED</param>
	/// <param name="save_ptr">予約済みポインタ</param>
	/// <returns>0=正常</returns>
	private static int callback_S2F15(int eqid,int end_status,ref int eac,IntPtr save_ptr)
	{
		// 呼出し側へのポインタをStructureに変換(キャスト相当)
		TS2F15_attr_save my_data = (TS2F15_attr_save)Marshal.PtrToStructure(save_ptr ,typeof(TS2F15_attr_save));
		my_data.callback(eqid, end_status, ref eac, my_data.upara);
		// The state block is freed here once the user callback returns.
		Marshal.FreeCoTaskMem(save_ptr);  
		
		return 0;
	}

	public struct TS2F15_attr_save
	{
		public IntPtr eac;
		public uint upara;
		public PrilavelCallback.callback_s2f15 callback;
	}
	
	/// <summary>
	/// メンバ関数 名 : send_wait
	/// </summary>
	/// <param name="eac">EAC(S2F16 ACKC) 0:ACCEPT 1:DENIED</param>
	/// <returns>0=正常</returns>
	public int send_wait(ref int eac)
	{
		int res = 0;
		int cnt = v_list.count;
		dsh_lib.DshInitTV_VALUE_LIST(ref val_list, cnt);
		for(int icnt=0; icnt<cnt; icnt++)
		{
			res = dsh_lib.DshAddTV_VALUE_LIST(ref val_list, v_list.list[icnt].vid, v_list.list[icnt].format, v_list.list[icnt].size, v_list.list[icnt].value);
			if(res < 0)
			{
				dsh_lib.DshFreeTV_VALUE_LIST(ref val_list);
				return res;
			}
		}
		res = prilavel_api.GemSendS2F15(eqid, ref val_list, ref eac, null, (IntPtr)0);
		// The native list is freed whatever the result, as in the callback form.
		dsh_lib.DshFreeTV_VALUE_LIST(ref val_list);
		return res;
	}

}
}
