/*
 * Answers an S7F26 request by looking up the equipment's formatted program for a given id and
 * sending it back under the request's transaction id. response encodes the program it finds into a
 * reused 64 KB buffer. When the lookup or the encoding fails, it puts a placeholder item set there
 * instead. It then sends, waits for the send and frees the lookup structure.
 */
using System;

namespace ObdeLia
/*
		FormattedProgramResponse					このクラスのインスタンスを複数作りたい場合に作成する
		FormattedProgramResponse new()					コンストラクタ
		FormattedProgramResponse free()					デストラクタ
		int response(trid, char *fppid) 				Ｓ７Ｆ２６送信　応答

*/
{
    public class FormattedProgramResponse : IDisposable
    {
        public PrilavelFPP fpp_class;
        public int eqid = 0;	/* この変数は自発的に設定しないこと */
        private DshMessage prmsg = new DshMessage();
        private byte[] text_ptr = new byte[65536];	/* 全部送るので大きめにとる */
        private bool disposed = false;

        public FormattedProgramResponse()
        {
            new_up(); 
        }
        ~FormattedProgramResponse()
        {
            Dispose();
            PrilavelDebug.OutLogN(187, -1);
        }
		
	    /// <summary>
		/// 関連リソースをすべて破棄
		/// </summary>
		public void Dispose()
		{
			if (!disposed)
			{
				//FormattedProgramResponse Disposeメソッドが呼ばれると
				//対象オブジェクトのすべてのリソースが破棄される。
				//明示的に呼ばれたときは、Finalizeメソッドを
				//呼び出す必要がないのでGCに再生不要を伝える
				GC.SuppressFinalize(this);
				disposed = true;
				PrilavelDebug.OutLogN(187, 0);
			}
		}
        
		private void new_up()
        {
			PrilavelDebug.OutLogN(187, 1);
		}

		/* **********************************************************
		 * Ｓ７Ｆ２６送信　応答
		 * **********************************************************/
        public int response(uint trid, string fppid)
        {
            TFPP_INFO fppinfo = new TFPP_INFO();
			int status = 0;
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 26,
				       0, text_ptr, 65536);
            
        /* ＰＰＩＤをキーに装置のＦＰＰ情報を取得 */
            status = prilavel_api.GemGetFppInfo(eqid, fppid, ref fppinfo);
            // Encoding runs only when the lookup returned a non-negative status; either failure
            // leaves status negative and falls into the placeholder branch.
            if(status >= 0) status = dsh_lib.DshEncodeFpp(ref prmsg, ref fppinfo);
        
        /* エラーが発生した場合に、正常時と同じＦＰＰ構造を返すためのＳＥＣＳ−Ⅱ化 */
            if(status < 0){
				HSMS.D_PutItem(ref prmsg, 0, System.IntPtr.Zero, 4);
				// The placeholder echoes the requested fppid, with its length taken from
				// GetStrByteLength, between empty items.
				HSMS.D_PutItem(ref prmsg, 16, fppid, DshLib.GetStrByteLength(fppid));
				HSMS.D_PutItem(ref prmsg, 16, "", 0);
				HSMS.D_PutItem(ref prmsg, 16, "", 0);
				HSMS.D_PutItem(ref prmsg, 0, "", 0);
			}
            
        /* ＦＰＰ構造体送出 */
			status = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);
            DshEngine.wait_rsp_sent(trid);
			dsh_lib.DshFreeTFPP_INFO(ref fppinfo);
			return status;
        }
    }
}
