/*
 * The program to send is held in fpp_class. It is filled by copying from another PrilavelFPP
 * through a constructor or set_ppinfo, or built from an fppid by the Send and send_wait overloads
 * that take one. send_S7F23 turns fpp_class into a TFPP_INFO with prepare_set, sends it with
 * GemSendS7F23 and frees it at once. The callback and user value travel in an unmanaged block with
 * a trailing attribute handle, which the static callback or a failure path frees. Dispose disposes
 * fpp_class and sets it to null.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
/*
		PrilavelS7F23Send							このクラスのインスタンスを複数作りたい場合に作成する
		pPrilavelS7F23Send new()						コンストラクタ
									fppcl		ＦＰＰＩＤクラス、オーバロード（３種、ルートオブジェクト）
									eqid		装置ＩＤ
		TS7F23Send free()						デストラクタ
		void set_ppinfo(*info)						ＰＰＩＤ情報のコピー
		int Send(ppid, ack, cb, upara)					Ｓ７Ｆ２３送信、オーバロード（ルートオブジェクト）
		int Send(ack, cb, upara)					Ｓ７Ｆ２３送信、オーバロード（ルートオブジェクト）
		int send_S7F23(ack, cb, upara)					Ｓ７Ｆ２３送信（ルートオブジェクト）
		int send_wait(ppid, ack)					Ｓ７Ｆ２３送信、待ち指示（ルートオブジェクト）
		int send_wait(ack)						Ｓ７Ｆ２３送信、待ち指示（ルートオブジェクト）

*/
{
    /// <summary>
    /// Sends a formatted process program with S7F23, built from the PrilavelFPP held in fpp_class.
    /// </summary>
    public class PrilavelS7F23Send : IDisposable
    {
        /* 引数保存構造体 */
        public struct TS7F23_para_save
        {
            public uint upara;
            public PrilavelCallback.callback_s7f23 callback;
        }

        public PrilavelFPP fpp_class;
        private IntPtr save_ptr;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private bool disposed = false;
        /// <summary>
        /// save and save_ptr are instance fields rewritten on every asynchronous send; each call
        /// passes its own new block to the library, so these fields only describe the most recent
        /// send.
        /// </summary>
        private TS7F23_para_save save = new TS7F23_para_save ();

        public PrilavelS7F23Send()
        {
            fpp_class = new PrilavelFPP();
            new_up(); 
        }
        public PrilavelS7F23Send(ref PrilavelFPP pclass)
        {
            fpp_class = new PrilavelFPP();
            // fpp_class starts as a new PrilavelFPP and is passed by ref to pclass.copy, which
            // fills it.
            pclass.copy(ref fpp_class);
            new_up(); 
        }
        public PrilavelS7F23Send(int eqid)
        {
            this.eqid = eqid;
            fpp_class = new PrilavelFPP();
            new_up(); 
        }
        public PrilavelS7F23Send(int eqid, ref PrilavelFPP pclass)
        {
            this.eqid = eqid;
            fpp_class = new PrilavelFPP();
            pclass.copy(ref fpp_class);
            new_up(); 
        }
        ~PrilavelS7F23Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(182, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
                if (fpp_class != null) fpp_class.Dispose();
                fpp_class = null;
                
				//PrilavelS7F23Send Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(182, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(182, 1);
		}

		/* **********************************************************
		 * ＰＰＩＤ情報のコピー
		 * **********************************************************/
        public void set_ppinfo(ref PrilavelFPP info)
		{
            // Recreates fpp_class when Dispose has set it to null, so the object can be refilled
            // after disposal.
            if (fpp_class == null) fpp_class = new PrilavelFPP();
            info.copy(ref fpp_class);
		}
		
		/* **********************************************************
		 * ＰＰＩＤ情報のコピー、オーバロード
		 * **********************************************************/
        public void set_ppinfo(PrilavelFPP info)
		{
            if (fpp_class == null) fpp_class = new PrilavelFPP();
            info.copy(ref fpp_class);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２３送信、オーバロード（ルートオブジェクト）
		 * **********************************************************/
        public int Send(string fppid, ref int ackc7, PrilavelCallback.callback_s7f23 callback, uint upara)
		{
        	PrilavelFPP pp = new PrilavelFPP(fppid);
            // If the PrilavelFPP built from fppid comes out with an empty fppid, the send fails
            // with -1 before anything is allocated.
            if (pp.fppid == "") return -1;
            set_ppinfo(ref pp);
            // The temporary object is disposed once its contents are copied into fpp_class.
            pp.Dispose();
			return send_S7F23(ref ackc7, callback, upara);
		}
    
        /* **********************************************************
		 * Ｓ７Ｆ２３送信、オーバロード（ルートオブジェクト）
		 * **********************************************************/
        public int Send(ref int ackc7, PrilavelCallback.callback_s7f23 callback, uint upara)
		{
        	return send_S7F23(ref ackc7, callback, upara);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２３送信（ルートオブジェクト）
		 * **********************************************************/
        public int send_S7F23(ref int ackc7, PrilavelCallback.callback_s7f23 callback, uint upara)
        {
		    // Returns -1 before any allocation when fpp_class is null, as it is after Dispose.
		    if (fpp_class == null) return -1;
		    
		    save.callback = callback;
		    save.upara    = upara;
		    
            save_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            Marshal.StructureToPtr(save, save_ptr, false);
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));
            
            TFPP_INFO info = new TFPP_INFO();

		    /* 提言オブジェクトからＦＰＰＩＤ構造体にコピー */
            int status = fpp_class.prepare_set(ref info);
            // If prepare_set fails the send never happens, so the handle and block allocated above
            // are released here before its status is returned.
            if (status < 0)
            {
                DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(save_ptr);
                return status;
            }
            
			status = prilavel_api.GemSendS7F23(eqid, ref info, ref ackc7, cback_s7f23, save_ptr);
            // info is freed straight after the call whatever the status, so GemSendS7F23 must be
            // done with it when it returns.
            dsh_lib.DshFreeTFPP_INFO(ref info);
            // A negative status frees the handle and block here; callback_S7F23 frees the same
            // pair, so only one path may run per send.
            if (status < 0) { DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save))); Marshal.FreeCoTaskMem(save_ptr); }
            return status;
        }

        private static prilavel_api.CallbackS7F23Ptr cback_s7f23 = 
            new prilavel_api.CallbackS7F23Ptr(callback_S7F23);
        static int callback_S7F23(int eqid, int end_status, ref int ackc7, IntPtr save_ptr)
        {
            /* Marshalling Structure */
            TS7F23_para_save save = (TS7F23_para_save)Marshal.PtrToStructure(save_ptr, typeof(TS7F23_para_save));
            // Passes the acknowledge from the reply to the user delegate, then frees the handle at
            // offset SizeOf(TS7F23_para_save) and the block.
            save.callback(eqid, end_status, ref ackc7, save.upara);
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS7F23_para_save))));
            Marshal.FreeCoTaskMem(save_ptr);
            return 0;
        }

		/* **********************************************************
		 * Ｓ７Ｆ２３送信、待ち指示（ルートオブジェクト）
		 * **********************************************************/
        public int send_wait(string fppid, ref int ackc7)
        {
        	PrilavelFPP pp = new PrilavelFPP(fppid);
            if (pp.fppid == "") return -1;
            set_ppinfo(ref pp);
            pp.Dispose();
			return send_wait(ref ackc7);
        }
        
		/* **********************************************************
		 * Ｓ７Ｆ２３送信、待ち指示（ルートオブジェクト）
		 * **********************************************************/
        public int send_wait(ref int ackc7)
        {
            TFPP_INFO info = new TFPP_INFO();
		    /* 提言オブジェクトからＦＰＰＩＤ構造体にコピー */
            int status = fpp_class.prepare_set(ref info);
            if (status < 0) return status;
            
			status = prilavel_api.GemSendS7F23(eqid, ref info, ref ackc7, null, IntPtr.Zero);
            dsh_lib.DshFreeTFPP_INFO(ref info);

			return status;
        }
    }
}
