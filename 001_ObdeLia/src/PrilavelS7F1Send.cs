/*
 * Sends S7F1 for a ppid and length, returning the grant value through ppgnt, either asynchronously
 * with a user callback or through send_wait without one. send_S7F1 marshals the callback and user
 * value into an unmanaged block followed by an attribute handle, and passes it along with a shared
 * static native callback. That callback rebuilds the struct, calls the user delegate with the
 * grant and frees the handle and the block. A negative send status frees them immediately instead.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		TS7F1Send						このクラスのインスタンスを複数作りたい場合に作成する
		PrilavelS7F1Send new()					コンストラクタ
									eqid		装置ＩＤ
		TPrilavelS7F1Send free()					デストラクタ
		void reset_count()					オブジェクトのカウンタをリセットする
		void get_trace_count()					オブジェクトのトレースカウンタを取得する
		int Send(ppid, length, &ppgnt, &cb, upara)		Ｓ７Ｆ１　レシピ転送要求、オーバロード
		int send_S7F1(ppid, length, &ppgnt, &cb, upara)		Ｓ７Ｆ１　レシピ転送要求
		int send_wait(ppid, length, &ppgnt)			Ｓ７Ｆ１　レシピ転送要求,待ち指示

*/
{
    public class PrilavelS7F1Send : IDisposable
    {
        /* 引数保存構造体 */
        public struct TS7F1_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s7f1 callback;
            public int end_status;
            public int ProcessProgramGrant;
        }

        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS7F1Send()
        {
            new_up(); 
        }
        public PrilavelS7F1Send(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        ~PrilavelS7F1Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(150, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F1Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(150, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(150, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            PrilavelDebug.reset_trace_count(150);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(150,
			                                ref nc, ref dc, ref fc);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ１　レシピ転送要求、オーバロード
		 * **********************************************************/
        public int send(string ppid, uint length, ref int ppgnt, PrilavelCallback.callback_s7f1 callback, uint upara)
		{
			return send_S7F1(ppid, length, ref ppgnt, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ１　レシピ転送要求
		 * **********************************************************/
        public int send_S7F1(string ppid, uint length, ref int ppgnt, PrilavelCallback.callback_s7f1 callback, uint upara)
        {
            TS7F1_attr_save save = new TS7F1_attr_save ();
            // Sizing the block before the fields are filled gives the same result, since SizeOf
            // depends only on the layout; the extra IntPtr.Size is the slot for the handle written
            // at offset SizeOf(save).
            IntPtr save_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            save.callback = callback;
            save.upara = upara;
            Marshal.StructureToPtr(save, save_ptr, false);
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

			int status = prilavel_api.GemSendS7F1(eqid, ppid, length, ref ppgnt, cback_s7f1, save_ptr);
            // A negative status frees the handle and block here, the same pair callback_S7F1
            // frees, so the two paths must not both run for one send.
            if (status < 0) { DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(save_ptr); }
            return status;
        }

        /// <summary>
        /// Static, so the delegate given to native code outlives each instance and stays reachable
        /// for pending sends.
        /// </summary>
        private static prilavel_api.CallbackS7F1Ptr cback_s7f1 =
            new prilavel_api.CallbackS7F1Ptr (callback_S7F1);
        static int callback_S7F1(int eqid, int end_status, ref int ppgnt, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F1_attr_save save = (TS7F1_attr_save)Marshal.PtrToStructure
                (save_ptr, typeof(TS7F1_attr_save));
            // The grant arrives as the callback's ppgnt argument and is passed straight to the
            // user delegate before the handle and block are freed.
            save.callback(eqid, end_status, ref ppgnt, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS7F1_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /* **********************************************************
		 * Ｓ７Ｆ１　レシピ転送要求、待ちになる
		 * **********************************************************/
        public int send_wait(string ppid, uint length, ref int ppgnt)
        {
			// No callback or save block is passed, so nothing is allocated here, and ppgnt holds
			// whatever GemSendS7F1 writes.
			int status = prilavel_api.GemSendS7F1(eqid, ppid, length, ref ppgnt, null, IntPtr.Zero);
			return status;
        }
    }
}
