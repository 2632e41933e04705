/*
 * Builds and sends the S15F14 reply for one transaction. response() sets up prmsg over the
 * instance's own 1024-byte text_ptr buffer and fills a TRCP_ERR_INFO with rmack and count error
 * entries from a RecipeResponse. dsh_lib then turns the info into the message and sends it for
 * eqid and trid. The info is freed only after DshEngine reports that the send has completed.
 * Construction, Dispose and finalization each log to PrilavelDebug under id 80, the same id that
 * the static reset_count and get_trace_count pass on.
 */
using System;

namespace ObdeLia
{
    using BYTE = System.Byte;
    using WORD = System.UInt16;
    using DWORD = System.UInt32;
    using CHAR = System.SByte;
    using SHORT = System.Int16;
    using INT = System.Int32;
    using UINT = System.UInt32;
    using LONG = System.Int32;
    using INT64 = System.Int64;
    using UINT64 = System.UInt64;
    using LPSTR = System.String;

    using PRILAVEL_LOGID = System.Int32;
    using DWORD_PTR = System.Int32;
    using LPVOID = System.Object;
    using BOOL = System.Boolean;
    using ACCESS_STATUS = System.Int32;
    using SOCKET = System.Int32;
    using BOOLEAN = System.Boolean;

    using HANDLE = System.Int32;
    using FILE = System.Int32;
    using MYHANDLE = System.Int32;
    using TIMER_HANDLE = System.Int32;
    using TIMER_ID = System.Int32;

    using HOSTNO = System.Int32;
    using THREAD_ID_TYPE = System.UInt32;
    using THREAD_HANDLE = System.Int32;

    using PORT_COUNT_TYPE = System.Int32;
    using COMM_HANDLE = System.Int32;
    using SIO_PROTOCOL = System.Int32;
    using CIM700_HANDLE = System.Int32;
    using GemSendS2F41Cpname = System.Int32;
    using GemSendS2F41Cpval = System.Int32;
    using GemSendS2F41Cpack = System.Int32;
    using GemSendS2F41Hcack = System.Int32;
    using GemSendS2F41Rcmd = System.Int32;
    using GemSendS2F41Decode_status = System.Int32;
    using GemSendS2F41Errcode = System.Int32;
    using TCP_IP_PORT = System.Int32;

    using SIO_MESSAGE_STATUS = System.Int32;
    using MULTI_PORT_COUNT = System.Int32;

    using TIME_VALUE = System.Int32;
    using GEM_MSG = System.Int32;
    using GEM_MODULE_TYPE = System.Int32;
    using HSMS_MESSAGE = System.Int32;
    using GEM_VERSION = System.Int32;
    using GemSendS2F31ResponseStatus = System.Int32;
    using GemSendS2F31EndStatus = System.Int32;

    using CARRIER_ID_STATUS = System.Int32;
    using EQUIPMENT_TYPE = System.Int32;
    using SECS_MESSAGE = System.Int32;
    using SYS_STATUS = System.Byte;

    using GEM_EVENT_CTRL_COMMAND = System.Int32;
    using GEM_RPTID_CTRL_COMMAND = System.Int32;

    using PORT_STATUS = System.Int32;
    using STATUS = System.Int32;
    using GEM_STATUS = System.Int32;
    using HSMS_STATUS = System.Int32;
    using SIO_STATUS = System.Int32;
    using GemSendS6F5CheckResult = System.Int32;
    using GemSendS9F1CheckResult = System.Int32;



    public class PrilavelS15F14Response : System.IDisposable
    {
        /// <summary>
        /// Passed as the first argument of DshResponseSxFy; the parameterless constructor leaves it
        /// at 0.
        /// </summary>
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Its length must match the 1024 passed to both DshSetupMsgForSend and
        /// DshMakeS15F13Response. Every response call on this instance reuses the same buffer and
        /// the same prmsg.
        /// </summary>
        private byte[] text_ptr = new byte[1024];
        /// <summary>
        /// Set by the first Dispose call, so the log entry and SuppressFinalize happen only once.
        /// </summary>
        private bool disposed = false;

        /** Constructor **/
        /** new instance **/
        public PrilavelS15F14Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS15F14Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS15F14Response()
        {
            // Only an instance that was never disposed reaches this finalizer, because Dispose
            // suppresses finalization. Such an instance logs 0 through Dispose and then -1.
            Dispose();
            PrilavelDebug.OutLogN(80, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(80, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(80, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(80);
        }

        /// <summary>
        /// The counts come back through the three ref arguments; the return value is whatever
        /// PrilavelDebug.get_trace_count returns.
        /// </summary>
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            80, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Blocks until the reply for trid has been sent, then returns the status from
        /// PrilavelResponseSxFy, so a failed send can be told apart.
        /// </summary>
        public int response(UINT trid, ref RecipeResponse rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 15, 14, 0,
                this.text_ptr, 1024);

            /* TRCP_ERR_INFO 構造体を用意する */
            TRCP_ERR_INFO trcp_err_info = new TRCP_ERR_INFO();

            // The count given here must equal the number of DshPutTRCP_ERR_INFO calls below, and
            // rsp_class.list must hold at least that many entries. With count 0, only rmack goes
            // in.
            dsh_lib.DshInitTRCP_ERR_INFO(
                ref trcp_err_info,
                rsp_class.rmack, rsp_class.count);
            int Nouse;
            for (Nouse = 0; Nouse < rsp_class.count; Nouse++)
            {
                // Entries go in by index order; for example, count 2 puts list[0] and then
                // list[1], each as an errcode and errtext pair.
                dsh_lib.DshPutTRCP_ERR_INFO(
                    ref trcp_err_info,
                    rsp_class.list[Nouse].errcode,
                    rsp_class.list[Nouse].errtext);
            }
             
            /* Request message making (S15F14 message) */
            dsh_lib.DshMakeS15F13Response(
                ref trcp_err_info, ref this.prmsg, this.text_ptr, 1024);

            /* S15F14 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S15F14送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTRCP_ERR_INFO(ref trcp_err_info);

            // This is the value DshResponseSxFy returned, read before the wait. The wait and the
            // free run whether or not it signals a failure.
            return rtn;
        }
    }
}
