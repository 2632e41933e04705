/*
 * Sends the S7F2 reply carrying a single grant value for a received transaction. response sets up
 * a reused 32-byte buffer as the message, puts the grant in and sends it through dsh_lib under the
 * given transaction id. It then calls DshEngine.wait_rsp_sent for that id. Object creation,
 * disposal and finalization are logged under one trace number, and reset_count and get_trace_count
 * count them under the same number.
 */
using System;

namespace ObdeLia
/*
		TS7F2Response						このクラスのインスタンスを複数作りたい場合に作成する
		pPrilavelS7F2Response new()					コンストラクタ
									eqid	装置ＩＤ
		TPrilavelS7F2Res free()					デストラクタ
		void reset_count()					オブジェクトのカウンタをリセットする
		void get_trace_count()					オブジェクトのトレースカウンタを取得する
		int response(trid, ppgnt)				Ｓ７Ｆ２　レシピパラメータ要求の応答

*/
{
    public class PrilavelS7F2Response : IDisposable
    {
        /// <summary>
        /// No initializer here, so the default constructor leaves it at 0, like eqid in the other
        /// classes.
        /// </summary>
        public int eqid;
        private DshMessage prmsg = new DshMessage();
        /// <summary>
        /// Passed with its length of 32 to DshSetupMsgForSend; the two values must change together.
        /// </summary>
        private byte[] text_ptr = new byte[32];
        private bool disposed = false;

        public PrilavelS7F2Response()
        {
            new_up(); 
        }
        public PrilavelS7F2Response(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        ~PrilavelS7F2Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(153, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//PrilavelS7F2Response Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(153, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(153, 1);
		}

        /* **********************************************************
		 * オブジェクトのカウンタをリセットする
		 * **********************************************************/
        public static void reset_count()
		{
            PrilavelDebug.reset_trace_count(153);
		}
		
		/* **********************************************************
		 * オブジェクトのトレースカウンタを取得する
		 * **********************************************************/
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
		{
			return PrilavelDebug.get_trace_count(153,
			                                ref nc, ref dc, ref fc);
		}
		
		/* **********************************************************
		 * Ｓ７Ｆ２　レシピパラメータ要求の応答
		 * **********************************************************/
        public int response(uint trid, int ppgnt)
        {
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 2,
				       0, text_ptr, 32);
            
		    HSMS.D_PutItem(ref prmsg, 8, ref ppgnt, 1);
		    // The returned status is the one from DshResponseSxFy; the outcome of the following
		    // wait is not returned.
		    int status = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
		    return status;
        }
    }
}
