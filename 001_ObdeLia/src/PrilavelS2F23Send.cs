using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
/// <summary>
/// S2F23 TraceData Send
/// </summary>
public class PrilavelS2F23Send : IDisposable
{
	/// <summary>トレース情報</summary>
	public PrilavelTrace tr_info;
	/// <summary>機器ID(1～64)</summary>
	public int eqid = 0;
	private bool disposed = false;

//-------------------------------------publicメソッド(本体)-------------------------------------
	//--------------------publicメソッド(コンストラクタ・デストラクタ)-------------------
	/// <summary>
	/// constructor 名 : PrilavelS2F23Send
	/// </summary>
	public PrilavelS2F23Send()
	{
		tr_info = new PrilavelTrace();
		new_up();
	}

	/// <summary>
	/// constructor 名 : PrilavelS2F23Send(int eqid)
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	public PrilavelS2F23Send(int eqid)
	{
		this.eqid = eqid;
		tr_info = new PrilavelTrace();
		new_up();
	}

	/// <summary>
	/// destructor 名 : ~PrilavelS2F23Send
	/// </summary>
	~PrilavelS2F23Send()
	{
		Dispose();

		PrilavelDebug.OutLogN(113, -1);
	}

	/// <summary>
	/// public関数 名 : Dispose
	/// </summary>
	public void Dispose()
	{
		if(!disposed)
		{
			if(tr_info != null) { tr_info.Dispose(); tr_info = null;}
			GC.SuppressFinalize(this);
			disposed = true;

			PrilavelDebug.OutLogN(113, 0);
		}
	}

	/// <summary>
	/// private関数 名 : new_up
	/// </summary>
	private void new_up()
	{
		PrilavelDebug.OutLogN(113, 1);
	}


	//--------------------public関数-------------------
	//--------------------public static メソッド-------------------
	/// <summary>
	/// public関数 名 : reset_count
	/// </summary>
	public static void reset_count()
	{
		PrilavelDebug.reset_trace_count(113);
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
		return PrilavelDebug.get_trace_count(113, ref nc, ref dc, ref fc);
	}

	//--------------------public メンバ関数-------------------
	/// <summary>
	/// メンバ関数 名 : set_info
	/// </summary>
	/// <param name="info">設定する情報</param>
	/// <remarks>
	/// 諸条件をセットする 
	/// </remarks>
	public void set_info(ref PrilavelTrace info)
	{
		// Recreates the trace object if Dispose cleared it, then copies the given trace over it.
		if(tr_info == null) tr_info = new PrilavelTrace();
		tr_info.clear();
		info.copy(ref tr_info);
	}

	/// <summary>
	/// メンバ関数 名 : send
	/// </summary>
	/// <param name="tiaack">TIAACK(S2F24 ACKS) 0:ACCEPT 1:DENIED</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send(ref int tiaack, PrilavelCallback.callback_s2f23 callback, uint upara)
	{
		return send_s2f23(ref tiaack, callback, upara);
	}

	/// <summary>
	/// メンバ関数 名 : send_s2f23
	/// </summary>
	/// <param name="tiaack">TIAACK(S2F24 ACKS) 0:ACCEPT 1:DENIED</param>
	/// <param name="callback">コールバック関数</param>
	/// <param name="upara">ユーザー設定パラメータ</param>
	public int send_s2f23(ref int tiaack, PrilavelCallback.callback_s2f23 callback, uint upara)
	{
		// Fails with -1 when tr_info is gone, before any memory is allocated.
		if(tr_info == null) return -1;
		TS2F23_attr_save my_data = new TS2F23_attr_save();
		my_data.callback = callback;
		my_data.upara = upara;

		IntPtr ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(my_data));  
		Marshal.StructureToPtr(my_data, ptr, false); 
		TTRACE_INFO info = new TTRACE_INFO();
		int res = dsh_lib.DshInitTTRACE_INFO(ref info, tr_info.traceid, tr_info.dsper, tr_info.total_sample, tr_info.group_size, tr_info.svid_count);
		// Puts each SVID into its slot; the first failure stops the loop and skips the send.
		for(int icnt=0; icnt<tr_info.svid_count; icnt++)
		{
			res = dsh_lib.DshPutTTRACE_INFO(ref info, icnt, tr_info.svid_list[icnt]);
			if(res < 0)
			{
				break;
			}
		}
		if(res >= 0)
		{
			res = prilavel_api.GemSendS2F23(eqid, ref info, ref tiaack, cback_s2f23, ptr);
		}
		// Covers both a failed build and a failed send, since no callback runs in either case.
		if(res < 0)
		{
			Marshal.FreeCoTaskMem(ptr);
		}
		// The native trace info is freed right after the call, whatever the result.
		dsh_lib.DshFreeTTRACE_INFO(ref info);
		return res;
	}
	
	/// <summary>
	/// S2F23 Callback関数
	/// </summary>
	private static prilavel_api.CallbackS2F23Ptr cback_s2f23 = new prilavel_api.CallbackS2F23Ptr(callback_S2F23);
	
	/// <summary>
	/// メンバ関数 名 : callback_S2F23
	/// </summary>
	/// <param name="eqid">機器ID(1～64)</param>
	/// <param name="end_status">終了状態</param>
	/// <param name="tiaack">TIAACK(S2F24 ACKS) 0:ACCEPT 1:DENIED</param>
	/// <param name="save_ptr">予約済みポインタ</param>
	/// <returns>0=正常</returns>
	private static int callback_S2F23(int eqid,int end_status,ref int tiaack,IntPtr save_ptr)
	{
		// 呼出し側へのポインタをStructureに変換(キャスト相当)
		TS2F23_attr_save my_data = (TS2F23_attr_save)Marshal.PtrToStructure(save_ptr ,typeof(TS2F23_attr_save));
		my_data.callback(eqid, end_status, ref tiaack, my_data.upara);
		// The state block allocated by send_s2f23 is freed once the user callback returns.
		Marshal.FreeCoTaskMem(save_ptr);  
		
		return 0;
	}

	public struct TS2F23_attr_save
	{
		public uint upara;
		public PrilavelCallback.callback_s2f23 callback;
	}
	
	/// <summary>
	/// メンバ関数 名 : send_wait
	/// </summary>
	/// <param name="tiaack">TIAACK(S2F24 ACKS) 0:ACCEPT 1:DENIED</param>
	/// <returns>0=正常</returns>
	public int send_wait(ref int tiaack)
	{
		if(tr_info == null) return -1;
		TTRACE_INFO info = new TTRACE_INFO();
		int res = dsh_lib.DshInitTTRACE_INFO(ref info, tr_info.traceid, tr_info.dsper, tr_info.total_sample, tr_info.group_size, tr_info.svid_count);
		for(int icnt=0; icnt<tr_info.svid_count; icnt++)
		{
			res = dsh_lib.DshPutTTRACE_INFO(ref info, icnt, tr_info.svid_list[icnt]);
			if(res < 0)
			{
				break;
			}
		}
		// The send is made only when every SVID was stored.
		if(res >= 0)
		{
			res = prilavel_api.GemSendS2F23(eqid, ref info, ref tiaack, null, (IntPtr)0);
		}
		dsh_lib.DshFreeTTRACE_INFO(ref info);
		return res;
	}

}
}
