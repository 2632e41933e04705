using System;

namespace ObdeLia
{
    /**
    \brief S7F28 送信応答用クラス
    
    - DsPC->ホスト
      - S7F28　応答(ヘッダのみ)

    \note
      - [TraceNo: 185]
    */
    public class Stream7Function28Response:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(28)
        //----------------------------------------
        // 機器ID
        // 他の機器からのレスポンスを受け取るときに、機器を特定するために使用
        // 機器数が１の場合は、０を指定することにより、機器を意識しなくてもよい
        public int eqid;

        //----------------------------------------
        // private
        //----------------------------------------
        private DshMessage prmsg=new DshMessage();
        /// <summary>
        /// The 32-byte buffer is the message text area handed to the setup call with the same
        /// length; the reply carries only a header, so nothing is written into it here.
        /// </summary>
        private byte[] text_ptr=new byte[32];
        private bool disposed=false;

        // constructor
        public Stream7Function28Response()
        {
            // Every constructor logs a creation count under trace number 185, which Dispose and
            // the finalizer balance with their own counts.
            new_up();
        }
        // constructor 
        public Stream7Function28Response(int eqid)
        {
            this.eqid=eqid;
            new_up();
        }
        // destructor
        ~Stream7Function28Response()
        {
            // The finalizer runs Dispose first so that the disposed count is logged before the
            // finalize count.
            Dispose();
            PrilavelDebug.OutLogN(185,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                // SuppressFinalize runs only on the first Dispose, so an explicitly disposed
                // object never logs the -1 finalize count.
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(185,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(185,1);
        }

        /**
        \brief 
            S7F28 class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(185);
        }
        /**
        \brief
            S7F28 class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            // The three ref counters are filled by the debug module for trace 185; the meaning of
            // each counter is defined there.
            return PrilavelDebug.get_trace_count(185,ref nc,ref dc,ref fc);
        }

        /**
        \brief 
            S7F28送信応答処理
        \param trid (IN)
            応答時の端末ブロック番号
            0:共通(レスポンス要求回線へ送信する)
        \return int
            送信系エラーコード
        \note 
        \sa
        */
        public int response(uint trid)
        {
            // レスポンスメッセージを作る
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 28, 0, text_ptr, 32);

            // レスポンスルーチンを呼ぶ
            int ret = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);
            
            // The method blocks until the response on this trid has been sent, so the buffer and
            // message stay in use until that point.
            DshEngine.wait_rsp_sent(trid);
            
            // The result comes from the response call; the wait above does not change it.
            return ret;
        }
    }
}
