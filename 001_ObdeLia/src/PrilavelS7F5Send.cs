/*
 * Requests a process program by name with prilavel_api.GemSendS7F5 and turns the native TPP_INFO
 * reply into ppid and ppbody strings on a ProcessProgram. The callback path builds a
 * TS7F5_attr_save holding the caller's callback, upara, the target ProcessProgram and a newly
 * allocated reply buffer, then stores it with DshLib.save_attr. The static callback_S7F5 loads it
 * back, fills the ProcessProgram when the end status is not negative, calls the caller, and frees
 * both the buffer and the stored attribute. send_wait passes a local TPP_INFO instead and copies
 * the strings only when the status is exactly 0. Overloads that take a ppid store it in the ppid
 * field first, and every send path returns -1 while ppid is null.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /**
    \brief S7F5 送信用クラス
                Requests a process program.
    
    - 応答
      - S7F6　プロセスプログラム
    
    - 装置->ホスト
      - S7F5　プロセスプログラム要求
        - S7F5トランザクション：あり
        - ppid : プロセスプログラム名

    \note
      - [GEM_SetuUp: S7F5]
      - [TraceNo: 156]
    */
    public class PrilavelS7F5Send:IDisposable
    {
        //----------------------------------------
        // public
        // - stream(7), function(5)
        //----------------------------------------
        // 機器ID
        // 他の機器からのレスポンスを受け取るときに、機器を特定するために使用
        // 機器数が１の場合は、０を指定することにより、機器を意識しなくてもよい
        public int eqid=0;
        // プロセスプログラム名
        public string  ppid;

        //----------------------------------------
        // private
        //----------------------------------------
        private bool disposed=false;

        // constructor
        public PrilavelS7F5Send()
        {
            new_up();
        }
        // constructor 
        public PrilavelS7F5Send(int eqid)
        {
            this.eqid=eqid;
            new_up();
        }
        // constructor 
        public PrilavelS7F5Send(string ppid)
        {
            this.ppid=ppid;
            new_up();
        }
        // constructor 
        public PrilavelS7F5Send(int eqid,string ppid)
        {
            this.eqid=eqid;
            this.ppid=ppid;
            new_up();
        }
        // destructor
        ~PrilavelS7F5Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(156,-1);
        }
        // free
        public void Dispose()
        {
            if(!this.disposed)
            {
                GC.SuppressFinalize(this);
                disposed=true;
                PrilavelDebug.OutLogN(156,0);
            }
        }

        // 
        private void new_up()
        {
            PrilavelDebug.OutLogN(156,1);
        }

        /**
        \brief 
            S7F5 class counter reset
        \return 
        \note 
        \sa
        */
        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(156);
        }
        /**
        \brief
            S7F5 class counter get
        \return 
        \note 
        \sa
        */
        public static int get_trace_count(ref int nc,ref int dc,ref int fc)
        {
            return PrilavelDebug.get_trace_count(156,ref nc,ref dc,ref fc);
        }

        /**
        \brief
            プロセスプログラム名を設定する
        \return 
        \note 
        \sa
        */
        public void set_ppid(string ppid)
        {
            this.ppid=ppid;
        }

        /*****************************************************************************/
        // 送信
        //
        // コールバック関数あり
        //
        public struct TS7F5_attr_save {
            /// <summary>
            /// The ProcessProgram that callback_S7F5 fills and hands to the caller's callback.
            /// </summary>
            public ProcessProgram erinfo;
            public uint upara;
            public PrilavelCallback.callback_s7f5 callback;
            /// <summary>
            /// Unmanaged buffer sized for one TPP_INFO, given to GemSendS7F5 as the reply location;
            /// callback_S7F5 frees it, or send_S7F5 does on a failed send.
            /// </summary>
            public IntPtr erptr;
        }

        public int send(string ppid,ref ProcessProgram rspinfo, PrilavelCallback.callback_s7f5 callback, uint upara)
        {
            return(send_S7F5(ppid,ref rspinfo, callback, upara));
        }

        // コールバック関数あり
        public int send_S7F5(string ppid,ref ProcessProgram rspinfo, PrilavelCallback.callback_s7f5 callback, uint upara)
        {
            // The name is kept in the field, so later calls without a ppid reuse it.
            this.ppid=ppid;
            return(send_S7F5(ref rspinfo, callback, upara));
        }

        // コールバック関数あり
        public int send(ref ProcessProgram rspinfo, PrilavelCallback.callback_s7f5 callback, uint upara)
        {
            return(send_S7F5(ref rspinfo, callback, upara));
        }

        // コールバック関数あり
        public int send_S7F5(ref ProcessProgram rspinfo, PrilavelCallback.callback_s7f5 callback, uint upara)
        {
            if(ppid==null) return(-1);
            // コールバック情報
            TS7F5_attr_save save=new TS7F5_attr_save();
            save.callback=callback;
            save.upara=upara;

            // class copy used prilavel_api
            save.erinfo=rspinfo;

            // 応答情報退避用ポインタ作成
            TPP_INFO erptr=new TPP_INFO();
            // alloc for ppinfo
            save.erptr=Marshal.AllocCoTaskMem(Marshal.SizeOf(erptr));
            // The empty TPP_INFO is copied into the buffer so the native side starts from default
            // field values rather than whatever the fresh allocation held.
            Marshal.StructureToPtr(erptr, save.erptr, false);
            
            // unmanagedメモリを確保する
            IntPtr save_ptr=DshLib.save_attr(save);
            
            // 送信
            int status=prilavel_api.GemSendS7F5(eqid,ppid,save.erptr,cback_s7f5, save_ptr);
            // On a non-negative status both save.erptr and save_ptr stay alive until callback_S7F5
            // frees them.
            if(status<0){
                // 送信エラーなら、送信コールバック関数は呼ばれないので、ここで消す
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(save_ptr);
            }
            return(status);
        }

        private static prilavel_api.CallbackS7F5Ptr cback_s7f5=new prilavel_api.CallbackS7F5Ptr(callback_S7F5);
        private static int callback_S7F5(int eqid,int end_status,ref TPP_INFO einfo, IntPtr save_ptr)
        {
            // unmanaged領域からデータを取り出す
            TS7F5_attr_save save=(TS7F5_attr_save) DshLib.load_attr(save_ptr);

            // On a negative end status the reply is neither read nor freed, and the caller's
            // callback still runs with save.erinfo as it was passed in.
            if(end_status>=0){
                // 結果情報を格納
                save.erinfo.ppid=Marshal.PtrToStringAnsi(einfo.ppid);
                save.erinfo.ppbody=Marshal.PtrToStringAnsi(einfo.ppbody);
                // Released only after both strings have been copied into managed memory by
                // PtrToStringAnsi.
                dsh_lib.DshFreeTPP_INFO(ref einfo);
            }
        
            // コールバック関数を呼ぶ
            save.callback(eqid,end_status,ref save.erinfo,save.upara);
            
            // 応答ポインタ開放
            Marshal.FreeCoTaskMem(save.erptr);
            
            // 送信コールバック関数通知が終了したので、保持ポインタ開放
            DshLib.free_attr(save_ptr);

            return(0);
        }

        /*****************************************************************************/
        // 送信
        //
        // コールバック関数なし
        //
        public int send_wait(string ppid,ref ProcessProgram rspinfo)
        {
            this.ppid=ppid;
            return(send_wait(ref rspinfo));
        }

        // send and wait reply
        public int send_wait(ref ProcessProgram rspinfo)
        {
            if(ppid==null) return(-1);
            // 応答情報格納
            TPP_INFO rsp=new TPP_INFO();
            
            // 送信
            int status=prilavel_api.GemSendS7F5(eqid,ppid,ref rsp, (prilavel_api.CallbackS7F5Ptr)null,IntPtr.Zero);

            // Only status 0 copies the reply; any other status, positive included, leaves rspinfo
            // untouched, unlike callback_S7F5, which accepts any non-negative end status.
            if(status==0){
                // class copy used prilavel_api
                rspinfo.ppid=Marshal.PtrToStringAnsi(rsp.ppid);
                rspinfo.ppbody=Marshal.PtrToStringAnsi(rsp.ppbody);
                dsh_lib.DshFreeTPP_INFO(ref rsp);
            }
            return(status);
        }
    }
}
