/*
 * Sends the S16F6 reply over a 4096-byte buffer. response() sets up prmsg for stream 16, function
 * 6 and initialises a TPRJ_CMD_ERR_INFO with the prjid, acka and count of a DshS16Rsp. It puts
 * count error code/text pairs, and DshMakeS16F5Response builds the body. The message is sent for
 * eqid and trid, and the info is freed once that send is done. Lifetime events log under id 102.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS16F6Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        /// <summary>
        /// Must stay 4096 long to match both sizes passed in response().
        /// </summary>
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS16F6Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS16F6Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS16F6Response()
        {
            // Only for instances never disposed; logs 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(102, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(102, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(102, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(102);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            102, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, ref DshS16Rsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 16, 6, 0,
                this.text_ptr, 4096);

            /* TPRJ_CMD_ERR_INFO 構造体を用意する */
            TPRJ_CMD_ERR_INFO tprj_cmd_err_info = new TPRJ_CMD_ERR_INFO();

            // Unlike the S16F12 reply, the project id goes in through the init call rather than a
            // separate put. The loop must then add exactly count entries.
            dsh_lib.DshInitTPRJ_CMD_ERR_INFO(
                ref tprj_cmd_err_info,
                rsp_class.prjid, rsp_class.acka, rsp_class.count);
            int Nouse;
            // list must hold at least count items; count 0 sends prjid and acka with no error
            // entries.
            for (Nouse = 0; Nouse < rsp_class.count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_CMD_ERR_INFO(
                    ref tprj_cmd_err_info,
                    rsp_class.list[Nouse].errcode,
                    rsp_class.list[Nouse].errtext);
            }
             
            /* Request message making (S16F6 message) */
            dsh_lib.DshMakeS16F5Response(
                ref tprj_cmd_err_info, ref this.prmsg, this.text_ptr, 4096);

            /* S16F6 send (from device to EqInterface) */
            int rtn = dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S16F6送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTPRJ_CMD_ERR_INFO(ref tprj_cmd_err_info);

            // The DshResponseSxFy status, captured before the wait.
            return rtn;
        }
    }
}
