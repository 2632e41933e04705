/*
 * Sends an S7F3 process program transfer built from the instance's pp_class through
 * prilavel_api.GemSendS7F3, with a completion callback (send, send_S7F3) or without one
 * (send_wait). Both paths first convert pp_class into a native TPP_INFO with prepare, then release
 * it with dsh_lib.DshFreeTPP_INFO once the send call returns. The callback path stores the
 * caller's callback and upara in an unmanaged block; the static callback_S7F3 unpacks it, forwards
 * ackc7 and frees it. Dispose disposes and drops pp_class, after which both send paths return -1;
 * lifecycle events are logged to PrilavelDebug under 154.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /**
    \brief S7F3 送信用クラス
                Provides for transfer of a process program
    
    - 応答
      - S7F4　プロセスプログラム受信完了(ACKC7)
    
    - 装置->ホスト
      - S7F3　プロセスプログラム送信
        - S7F3トランザクション：あり
        - ppid : プロセスプログラム名

    \note
      - [GEM_SetuUp: S7F3]
      - [TraceNo: 154]
    */
    public class PrilavelS7F3Send:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(3)
        //----------------------------------------
        // 機器ID
        // 他の機器からのレスポンスを受け取るときに、機器を特定するために使用
        // 機器数が１の場合は、０を指定することにより、機器を意識しなくてもよい
        public int eqid=0;

        // PP情報
        public ProcessProgram pp_class;

        //----------------------------------------
        // private
        //----------------------------------------
        private bool disposed=false;
        /// <summary>
        /// Overwritten by every send_S7F3 call; each pending send still frees its own block,
        /// because callback_S7F3 uses the pointer passed back to it rather than this field.
        /// </summary>
        private IntPtr save_ptr;
        
        /// <summary>
        /// Reused across sends: StructureToPtr copies its current values into each new block, so
        /// changing it for a later send does not alter a block already handed to native code.
        /// </summary>
        private TS7F3_para_save save=new TS7F3_para_save();

        // constructor
        public PrilavelS7F3Send()
        {
            pp_class=new ProcessProgram();
            new_up();
        }
        // constructor
        public PrilavelS7F3Send(ref ProcessProgram pclass)
        {
            pp_class=new ProcessProgram();
            // pclass is copied into a fresh ProcessProgram through its copy method rather than
            // stored by reference, and this object disposes that copy in Dispose.
            pclass.copy(ref pp_class);
            new_up();
        }
        // constructor 
        public PrilavelS7F3Send(int eqid)
        {
            this.eqid=eqid;
            pp_class=new ProcessProgram();
            new_up();
        }
        // constructor 
        public PrilavelS7F3Send(int eqid,ref ProcessProgram pclass)
        {
            pp_class=new ProcessProgram();
            this.eqid=eqid;
            pclass.copy(ref pp_class);
            new_up();
        }
        // destructor
        ~PrilavelS7F3Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(154,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                // Nulling pp_class is what makes send_S7F3 and send_wait return -1 after disposal.
                if(pp_class!=null) pp_class.Dispose();
                pp_class=null;
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(154,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(154,1);
        }

        /**
        \brief 
            S7F3 class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(154);
        }
        /**
        \brief
            S7F3 class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(154,ref nc,ref dc,ref fc);
        }

        /**
        \brief
            PP情報を設定する
        \param info (IN)
            ProcessProgram class
        \return 
        \note 
        \sa
        */
        public void set_ppinfo(ref ProcessProgram info)
        {
            // Only ppid and ppbody are taken from info, and they are assigned into the existing
            // pp_class, so calling this after Dispose, when pp_class is null, throws
            // NullReferenceException.
            pp_class.ppid=info.ppid;
            pp_class.ppbody=info.ppbody;
        }
        
        /*****************************************************************************/
        // 送信
        //
        // コールバック関数あり
        //
        public int send(ref int ackc7, PrilavelCallback.callback_s7f3 callback, uint upara)
        {
            return(send_S7F3(ref ackc7, callback, upara));
        }

        // コールバック関数あり
        public int send_S7F3(ref int ackc7, PrilavelCallback.callback_s7f3 callback, uint upara)
        {
            if(pp_class==null) return(-1);

            // コールバック情報
            save.callback=callback;
            save.upara=upara;

            // unmanagedメモリを確保する
            save_ptr=Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            // unmanaged領域にデータをコピー
            Marshal.StructureToPtr(save, save_ptr, false);
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            // PP情報変換
            TPP_INFO ppptr=new TPP_INFO();
            // prepare fills ppptr from pp_class; a negative result is returned as is and
            // GemSendS7F3 is not called.
            int status=pp_class.prepare(ref ppptr);
            if(status<0){
                return status;
            }
            
            // 送信
            status=prilavel_api.GemSendS7F3(eqid,ref ppptr, ref ackc7, cback_s7f3, save_ptr);
            // 確保されたunmanagedメモリを開放する
            dsh_lib.DshFreeTPP_INFO(ref ppptr);
            
            // ppptr has already been released with DshFreeTPP_INFO at this point whatever the
            // status, so only the callback block remains to clean up on failure.
            if(status<0){
                // 送信エラーなら、送信コールバック関数は呼ばれないので、ここで消す
                DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(save_ptr);
            }
            return(status);
        }

        /// <summary>
        /// Static so the delegate passed to native code stays reachable while sends are pending.
        /// </summary>
        private static prilavel_api.CallbackS7F3Ptr cback_s7f3=new prilavel_api.CallbackS7F3Ptr(callback_S7F3);
        private static int callback_S7F3(int eqid,int end_status,ref int ackc7, IntPtr save_ptr)
        {
            // unmanaged領域からデータを取り出す
            TS7F3_para_save save=(TS7F3_para_save) Marshal.PtrToStructure(save_ptr, typeof(TS7F3_para_save));

            // コールバック関数を呼ぶ
            save.callback(eqid,end_status,ref ackc7,save.upara);

            // 送信時のコールバック関数通知が終了したので、unmanagedメモリを開放する
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS7F3_para_save))));
            Marshal.FreeCoTaskMem(save_ptr);

            return(0);
        }

        /*****************************************************************************/
        // 送信
        //
        // コールバック関数なし
        //
        public int send_wait(ref int ackc7)
        {
            if(pp_class==null) return(-1);

            // PP情報変換
            TPP_INFO ppptr=new TPP_INFO();
            int status=pp_class.prepare(ref ppptr);
            if(status<0){
                return status;
            }
            
            // 送信
            status=prilavel_api.GemSendS7F3(eqid,ref ppptr, ref ackc7,(prilavel_api.CallbackS7F3Ptr)null,IntPtr.Zero);
            // 確保されたunmanagedメモリを開放する
            dsh_lib.DshFreeTPP_INFO(ref ppptr);
            
            return(status);
        }

        public struct TS7F3_para_save {
            public uint upara;
            public PrilavelCallback.callback_s7f3 callback;
        }
    }
}
