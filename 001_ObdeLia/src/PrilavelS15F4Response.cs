/*
 * Sends the S15F4 reply for one transaction. response() sets up prmsg with stream 15, function 4
 * over a 1024-byte buffer and loads rmack and count error entries from a RecipeResponse into a
 * TRCP_ERR_INFO. DshMakeS15F3Response builds the body, which is sent for eqid and trid. The method
 * then blocks in DshEngine.wait_rsp_sent until that send is done, and frees the info. Each
 * instance logs its construction, disposal and finalization to PrilavelDebug under id 84, the id
 * that reset_count and get_trace_count also pass on.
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

    public class PrilavelS15F4Response : System.IDisposable
    {
        /// <summary>
        /// Identifies the target for DshResponseSxFy; the parameterless constructor leaves it at 0.
        /// </summary>
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Both 1024 literals in response() must stay equal to this length. prmsg and this buffer
        /// are reused by every call on the instance.
        /// </summary>
        private byte[] text_ptr = new byte[1024];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS15F4Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS15F4Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS15F4Response()
        {
            // Runs only when Dispose was never called, since Dispose suppresses finalization. Such
            // an instance logs 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(84, -1);
        }

        public void Dispose()
        {
            // This guard keeps a repeated Dispose from adding a second log entry.
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(84, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(84, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(84);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            84, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Waits for the S15F4 send to complete, then returns the status from PrilavelResponseSxFy.
        /// </summary>
        public int response(UINT trid, ref RecipeResponse rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 15, 4, 0,
                this.text_ptr, 1024);

            /* TRCP_ERR_INFO 構造体を用意する */
            TRCP_ERR_INFO trcp_err_info = new TRCP_ERR_INFO();

            // The init call receives the count up front, so the loop below must put exactly that
            // many entries, and rsp_class.list must have at least count elements. Count 0 gives an
            // info with rmack and no entries.
            dsh_lib.DshInitTRCP_ERR_INFO(
                ref trcp_err_info,
                rsp_class.rmack, rsp_class.count);
            int Nouse;
            for (Nouse = 0; Nouse < rsp_class.count; Nouse++)
            {
                dsh_lib.DshPutTRCP_ERR_INFO(
                    ref trcp_err_info,
                    rsp_class.list[Nouse].errcode,
                    rsp_class.list[Nouse].errtext);
            }
             
            /* Request message making (S15F4 message) */
            dsh_lib.DshMakeS15F3Response(
                ref trcp_err_info, ref this.prmsg, this.text_ptr, 1024);

            /* S15F4 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S15F4送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTRCP_ERR_INFO(ref trcp_err_info);

            // Holds the DshResponseSxFy result captured before the wait. It is returned after the
            // info is freed, even when the send failed.
            return rtn;
        }
    }
}
