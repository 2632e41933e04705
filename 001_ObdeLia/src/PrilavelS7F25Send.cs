/*
 * The program id comes from the fppid field, which a constructor, set_fppid or the overloads that
 * take an id can set; the result lands in a PrilavelFPP the caller supplies. send_S7F25 saves that
 * object, the callback and the user value in a struct passed whole to DshLib.save_attr. It
 * allocates an unmanaged TFPP_INFO for the reply and calls GemSendS7F25 with the static callback.
 * The callback loads the struct, fills the saved PrilavelFPP through setup_info, calls the user
 * delegate and frees the reply block and handle. send_wait does the same fill only on a zero
 * status.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		PrilavelS7F25Send							このクラスのインスタンスを複数作りたい場合に作成する
		pPrilavelS7F25Send new()						コンストラクタ
									eqid		装置ＩＤ
		TS7F25Send free()						デストラクタ
		void set_fppid(fppid)						引数ＩＤのＦＢＩＤコピー
		int Send(char *fppid, fpp_class, callback, upara)		Ｓ７Ｆ２５送信　要求、オーバロード
		int send_S7F25(char *fppid, fpp_class, callback, upara)		Ｓ７Ｆ２５送信　要求
		int Send(fpp_class, callback, upara)				Ｓ７Ｆ２５送信　要求、オーバロード
		int send_S7F25(fpp_class, callback, upara)			Ｓ７Ｆ２５送信　要求
		int send_wait(char *fppid, fpp_class)				Ｓ７Ｆ２５送信　要求、待ち指示
		int send_wait(fpp_class)					Ｓ７Ｆ２５送信　要求、待ち指示

*/
{
    /// <summary>
    /// Requests a formatted process program with S7F25 and fills the caller's PrilavelFPP with the
    /// result.
    /// </summary>
    public class PrilavelS7F25Send : IDisposable
    {
        /* 引数保存構造体 */
        public struct TS7F25_attr_save      
        {
            public PrilavelFPP erinfo;
            public uint upara;
            public PrilavelCallback.callback_s7f25 callback;
            public IntPtr erptr;
        }
        
        /// <summary>
        /// Id sent by every send path; the overloads without an fppid argument use whatever this
        /// holds, including null when no constructor or set_fppid call has set it.
        /// </summary>
        public string fppid;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;

        public PrilavelS7F25Send()
        {
            new_up(); 
        }
        public PrilavelS7F25Send(string fppid)
        {
            this.fppid = fppid;
            new_up(); 
        }
        public PrilavelS7F25Send(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        public PrilavelS7F25Send(int eqid, string fppid)
        {
            this.eqid = eqid;
            this.fppid = fppid;
            new_up(); 
        }
        ~PrilavelS7F25Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(184, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F25Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(184, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(184, 1);
		}

        /* **********************************************************
		 * 引数ＩＤのＦＢＩＤコピー
		 * **********************************************************/
        public void set_fppid(string fppid)
		{
			this.fppid = fppid;
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求、オーバロード
		 * **********************************************************/
        public int Send(string fppid, ref PrilavelFPP fpp_class, PrilavelCallback.callback_s7f25 callback, uint upara)
		{
			return send_S7F25(fppid, ref fpp_class, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求
		 * **********************************************************/
        public int send_S7F25(string fppid, ref PrilavelFPP fpp_class, PrilavelCallback.callback_s7f25 callback, uint upara)
		{
			this.fppid = fppid;
			return send_S7F25(ref fpp_class, callback, upara);
		}
        
		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求、オーバロード
		 * **********************************************************/
        public int Send(ref PrilavelFPP fpp_class, PrilavelCallback.callback_s7f25 callback, uint upara)
		{
			return send_S7F25(ref fpp_class, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求
		 * **********************************************************/
        public int send_S7F25(ref PrilavelFPP fpp_class, PrilavelCallback.callback_s7f25 callback, uint upara)
        {
            TS7F25_attr_save save = new TS7F25_attr_save();

            /* パラメータ保存 */
            save.callback = callback;
            save.upara    = upara;
            // The caller's PrilavelFPP is kept in the saved struct so callback_S7F25 can fill it
            // and pass it to the user delegate.
            save.erinfo   = fpp_class;

            /* 受けたメッセージ分のエラー情報構造体を確保 */
            TFPP_INFO einfo = new TFPP_INFO();
            // Result block given to the library, initialized from a default TFPP_INFO; it rides in
            // the saved struct so the callback can free it.
            save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(einfo));
            Marshal.StructureToPtr(einfo, save.erptr, false);

            IntPtr save_ptr = DshLib.save_attr(save);

			int status = prilavel_api.GemSendS7F25(eqid, fppid, save.erptr, cback_s7f25, save_ptr);

            // A negative status frees the result block and handle here; callback_S7F25 frees the
            // same two on the other path, so only one of them may run for a send.
            if (status < 0)
            {
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(save_ptr);
            }

            return status;
        }

        private static prilavel_api.CallbackS7F25Ptr cback_s7f25 =
            new prilavel_api.CallbackS7F25Ptr(callback_S7F25);
        static int callback_S7F25(int eqid, int end_status, ref TFPP_INFO einfo, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F25_attr_save save = (TS7F25_attr_save)DshLib.load_attr(save_ptr);

            // Any non-negative end_status fills erinfo from the reply; a negative one passes
            // erinfo to the user unchanged.
            if (end_status >= 0)
            {
                save.erinfo.setup_info(ref einfo);
            }

            save.callback(eqid, end_status, ref save.erinfo, save.upara);
			// The reply structure is released only when end_status is exactly 0, and only after
			// the user delegate has returned.
			if (end_status == 0) dsh_lib.DshFreeTFPP_INFO(ref einfo);
			
            Marshal.FreeCoTaskMem(save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }

		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求、待ち指示
		 * **********************************************************/
        public int send_wait(string fppid, ref PrilavelFPP fpp_class)
        {
            this.fppid = fppid;
            return send_wait(ref fpp_class);
        }
        
		/* **********************************************************
		 * Ｓ７Ｆ２５送信　要求、待ち指示
		 * **********************************************************/
        public int send_wait(ref PrilavelFPP fpp_class)
	    {
            TFPP_INFO einfo = new TFPP_INFO();
			int status = prilavel_api.GemSendS7F25(eqid, fppid, ref einfo, null, IntPtr.Zero);
			// Only a zero status fills fpp_class and frees einfo; any other value leaves fpp_class
			// as it was.
			if (status == 0)
			{
                fpp_class.setup_info(ref einfo);
				dsh_lib.DshFreeTFPP_INFO(ref einfo);
            }
			return status;
		}
	}
}
