/*
 * Builds and sends the S7F24 reply for a received transaction. response packs one acknowledge
 * value into a reused message buffer, hands it to dsh_lib under the given transaction id, then
 * calls DshEngine.wait_rsp_sent for that id. Construction, Dispose and finalization each log under
 * the same trace number through PrilavelDebug.
 */
using System;

namespace ObdeLia
/*
		FormattedProgramAckResponse					このクラスのインスタンスを複数作りたい場合に作成する
		FormattedProgramAckResponse new()				コンストラクタ
									eqid	装置ＩＤ
		FormattedProgramAckResponse free()				デストラクタ
		int response(trid, ackc7)					Ｓ７Ｆ２４ ＦＰＰＩＤ情報送出の応答

*/
{
    public class FormattedProgramAckResponse : IDisposable
    {
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private DshMessage prmsg = new DshMessage();
        /// <summary>
        /// Backing store for the outgoing message; its 34-byte size is passed alongside it to
        /// DshSetupMsgForSend, so the two must be changed together.
        /// </summary>
        private byte[] text_ptr = new byte[34];
        private bool disposed = false;

        public FormattedProgramAckResponse()
        {
            new_up(); 
        }
        public FormattedProgramAckResponse(int eqid)
        {
            this.eqid = eqid;
            new_up(); 
        }
        ~FormattedProgramAckResponse()
        {
            Dispose();
            PrilavelDebug.OutLogN(183, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//FormattedProgramAckResponse Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(183, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(183, 1);
		}

		/* **********************************************************
		 * Ｓ７Ｆ２４ ＦＰＰＩＤ情報送出の応答
		 * **********************************************************/
        public int response(uint trid, int ackc7)
        {
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 24,
				       0, text_ptr, 34);
            
		    HSMS.D_PutItem(ref prmsg, 8, ref ackc7, 1);
		    
		    // The caller gets the status from DshResponseSxFy; the result of the following
		    // wait_rsp_sent is not used.
		    int status = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
		    return status;
        }
    }
}
