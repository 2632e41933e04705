/*
 * Sends S7F17 with a list of PPIDs, which add_ppid builds up and clear resets, either
 * asynchronously with a user callback or through send_wait without one. Each send converts the
 * list into ANSI strings in unmanaged memory for the duration of the GemSendS7F17 call and frees
 * them right after it returns. The asynchronous path also packs the callback and user value into
 * an unmanaged block with a trailing attribute handle. The static native callback frees that
 * block, or the sender frees it on a negative status.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		PrilavelS7F17Send					このクラスのインスタンスを複数作りたい場合に作成する
									eqid	装置ＩＤ
									count	指示要求アイテム数
		pPrilavelS7F17Send new()					コンストラクタ
									eqid		装置ＩＤ
		TS7F17Send free()					デストラクタ
		void reset_count()					オブジェクトのカウンタをリセットする
		void get_trace_count()					オブジェクトのトレースカウンタを取得する
		void clear()						アイテムクリア
		void add_ppid(string ppid)				ＰＰＩＤの追加
		int Send(ack, cb, upara)				Ｓ７Ｆ１７送信、オーバロード
		int send_s7f17(ack, cb, upara)				Ｓ７Ｆ１７送信
		int send_wait(ack)					Ｓ７Ｆ１７送信、待ち指示になる

*/
{
    public class PrilavelS7F17Send : IDisposable
    {
        /* 引数保存構造体 */
        public struct TS7F17_attr_save
        {
            public uint upara;
            public PrilavelCallback.callback_s7f17 callback;
        }
        
        /// <summary>
        /// Number of valid entries in list; add_ppid and clear keep it equal to list.Length, and
        /// both send paths read exactly count entries, so setting either public field by hand must
        /// keep count at most list.Length.
        /// </summary>
        public int count;
	    public string[] list;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS7F17Send()
        {
            new_up(); 
        }
        public PrilavelS7F17Send(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        ~PrilavelS7F17Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(148, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F17Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(148, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(148, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            PrilavelDebug.reset_trace_count(148);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(148,
			                                ref nc, ref dc, ref fc);
		}

		/* **********************************************************
		 * アイテムクリア
		 * **********************************************************/
		public void clear()
		{
			count = 0;
            // Array.Resize to 0 leaves an empty array rather than null, so later sends still see a
            // zero-length list.
            Array.Resize(ref list, 0);    /* 切り詰める */
		}
		
		/* **********************************************************
		 * ＰＰＩＤの追加
		 * **********************************************************/
		public void add_ppid(string ppid)
		{
            // Grows the array by one on each call, creating it when it is still null; after adding
            // "A" then "B", count is 2 and list holds them in that order.
            Array.Resize(ref list, count+1);
			list[count++] = ppid;
		}
        
		/* **********************************************************
		 * Ｓ７Ｆ１７送信、オーバロード
		 * **********************************************************/
        public int send(ref int ackc7, PrilavelCallback.callback_s7f17 callback, uint upara)
		{
			return send_s7f17(ref ackc7, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ１７送信
		 * **********************************************************/
        public int send_s7f17(ref int ackc7, PrilavelCallback.callback_s7f17 callback, uint upara)
        {
            TS7F17_attr_save save = new TS7F17_attr_save();
            save.callback = callback;
            save.upara = upara;

            IntPtr save_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, save_ptr, false);
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            // With count 0 the pointer array is empty and no strings are allocated.
            IntPtr[] wk_list = new IntPtr[count];
	        for(int i = 0; i < count; i++){
                wk_list[i] = Marshal.StringToCoTaskMemAnsi(list[i]);
	        }
			int status = prilavel_api.GemSendS7F17(eqid, wk_list, count, ref ackc7, cback_s7f17, save_ptr);
            // A negative status frees the handle and block here; callback_S7F17 frees the same
            // pair, so only one of the two paths may run for a send.
            if (status < 0) { DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(save_ptr); }
            // The strings are freed right after the call whatever its status, so the library must
            // not use these pointers once GemSendS7F17 returns.
            for (int i = 0; i < count; i++)
            {
                Marshal.FreeCoTaskMem(wk_list[i]);
            }
            return status;
        }

        /// <summary>
        /// Shared static delegate, so the function pointer given to native code stays valid for
        /// every pending send.
        /// </summary>
        private static prilavel_api.CallbackS7F17Ptr cback_s7f17 =
            new prilavel_api.CallbackS7F17Ptr(callback_S7F17);

        /// <summary>
        /// Rebuilds the saved struct from save_ptr, runs the user delegate with the returned
        /// acknowledge, then frees the handle stored after the struct and the block itself.
        /// </summary>
        static int callback_S7F17(int eqid, int end_status, ref int ackc7, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F17_attr_save save = (TS7F17_attr_save)Marshal.PtrToStructure
                (save_ptr, typeof(TS7F17_attr_save));
            save.callback(eqid, end_status, ref ackc7, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS7F17_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

        /* **********************************************************
		 * Ｓ７Ｆ１７送信、待ちになる
		 * **********************************************************/
        public int send_wait(ref int ackc7)
        {
            IntPtr[] wk_list = new IntPtr[count];
	        for(int i = 0; i < count; i++){
                wk_list[i] = Marshal.StringToCoTaskMemAnsi(list[i]);
	        }
			int status = prilavel_api.GemSendS7F17(eqid, wk_list, count, ref ackc7, null, IntPtr.Zero);
            for (int i = 0; i < count; i++)
            {
                Marshal.FreeCoTaskMem(wk_list[i]);
            }
			return status;
        }
    }
}
