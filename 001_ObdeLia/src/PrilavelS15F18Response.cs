/*
 * Builds and sends the S15F18 reply carrying recipe section data, over a 4096-byte buffer.
 * response() fills a TRCP_S15F18_INFO in a fixed order: header counts first, then the main section
 * and its attributes when r_count is above zero, then s_count further sections each followed by
 * its attributes, then the error entries. dsh_lib makes and sends the message, and the info is
 * freed after DshEngine reports the send for trid done. The i and j fields act as the loop
 * counters for this fill. Lifetime events are logged to PrilavelDebug under id 82, which the
 * static counter methods also use.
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

    public class PrilavelS15F18Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        /// <summary>
        /// As a field rather than a local, it keeps its last value between calls. response() resets
        /// it at the start of each loop.
        /// </summary>
        private int i;		/* sequence cordinate(1) */
        private int j;		/* sequence cordinate(2) */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Its 4096 length must match the size passed to DshSetupMsgForSend and
        /// DshMakeS15F17Response.
        /// </summary>
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS15F18Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS15F18Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS15F18Response()
        {
            // Only undisposed instances reach this; they log 0 through Dispose and then -1.
            Dispose();
            PrilavelDebug.OutLogN(82, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                // Because the flag is set here, a second Dispose call skips SuppressFinalize and
                // logs nothing.
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(82, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(82, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(82);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            82, ref nc, ref dc, ref fc);
        }

        public int response(UINT trid, ref RecipeSectionResponse rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 15, 18, 0,
                this.text_ptr, 4096);

            /* TRCP_S15F18_INFO 構造体を用意する */
            TRCP_S15F18_INFO trcp_info = new TRCP_S15F18_INFO();

            // The counts passed here set how many put calls must follow: one main section when
            // r_count is above zero, s_count sections and err_count error entries. The lists read
            // below must be at least that long.
            dsh_lib.DshInitTRCP_S15F18_INFO(ref trcp_info,
                rsp_class.q_count,rsp_class.r_count,
                rsp_class.rcpbody,rsp_class.s_count,
                rsp_class.rmack,rsp_class.err_count);
            // The main section is added only when r_count is above zero; with zero, m_secnm is
            // never read.
            if (rsp_class.r_count > 0)
            {
            dsh_lib.DshPutTRCP_S15F18_M_SECNM_INFO(
                ref trcp_info,rsp_class.m_secnm.secnm,
                rsp_class.m_secnm.attr_count);
            // The attribute loop reads m_secnm.attr_count, which is the same value passed to
            // the section call just above.
            for (j = 0; j < rsp_class.m_secnm.attr_count; j++)
            {
                dsh_lib.DshPutTRCP_M_SECNM_ATTR(
                    ref trcp_info, rsp_class.m_secnm.attr_list[j].name,
                    rsp_class.m_secnm.attr_list[j].format,
                    rsp_class.m_secnm.attr_list[j].size,
                    rsp_class.m_secnm.attr_list[j].value);
            }
            }
            // Each section is put before its attributes, because DshPutTRCP_SECNM_ATTR names its
            // section by index i. For example, with s_count 2 and attr_count 3 and 1, the order is
            // section 0, its attributes 0 to 2, section 1, then its attribute 0.
            for (i = 0; i < rsp_class.s_count; i++)
            {
                dsh_lib.DshPutTRCP_S15F18_SECNM_INFO(
                    ref trcp_info,
                    rsp_class.secnm_list[i].secnm,
                    rsp_class.secnm_list[i].attr_count);
                for (j = 0; j < rsp_class.secnm_list[i].attr_count; j++)
                {
                    dsh_lib.DshPutTRCP_SECNM_ATTR(
                        ref trcp_info, i, rsp_class.secnm_list[i].attr_list[j].name,
                        rsp_class.secnm_list[i].attr_list[j].format,
                        rsp_class.secnm_list[i].attr_list[j].size,
                        rsp_class.secnm_list[i].attr_list[j].value);
                }
            }
            // The loop bound is read from trcp_info as left by the calls above, not from
            // rsp_class. The entries themselves come from rsp_class.err_list, which must hold that
            // many.
            for (i = 0; i < trcp_info.err_count; i++)
            {
                dsh_lib.DshPutTRCP_S15F18_ERR(
                    ref trcp_info,
                    rsp_class.err_list[i].errcode, rsp_class.err_list[i].errtext);
            }

            /* Request message making (S15F18 message) */
            dsh_lib.DshMakeS15F17Response(ref trcp_info, ref this.prmsg, this.text_ptr, 4096);

            /* S15F18 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S15F18送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTRCP_S15F18_INFO(ref trcp_info);

            // The DshResponseSxFy status is kept from before the wait and returned after the info
            // is freed.
            return rtn;
        }
    }
}
