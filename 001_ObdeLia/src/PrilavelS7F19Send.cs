/*
 * Both send paths receive a TPPID_LIST of string pointers and copy each string into the caller's
 * list. send_s7f19 stores the list, callback and user value in a struct passed whole to
 * DshLib.save_attr. It allocates an unmanaged TPPID_LIST for the result and hands both to
 * GemSendS7F19. The static callback loads the struct back, fills the list, calls the user delegate
 * and frees the result block and handle. send_wait makes the same request with no callback and
 * fills the list only when the status is 0.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		TS7F19Send						このクラスのインスタンスを複数作りたい場合に作成する
		pPrilavelS7F19Send new()					コンストラクタ
									eqid	装置ＩＤ
		TS7F19Send free()					デストラクタ
		void reset_count()					オブジェクトのカウンタをリセットする
		void get_trace_count()					オブジェクトのトレースカウンタを取得する
		int Send(*id_list, *cb, upara)				Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する,オーバロード
		int send_s7f19(*id_list, *cb, upara)			Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する
		int send_wait(*id_list)					Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する、待ち指示になる

*/
{
    /// <summary>
    /// Requests the equipment's PPID index with S7F19 and fills a PrilavelStrList with the names
    /// returned.
    /// </summary>
    public class PrilavelS7F19Send : IDisposable
    {
        /* 引数保存構造体 */
        public struct TS7F19_attr_save
        {
            public PrilavelStrList list;
            public uint upara;
            public PrilavelCallback.callback_s7f19 callback;
            /// <summary>
            /// Unmanaged TPPID_LIST block given to the library for the result; it travels inside
            /// the saved struct so the callback can free it.
            /// </summary>
            public IntPtr erptr;
        }
        
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS7F19Send()
        {
            new_up(); 
        }
        public PrilavelS7F19Send(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        ~PrilavelS7F19Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(149, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F19Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(149, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(149, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            PrilavelDebug.reset_trace_count(149);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(149,
			                                ref nc, ref dc, ref fc);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する、オーバロード
		 * **********************************************************/
        public int send(ref PrilavelStrList id_list, PrilavelCallback.callback_s7f19 callback, uint upara)
		{
			return send_s7f19(ref id_list, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する
		 * **********************************************************/
        public int send_s7f19(ref PrilavelStrList id_list, PrilavelCallback.callback_s7f19 callback, uint upara)
        {
            // The list is emptied before sending, so a failed send leaves it empty rather than
            // holding an earlier index.
            id_list.clear();

            /* パラメータ保存 */
            TS7F19_attr_save save = new TS7F19_attr_save();
            save.list     = id_list;
            save.callback = callback;
            save.upara    = upara;
			
            /* 受けたメッセージ分のエラー情報構造体を確保 */
            TPPID_LIST erinfo = new TPPID_LIST();

            // A zero-initialized TPPID_LIST is marshalled into the block before the call.
            save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erinfo));
            Marshal.StructureToPtr(erinfo, save.erptr, false);

            IntPtr save_ptr = DshLib.save_attr(save);
			
            int status = prilavel_api.GemSendS7F19(eqid, save.erptr, cback_s7f19, save_ptr);

            // A negative status frees the result block and handle here; callback_S7F19 frees the
            // same two, so only one path may run per send.
            if (status < 0)
            {
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(save_ptr);
            }

            return status;
        }

        private static prilavel_api.CallbackS7F19Ptr cback_s7f19 =
            new prilavel_api.CallbackS7F19Ptr(callback_S7F19);
        static int callback_S7F19(int eqid, int end_status, ref TPPID_LIST einfo, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F19_attr_save save = (TS7F19_attr_save)DshLib.load_attr(save_ptr);

            save.list.clear();

            // The native strings are read, and the native list released, only when count is
            // positive; for count 3, three pointers are copied from ppid_list and three strings
            // are added in order.
            if (einfo.count > 0)
            {
                IntPtr[] wk = new IntPtr[einfo.count];
                Marshal.Copy(einfo.ppid_list, wk, 0, einfo.count);
                for (int i = 0; i < einfo.count; ++i)
                {
                    save.list.add(Marshal.PtrToStringAnsi(wk[i]));
                }
                dsh_lib.DshFreeTPPID_LIST(ref einfo);
            }

            // The user callback runs whatever end_status is, with the list holding whatever
            // entries came back.
            save.callback(eqid, end_status, ref save.list, save.upara);
            Marshal.FreeCoTaskMem(save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

		/* **********************************************************
		 * Ｓ７Ｆ１９　ＥＱのＰＰＩＤインデックスを要求する、待ちになる
		 * **********************************************************/
        public int send_wait(ref PrilavelStrList id_list)
        {
            id_list.clear();
            TPPID_LIST einfo = new TPPID_LIST();
			int status = prilavel_api.GemSendS7F19(eqid, ref einfo, null, IntPtr.Zero);
            // Only a zero status is treated as carrying a result; any other value returns with
            // id_list still empty.
            if (status == 0)
            {
                if (einfo.count > 0)
                {
                    IntPtr[] wk = new IntPtr[einfo.count];
                    Marshal.Copy(einfo.ppid_list, wk, 0, einfo.count);
                    for (int i = 0; i < einfo.count; ++i)
                    {
                        id_list.add(Marshal.PtrToStringAnsi(wk[i]));
                    }
                    dsh_lib.DshFreeTPPID_LIST(ref einfo);
                }
            }
			return status;
        }
    }
}
