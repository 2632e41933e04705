/*
 * Sends the S16F18 reply with the same fill as the S16F16 reply: prj_count project ids, then
 * err_count error entries, into a TPRJ_ERR_INFO. Here the body is built by DshMakeS16F17Response
 * for stream 16, function 18, and the DshS16MultiPrjRsp comes in as a plain parameter. The info is
 * freed after DshEngine reports the send for trid done. Lifetime events log under id 95.
 */
using System;

namespace ObdeLia
{
    public class PrilavelS16F18Response : System.IDisposable
    {
        public int eqid;    /* PrilavelDevice class's list index number */
        private DshMessage prmsg = new DshMessage(); /* send item */
        private byte[] text_ptr = new byte[4096];
        private bool disposed = false;
        /** Constructor **/
        /** new instance **/
        public PrilavelS16F18Response()
        {
            new_up();
        }

        /** new instance **/
        public PrilavelS16F18Response(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        /* Destructor */
        ~PrilavelS16F18Response()
        {
            // Only undisposed instances reach this; they log 0 via Dispose, then -1.
            Dispose();
            PrilavelDebug.OutLogN(95, -1);
        }

        public void Dispose()
        {
            if (!(this.disposed))
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(95, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(95, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(95);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(
            95, ref nc, ref dc, ref fc);
        }

        public int response(uint trid, DshS16MultiPrjRsp rsp_class)
        {
            /* Request message setting */
            dsh_lib.DshSetupMsgForSend(
                ref this.prmsg, 16, 18, 0,
                this.text_ptr, 4096);

            /* TPRJ_ERR_INFO 構造体を用意する */
            TPRJ_ERR_INFO tprj_err_info = new TPRJ_ERR_INFO();

            // The counts declared here must equal the put calls in the two loops below. prj_list
            // and err_list must hold at least prj_count and err_count items.
            dsh_lib.DshInitTPRJ_ERR_INFO(
                ref tprj_err_info,
                rsp_class.prj_count, rsp_class.acka, rsp_class.err_count);
            int Nouse;
            // Project ids go in first, then errors; for example, prj_count 1 and err_count 0 puts
            // one id and no error entries.
            for (Nouse = 0; Nouse < rsp_class.prj_count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_ERR_PRJID(
                    ref tprj_err_info, rsp_class.prj_list[Nouse]);
            }
            for (Nouse = 0; Nouse < rsp_class.err_count; Nouse++)
            {
                dsh_lib.DshPutTPRJ_ERR_INFO(
                    ref tprj_err_info,
                    rsp_class.err_list[Nouse].errcode,
                    rsp_class.err_list[Nouse].errtext);
            }
             
            /* Request message making (S16F18 message) */
            dsh_lib.DshMakeS16F17Response(
                ref tprj_err_info, ref this.prmsg, this.text_ptr, 4096);

            /* S16F18 send (from device to EqInterface) */
            dsh_lib.DshResponseSxFy(
                this.eqid, trid, ref this.prmsg, callback_def.cback_rsp);

            /** S16F18送信完了待ち **/
            DshEngine.wait_rsp_sent(trid);

            /* Data dispose */
            dsh_lib.DshFreeTPRJ_ERR_INFO(ref tprj_err_info);
            // The result of DshResponseSxFy is not stored, so this method returns 0 whatever the
            // send reported.
            return 0;
        }
    }
}
