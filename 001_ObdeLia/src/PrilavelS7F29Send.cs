/*
 * Sends an S7F29 request carrying a length through prilavel_api.GemSendS7F29, either with a
 * completion callback (send, send_S7F29) or without one (send_wait). On the callback path
 * send_S7F29 copies the caller's callback and upara into an unmanaged block and passes the block
 * pointer to the native send. The static callback_S7F29 later unpacks that block, calls the
 * caller's callback with the end status and ppgnt, and frees the block. Constructors, Dispose and
 * the finalizer each report to PrilavelDebug.OutLogN under 152, and the static counter methods
 * reset or read that same entry.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /**
    \brief S7F29 送信用クラス
    
    - 装置->ホスト
      - S7F29　プロセスプログラム照会
        - S7F29トランザクション：あり
        - length : プロセスプログラム長
    
    - 応答
      - S7F30　PPGNT

    \note
      - [TraceNo: 152]
    */
    public class PrilavelS7F29Send:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(29)
        //----------------------------------------
        public string id;
        // 機器ID
        // 他の機器からのレスポンスを受け取るときに、機器を特定するために使用
        // 機器数が１の場合は、０を指定することにより、機器を意識しなくてもよい
        public int eqid=0;

        //----------------------------------------
        // private
        //----------------------------------------
        private bool disposed=false;
        
        // constructor
        public PrilavelS7F29Send()
        {
            new_up();
        }
        // constructor 
        public PrilavelS7F29Send(int eqid)
        {
            this.eqid=eqid;
            new_up();
        }
        // destructor
        ~PrilavelS7F29Send()
        {
            // Runs only when Dispose was never called, because Dispose suppresses finalization; it
            // then logs both the Dispose entry (0) and a finalizer entry (-1).
            Dispose();
            PrilavelDebug.OutLogN(152,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(152,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(152,1);
        }

        /**
        \brief 
            S7F29 class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(152);
        }
        /**
        \brief
            S7F29 class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(152,ref nc,ref dc,ref fc);
        }

        /*****************************************************************************/
        // 送信
        //
        // コールバック関数あり
        //
        public int send(uint length,ref int ppgnt, PrilavelCallback.callback_s7f29 callback, uint upara)
        {
            return(send_S7F29(length,ref ppgnt, callback, upara));
        }

        // コールバック関数あり
        public int send_S7F29(uint length,ref int ppgnt, PrilavelCallback.callback_s7f29 callback, uint upara)
        {
            TS7F29_attr_save save = new TS7F29_attr_save();
            save.callback=callback;
            save.upara=upara;

            // unmanaged領域の確保
            IntPtr save_ptr=Marshal.AllocCoTaskMem(Marshal.SizeOf(save) + IntPtr.Size);
            // unmanaged領域にデータをコピー
            Marshal.StructureToPtr(save, save_ptr, false);
            // The handle that DshLib.save_attr returns for the callback goes in the pointer-sized
            // slot that follows the struct, at offset Marshal.SizeOf(save). Both cleanup paths
            // read it back from that offset, so the allocation size and this offset must change
            // together with TS7F29_attr_save.
            Marshal.WriteIntPtr(save_ptr, Marshal.SizeOf(save), DshLib.save_attr(save.callback));

            // 送信
            int status=prilavel_api.GemSendS7F29(eqid,length,ref ppgnt, cback_s7f29, save_ptr);
            // On a zero or positive status the block is left alive, because callback_S7F29
            // receives save_ptr and frees both the handle and the block after notifying the
            // caller.
            if(status<0){
                // 送信エラーなら、送信コールバック関数は呼ばれないので、ここで消す
                DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(save)));
                Marshal.FreeCoTaskMem(save_ptr);
            }
            return(status);
        }

        /// <summary>
        /// Held in a static field so the delegate given to native code stays reachable while sends
        /// are pending, instead of being collected between the send and the completion notice.
        /// </summary>
        private static prilavel_api.CallbackS7F29Ptr cback_s7f29=new prilavel_api.CallbackS7F29Ptr(callback_S7F29);
        private static int callback_S7F29(int eqid,int end_status,ref int ppgnt, IntPtr save_ptr)
        {
            // unmanaged領域からデータを取り出す
            TS7F29_attr_save save=(TS7F29_attr_save) Marshal.PtrToStructure(save_ptr, typeof(TS7F29_attr_save));
            save.callback(eqid,end_status,ref ppgnt,save.upara);

            // 送信時のコールバック関数通知が終了したので、unmanagedメモリを開放する
            DshLib.free_attr(Marshal.ReadIntPtr(save_ptr, Marshal.SizeOf(typeof(TS7F29_attr_save))));
            Marshal.FreeCoTaskMem(save_ptr);

            return(0);
        }

        /*****************************************************************************/
        // 送信
        //
        // コールバック関数なし
        //
        public int send_wait(uint length,ref int ppgnt)
        {
            // 送信
            int status=prilavel_api.GemSendS7F29(eqid,length,ref ppgnt, (prilavel_api.CallbackS7F29Ptr)null,IntPtr.Zero);

            // No unmanaged block is allocated on this path, so nothing needs freeing whatever the
            // status.
            return(status);
        }

        /// <summary>
        /// Marshal.StructureToPtr copies this layout into unmanaged memory and PtrToStructure reads
        /// it back; its marshaled size also sets where the extra handle slot sits, so adding a
        /// field moves that offset in both send_S7F29 and callback_S7F29.
        /// </summary>
        public struct TS7F29_attr_save {
            public uint upara;
            public PrilavelCallback.callback_s7f29 callback;
        }
    }
}
