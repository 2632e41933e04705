/*
 * send_s7f27 saves the callback, user value and list in a struct passed whole to DshLib.save_attr.
 * It then builds a native TPP_PVS_LIST from the list's id, count and entries, calls GemSendS7F27
 * with a shared static callback and frees the native list right after. The static callback loads
 * the struct back, calls the user delegate with the end status and user value, and frees the
 * handle; a negative send status frees the handle at once instead. send_wait builds and frees the
 * same native list but passes no callback.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		PrilavelS7F27Send							このクラスのインスタンスを複数作りたい場合に作成する
		pPrilavelS7F27Send new()						コンストラクタ
									pvsl		ＰＶＳのリスト
									eqid		装置ＩＤ
		TS7F27Send free()						デストラクタ
		void reset_count()						オブジェクトのカウンタをリセットする
		void get_trace_count()						オブジェクトのトレースカウンタを取得する
		int Send(pvsl, *dummy, callback, upara)				リモートコントロールを実施する、オーバロード
		int send_s7f27(pvsl, *dummy, callback, upara)			リモートコントロールを実施する
		int send_wait(pvsl)						リモートコントロールを実施する、待ちになる

*/
{
    /// <summary>
    /// Sends an S7F27 process program verification list built from a PrilavelPVSList. The dummy
    /// argument is never passed to the user callback.
    /// </summary>
    public class PrilavelS7F27Send
    {
        /* 引数保存構造体 */
        public struct TS7F27_attr_save
        {
            public PrilavelPVSList p_class;
            public uint upara;
            public PrilavelCallback.callback_s7f27 callback;
        }
        
        /// <summary>
        /// Both constructors create this field, but each send method takes a parameter of the same
        /// name that hides it, so the list sent is always the argument.
        /// </summary>
        public PrilavelPVSList pvs_class;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS7F27Send()
        {
            pvs_class = new PrilavelPVSList();
            new_up(); 
        }
        public PrilavelS7F27Send(int eqid)
        {
            this.eqid = eqid;
            pvs_class = new PrilavelPVSList();
            new_up(); 
        }
        ~PrilavelS7F27Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(151, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F27Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(151, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(151, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            PrilavelDebug.reset_trace_count(151);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(151,
			                                ref nc, ref dc, ref fc);
		}
		
		/* **********************************************************
		 * リモートコントロールを実施する、オーバロード
		 * **********************************************************/
        public int send(ref PrilavelPVSList pvs_class, ref int dummy, PrilavelCallback.callback_s7f27 callback, uint upara)
		{
			return send_s7f27(ref pvs_class, ref dummy, callback, upara);
		}
		
		/* **********************************************************
		 * リモートコントロールを実施する
		 * **********************************************************/
        public int send_s7f27(ref PrilavelPVSList pvs_class, ref int dummy, PrilavelCallback.callback_s7f27 callback, uint upara)
        {
            /* パラメータ保存 */
            TS7F27_attr_save save = new TS7F27_attr_save();
            save.p_class  = pvs_class;
            save.callback = callback;
            save.upara    = upara;

            // The handle is taken before the native list is built; only a negative send status
            // releases it here, and otherwise callback_S7F27 releases it.
            IntPtr save_ptr = DshLib.save_attr(save);

			/* ＰＶＳリストを作る */
		    TPP_PVS_LIST list = new TPP_PVS_LIST();
            // The native list is sized from pvs_class.count and then receives one entry per
            // element; for count 2, list[0] and list[1] are added in order with their ackc7a,
            // seqnum and errw7.
            dsh_lib.DshInitTPP_PVS_LIST(ref list, pvs_class.id, pvs_class.count);
			// count must not exceed the length of pvs_class.list, since every index below count is
			// read.
			for(int i = 0; i < pvs_class.count; i++){
                dsh_lib.DshAddTPP_PVS_LIST(ref list, pvs_class.list[i].ackc7a, pvs_class.list[i].seqnum, pvs_class.list[i].errw7);
			}
			
			/* いよいよ送出 */
			int status = prilavel_api.GemSendS7F27(eqid, ref list, cback_s7f27, save_ptr);
            // Freed right after the call whatever the status, so GemSendS7F27 must be finished
            // with it by the time it returns.
            dsh_lib.DshFreeTPP_PVS_LIST(ref list);
            if (status < 0) DshLib.free_attr(save_ptr);

			return status;
        }

        private static prilavel_api.CallbackS7F27Ptr cback_s7f27 = 
            new prilavel_api.CallbackS7F27Ptr(callback_S7F27);
        static int callback_S7F27(int eqid, int end_status, ref int dummy, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F27_attr_save save = (TS7F27_attr_save)DshLib.load_attr(save_ptr);
            // load_attr returns the struct saved by send_s7f27; the user delegate runs before
            // free_attr releases the handle.
            save.callback(eqid, end_status, save.upara);
            DshLib.free_attr(save_ptr);
            return 0;
        }
        
		/* **********************************************************
		 * リモートコントロールを実施する、待ちになる
		 * **********************************************************/
        public int send_wait(ref PrilavelPVSList pvs_class)
        {
			/* ＰＶＳリストを作る */
		    TPP_PVS_LIST list = new TPP_PVS_LIST();
            // Same list building as send_s7f27, but with no callback or handle, so only the native
            // list needs freeing.
            dsh_lib.DshInitTPP_PVS_LIST(ref list, pvs_class.id, pvs_class.count);
			for(int i = 0; i < pvs_class.count; i++){
                dsh_lib.DshAddTPP_PVS_LIST(ref list, pvs_class.list[i].ackc7a, pvs_class.list[i].seqnum, pvs_class.list[i].errw7);
			}
			
			/* いよいよ送出 */
			int status = prilavel_api.GemSendS7F27(eqid, ref list, null, IntPtr.Zero);
            dsh_lib.DshFreeTPP_PVS_LIST(ref list);
			
			return status;
        }
    }
}
