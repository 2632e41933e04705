using System;

namespace ObdeLia
{
    /**
    \brief S7F6 送信応答用クラス
    
    - DsPC->ホスト
      - S7F6　要求プロセスプログラム送信
    \note
      - [TraceNo: 186]
    */
    public class PrilavelS7F6Response:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(6)
        //----------------------------------------
        // 機器ID
        // 他の機器からのレスポンスを受け取るときに、機器を特定するために使用
        // 機器数が１の場合は、０を指定することにより、機器を意識しなくてもよい
        public int eqid=0;
        // プロセスプログラム名
        public string ppid="";
        /// <summary>
        /// Defaults are empty strings, so a response without arguments sends two zero-length ASCII
        /// items.
        /// </summary>
        public string ppbody="";

        //----------------------------------------
        // private
        //----------------------------------------
        private DshMessage prmsg=new DshMessage();
        /// <summary>
        /// The 64 KiB text buffer limits how much ppid plus ppbody can be encoded; it matches the
        /// length passed to the setup call.
        /// </summary>
        private byte[] text_ptr=new byte[65536];
        private bool disposed=false;

        // constructor 
        public PrilavelS7F6Response(int eqid)
        {
            this.eqid=eqid;
            // Logs a creation count under trace 186.
            new_up();
        }
        // constructor
        public PrilavelS7F6Response()
        {
            new_up();
        }
        // destructor
        ~PrilavelS7F6Response()
        {
            Dispose();
            PrilavelDebug.OutLogN(186,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(186,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(186,1);
        }

        /**
        \brief 
            S7F6送信応答処理
        \param trid (IN)
            応答時の端末ブロック番号
            0:共通(レスポンス要求回線へ送信する)
        \param ppid
        \param ppbody
        \return int
            送信系エラーコード
        \note 
        \sa
        */
        public int response(uint trid,string ppid,string ppbody)
        {
            // The given strings are stored in the fields, so later calls to response(trid) resend
            // them.
            this.ppid=ppid;
            this.ppbody=ppbody;
            return(response(trid));
        }
        /**
        \brief 
            S7F6送信応答処理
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

            // <L 2
            //     <A'ID'>
            //     <A'PPBODY'>
            // >
            dsh_lib.DshSetupMsgForSend(ref prmsg, 7, 6, 0, text_ptr, 65536);

            // Format code 0 with count 2 opens a list of two items; the next two puts must follow
            // it in this order.
            HSMS.D_PutItem(ref prmsg,0, IntPtr.Zero,2);
            // Format code 16 writes an ASCII item, and its length is the string's byte length, not
            // its character count.
            HSMS.D_PutItem(ref prmsg,16, this.ppid,DshLib.GetStrByteLength(this.ppid));
            HSMS.D_PutItem(ref prmsg,16, this.ppbody,DshLib.GetStrByteLength(this.ppbody));

            // レスポンスルーチンを呼ぶ
            int ret = dsh_lib.DshResponseSxFy(eqid, trid, ref prmsg, callback_def.cback_rsp);

            // Wait For Msg Send Complete
            DshEngine.wait_rsp_sent(trid);
            
            // This returns after the send-complete wait.
            return ret;
        }
    }
}
