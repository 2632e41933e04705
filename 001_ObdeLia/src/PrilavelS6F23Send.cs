/*
 * Sends S6F23 to an equipment either asynchronously with a user callback, or through send_wait
 * with no callback. For the asynchronous path, send_s6f23 marshals the callback and user value
 * into an unmanaged block, appends a handle from DshLib.save_attr after it, and passes the block
 * to GemSendS6F23 together with a shared static native callback. That static callback rebuilds the
 * struct, calls the user delegate and frees both the handle and the block; a failed send frees
 * them at once instead. The Send overloads only forward to send_s6f23.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		TS6F23Send						このクラスのインスタンスを複数作りたい場合に作成する
									eqid	装置ＩＤ
									rsdc	リモートコマンドデータ
		pPrilavelS6F23Send new()					コンストラクタ(ルートオブジェクト以外オブジェクトは生成しない)
									eqid		装置ＩＤ  
									rsdc		リモートコマンドデータ  
		TS6F23Send free()					デストラクタ(ルートオブジェクト以外オブジェクトは生成しない)
		void reset_count()					オブジェクトのカウンタをリセットする
		void get_trace_count()					オブジェクトのトレースカウンタを取得する
		int Send(rsdc, rsda, cb, upara)				Ｓ６Ｆ２３送信、オーバロード
		int send_s6f23(rsdc, rsda, cb, upara)			Ｓ６Ｆ２３送信
		int send_wait(rsdc, rsda)				Ｓ６Ｆ２３送信、待ちフラグ

*/
{
    public class PrilavelS6F23Send: IDisposable
    {
        /* 引数保存構造体 */
        public struct TS6F23_attr_save
        {
            public uint  upara;
            public PrilavelCallback.callback_s6f23 callback;
        }

        /// <summary>
        /// Code sent in the request; the overloads that take rsdc store it here first, and it stays
        /// set for later calls that omit it.
        /// </summary>
        public int RequestDataCode;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS6F23Send()
        {
            new_up(); 
        }
        public PrilavelS6F23Send(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        public PrilavelS6F23Send(int eqid, int rsdc)
        {
            this.eqid = eqid;
            this.RequestDataCode = rsdc;
            new_up(); 
        }
        ~PrilavelS6F23Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(146, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS6F23Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(146, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(146, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            // Uses the same trace number as the constructor, Dispose and finalizer logging, so the
            // counts it resets, and the ones get_trace_count returns, belong to this class.
            PrilavelDebug.reset_trace_count(146);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(146,
			                                ref nc, ref dc, ref fc);
		}
		
		/* **********************************************************
		 * Ｓ６Ｆ２３送信、オーバロード
		 * **********************************************************/
        public int Send(int rsdc, ref int rsda, PrilavelCallback.callback_s6f23 callback, uint upara)
		{
			return send_s6f23(rsdc, ref rsda, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ６Ｆ２３送信
		 * **********************************************************/
        public int send_s6f23(int rsdc, ref int rsda, PrilavelCallback.callback_s6f23 callback, uint upara)
		{
			this.RequestDataCode = rsdc;
			return send_s6f23(ref rsda, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ６Ｆ２３送信、オーバロード
		 * **********************************************************/
        public int Send(ref int rsda, PrilavelCallback.callback_s6f23 callback, uint upara)
		{
			return send_s6f23(ref rsda, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ６Ｆ２３送信
		 * **********************************************************/
        public int send_s6f23(ref int rsda, PrilavelCallback.callback_s6f23 callback, uint upara)
        {
            TS6F23_attr_save save = new TS6F23_attr_save();
            save.callback = callback;
            save.upara = upara;
            // Block layout: the marshalled TS6F23_attr_save comes first, then one pointer-sized
            // slot at offset SizeOf(save) that holds the attribute handle; callback_S6F23 reads
            // the handle from the same offset, so the layout must match on both sides.
            IntPtr save_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, save_ptr, false);
            // The delegate is kept reachable until the reply arrives or the send fails.
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
			int status = prilavel_api.GemSendS6F23(eqid, RequestDataCode, ref rsda, cback_s6f23, save_ptr);
            // On a negative status the handle and block are freed here; callback_S6F23 frees the
            // same two, so for any one send only one of these paths may run.
            if (status < 0) { DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(save_ptr); }
            return status;
        }

        /// <summary>
        /// Kept in a static field so the delegate handed to native code is not collected while
        /// sends are pending; every instance shares it.
        /// </summary>
        private static prilavel_api.CallbackS6F23Ptr cback_s6f23 = 
            new prilavel_api.CallbackS6F23Ptr(callback_S6F23);
        static int callback_S6F23(int eqid, int end_status, ref int rsda, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS6F23_attr_save save = (TS6F23_attr_save)Marshal.PtrToStructure
                (save_ptr, typeof(TS6F23_attr_save));
            save.callback(eqid, end_status, ref rsda, save.upara);
            // The user delegate runs before the freeing, so it must not keep save_ptr; the handle
            // is read back from the slot written after the struct.
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS6F23_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

		/* **********************************************************
		 * Ｓ６Ｆ２３送信、待ちフラグ
		 * **********************************************************/
        public int send_wait(int rsdc, ref int rsda)
        {
            this.RequestDataCode = rsdc;
			// A null callback and IntPtr.Zero mean no save block or handle exists, so nothing
			// needs freeing, whatever the status.
			int status = prilavel_api.GemSendS6F23(eqid, this.RequestDataCode, ref rsda, null, IntPtr.Zero);
			return status;
        }
    }
}
