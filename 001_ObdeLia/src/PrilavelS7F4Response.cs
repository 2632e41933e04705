using System;

namespace ObdeLia
{
    /**
    \brief S7F4 送信応答用クラス
    
    - DsPC->ホスト
      - S7F4　プロセスプログラム受信完了
        - ACKC7
    \note
      - [TraceNo: 155]
    */
    public class PrilavelS7F4Response:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(4)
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
        /// 34 bytes of text leave room for the header plus the single ACKC7 item.
        /// </summary>
        private byte[] text_ptr=new byte[34];
        private bool disposed=false;

        // constructor
        public PrilavelS7F4Response()
        {
            // Logs a creation count under trace 155.
            new_up();
        }
        // constructor 
        public PrilavelS7F4Response(int eqid)
        {
            this.eqid=eqid;
            new_up();
        }
        // destructor
        ~PrilavelS7F4Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(155,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(155,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(155,1);
        }

        /**
        \brief 
            S7F4 class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(155);
        }
        /**
        \brief
            S7F4 class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(155,ref nc,ref dc,ref fc);
        }

        /**
        \brief 
            S7F4送信応答処理
        \param trid (IN)
            応答時の端末ブロック番号
            0:共通(レスポンス要求回線へ送信する)
        \param ackc7
            ACKC7
        \return int
            送信系エラーコード
        \note 
        \sa
        */
        public int response(uint trid,int ackc7)
        {
            // レスポンスメッセージを作る

            // <B ACKC7>
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 4, 0, text_ptr, 34);
            // Format code 8 with a count of 1 writes ACKC7 as a single item, matching the <B
            // ACKC7> layout noted above.
            HSMS.D_PutItem(ref prmsg,8, ref ackc7,1);

            // レスポンスルーチンを呼ぶ
            int ret = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Wait For Msg Send Complete
            DshEngine.wait_rsp_sent(trid);
            
            // The send has completed by the time this value is returned.
            return ret;
        }
    }
}
