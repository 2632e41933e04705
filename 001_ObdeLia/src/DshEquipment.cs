using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace ObdeLia
{
    /// <summary>
    /// One equipment session of the engine. Only the instance whose start succeeded stops the
    /// session, so an instance made just to read states leaves it running when disposed.
    /// </summary>
    public class DshEquipment : IDisposable
    {
        public int eqid = 0;
        public string cnf_file = "";
        public int backup = 0;
        /// <summary>
        /// The engine's S1F13 send setting, read when the session starts and on set_S1F13_send.
        /// </summary>
        public int S1F13_send = 0;

        /// <summary>
        /// true: the message handed to the poll handler is freed here after the handler returns;
        /// false: the handler frees it.
        /// </summary>
        public static bool msg_free_mode = true;

        // Result of the last check_backup_* call.
        public static int rec_count = 0;
        public static string file_name = "";
        public static string time_stamp = "";
        public static int generation = 0;

        private bool started = false;
        private bool disposed = false;
        private prilavel_api.CallbackDefault cback_enable;
        private prilavel_api.CallbackDefault cback_disable;
        private PrilavelCallback.PrilavelMsgPollEventHandler poll_handler;
        private Thread poll_thread;
        private volatile bool poll_abort = false;

        public DshEquipment(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        public DshEquipment(int eqid, string cnf_file, int backup)
        {
            this.eqid = eqid;
            this.cnf_file = cnf_file;
            this.backup = backup;
            new_up();
        }

        ~DshEquipment()
        {
            Dispose();
            PrilavelDebug.OutLogN(27, -1);
        }

        public void Dispose()
        {
            if (!disposed)
            {
                stop_poll();
                stop();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(27, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(27, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(27);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(27, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Returns -1 when this instance already started the session. err is only the caller's
        /// copy, so the engine's error text does not come back through it.
        /// </summary>
        public int start(string err)
        {
            if (started) return -1;
            byte[] err_str = new byte[256];
            int ret = prilavel_api.GemSetupEquipment(eqid, cnf_file, backup, err_str);
            if (ret == 0)
            {
                started = true;
                S1F13_send = prilavel_api.GemGetS1F13_SEND(eqid);
            }
            return ret;
        }

        /// <summary>
        /// Returns -1 when this instance has no started session.
        /// </summary>
        public int stop()
        {
            if (!started) return -1;
            prilavel_api.GemTerminateEquipment(eqid);
            started = false;
            return 0;
        }

        /// <summary>
        /// The delegate is kept in a field while the engine may still call it.
        /// </summary>
        public int enable(PrilavelCallback.callback_enable callback, uint upara)
        {
            cback_enable = (callback == null) ? null : new prilavel_api.CallbackDefault(callback);
            return prilavel_api.GemEnable(eqid, cback_enable, upara);
        }

        public int cancel()
        {
            return prilavel_api.GemCancelEnable(eqid);
        }

        public int disable(uint ceid, PrilavelCallback.callback_disable callback, uint upara)
        {
            cback_disable = (callback == null) ? null : new prilavel_api.CallbackDefault(callback);
            return prilavel_api.GemDisable(eqid, ceid, cback_disable, upara);
        }

        /// <summary>
        /// Registers a primary message as queued, so start_poll receives it.
        /// </summary>
        public int set_pri_msg(int s, int f)
        {
            return prilavel_api.GemRegSecsMsg(eqid, s, f, 1, 0);
        }

        public int set_reserved_ceid(int index, uint ceid)
        {
            return prilavel_api.GemSetReservedCeid(eqid, index, ceid);
        }

        public int set_reserved_ecid(int index, uint ecid)
        {
            return prilavel_api.GemSetReservedEcid(eqid, index, ecid);
        }

        public int set_reserved_svid(int index, uint svid)
        {
            return prilavel_api.GemSetReservedSvid(eqid, index, svid);
        }

        public int comm_state
        {
            get { return prilavel_api.GemGetEqCommState(eqid); }
        }

        public int HSMS_selection_state
        {
            get { return prilavel_api.GemGetCommDeviceStatus(prilavel_api.GemGetEqCommDevice(eqid)); }
        }

        public int set_S1F13_send(int x)
        {
            int ret = prilavel_api.GemSetS1F13_SEND(eqid, x);
            S1F13_send = prilavel_api.GemGetS1F13_SEND(eqid);
            return ret;
        }

        /// <summary>
        /// Takes the queued primary messages on a worker thread and hands each to handler. Returns
        /// -1 while a poll is already running.
        /// </summary>
        public int start_poll(PrilavelCallback.PrilavelMsgPollEventHandler handler)
        {
            if (poll_thread != null) return -1;
            poll_handler = handler;
            poll_abort = false;
            prilavel_api.GemInitSecsMsgReq(eqid, 128, IntPtr.Zero);
            poll_thread = new Thread(poll_proc);
            poll_thread.IsBackground = true;
            poll_thread.Start();
            return 0;
        }

        public void stop_poll()
        {
            if (poll_thread == null) return;
            poll_abort = true;
            if (poll_thread != Thread.CurrentThread) poll_thread.Join();
            poll_thread = null;
        }

        /// <summary>
        /// GemGetSecsMsgReq returns 0 when it took a message; otherwise the queue is polled again
        /// after 10 ms.
        /// </summary>
        private void poll_proc()
        {
            while (!poll_abort)
            {
                TMSG_QUEUE_INFO q = new TMSG_QUEUE_INFO();
                if (prilavel_api.GemGetSecsMsgReq(eqid, ref q) != 0)
                {
                    Thread.Sleep(10);
                    continue;
                }
                poll_handler(eqid, q.trid, ref q.msg);
                if (msg_free_mode) dsh_lib.DshFreeMsg(ref q.msg);
            }
        }

        /// <summary>
        /// Returns after the reply is sent (or the engine's wait time ran out), so the caller may
        /// free msg.buffer then.
        /// </summary>
        public static int send_response(int eqid, uint trid, ref DshMessage msg)
        {
            int ret = prilavel_api.GemSendResponse(eqid, ref msg, IntPtr.Zero, trid, (prilavel_api.CallbackSendResponsePtrA)null, IntPtr.Zero);
            DshEngine.wait_rsp_sent(trid);
            return ret;
        }

        public static int any_xaction_on_send_req_queue(int eqid)
        {
            return prilavel_api.GemAnySendReqTransaction(eqid);
        }

        public static int any_xaction_on_recv_rsp_queue(int eqid)
        {
            return prilavel_api.GemAnyRecvRspTransaction(eqid);
        }

        public static int any_xaction_on_recv_req_queue(int eqid)
        {
            return prilavel_api.GemAnyRecvReqTransaction(eqid);
        }

        public static int any_xaction_on_send_rsp_queue(int eqid)
        {
            return prilavel_api.GemAnySendRspTransaction(eqid);
        }

        public static int get_busy_send_transaction(int eqid, IntPtr buff)
        {
            return prilavel_api.GemGetSendReqMgrTabInfo(eqid, buff);
        }

        public static int get_busy_recv_transaction(int eqid, IntPtr buff)
        {
            return prilavel_api.GemGetRecvReqMgrTabInfo(eqid, buff);
        }

        private delegate int CkBkup(string dir, int up_flag, ref TBACKUP_INFO info);

        /// <summary>
        /// Runs one check and keeps its result in rec_count, file_name, time_stamp and generation.
        /// </summary>
        private static int check_backup(CkBkup ck, string dir)
        {
            TBACKUP_INFO info = new TBACKUP_INFO();
            int ret = ck(dir, 0, ref info);
            rec_count = info.rec_count;
            file_name = Marshal.PtrToStringAnsi(info.file_name) ?? "";
            time_stamp = Marshal.PtrToStringAnsi(info.time_stamp) ?? "";
            generation = info.generation;
            dsh_lib.DshFreeTBACKUP_INFO(ref info);
            return ret;
        }

        public static int check_backup_EC(string dir) { return check_backup(dsh_lib.DshCkBkupEcInfo, dir); }
        public static int check_backup_SV(string dir) { return check_backup(dsh_lib.DshCkBkupSvInfo, dir); }
        public static int check_backup_DV(string dir) { return check_backup(dsh_lib.DshCkBkupDvInfo, dir); }
        public static int check_backup_RP(string dir) { return check_backup(dsh_lib.DshCkBkupRpInfo, dir); }
        public static int check_backup_CE(string dir) { return check_backup(dsh_lib.DshCkBkupCeInfo, dir); }
        public static int check_backup_PP(string dir) { return check_backup(dsh_lib.DshCkBkupPpInfo, dir); }
        public static int check_backup_RCP(string dir) { return check_backup(dsh_lib.DshCkBkupRcpInfo, dir); }
        public static int check_backup_CAR(string dir) { return check_backup(dsh_lib.DshCkBkupCarInfo, dir); }
        public static int check_backup_SUBST(string dir) { return check_backup(dsh_lib.DshCkBkupSubstInfo, dir); }
        public static int check_backup_PRJ(string dir) { return check_backup(dsh_lib.DshCkBkupPrjInfo, dir); }
        public static int check_backup_CJ(string dir) { return check_backup(dsh_lib.DshCkBkupCjInfo, dir); }

        /// <summary>
        /// Stops at the first failing check and returns its result, with that check's file name
        /// in name.
        /// </summary>
        public static int check_backup_all(string dir, ref string name)
        {
            CkBkup[] list = { dsh_lib.DshCkBkupEcInfo, dsh_lib.DshCkBkupSvInfo, dsh_lib.DshCkBkupDvInfo,
                dsh_lib.DshCkBkupRpInfo, dsh_lib.DshCkBkupCeInfo, dsh_lib.DshCkBkupPpInfo,
                dsh_lib.DshCkBkupRcpInfo, dsh_lib.DshCkBkupCarInfo, dsh_lib.DshCkBkupSubstInfo,
                dsh_lib.DshCkBkupPrjInfo, dsh_lib.DshCkBkupCjInfo };
            foreach (CkBkup ck in list)
            {
                int ret = check_backup(ck, dir);
                if (ret < 0)
                {
                    name = file_name;
                    return ret;
                }
            }
            return 0;
        }
    }
}
