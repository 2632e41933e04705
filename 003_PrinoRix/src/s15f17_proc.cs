/*
 * Handles S15F17: decodes a recipe retrieve request, shows it, and replies S15F18 with a fixed
 * section built by set_init_info(1, "rcp_body", ack).
 */
using System;

namespace PrinoRix
{
    class s15f17_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s15f17(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S15F17 : Recipe Retrieve Request");
            int ackc10 = 0;
            int err_num = 0;

            ObdeLia.RecipeSectionResponse rsp;
            ObdeLia.DshRecipeRetrieve rdat = new ObdeLia.DshRecipeRetrieve();

            int ei = rdat.decode(ref smsg);
            // On success the ack and err_num both stay 0, so the reply carries no errors; the ack
            // is not read from formAckSet here.
            if (ei == 0)
            {
                disp_rcp_info.disp_DshRecipeRetrieve(ref rdat);
                rsp = new ObdeLia.RecipeSectionResponse();
                rsp.set_init_info(1, "rcp_body", ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_err(i + 2, "err_text-" + i);
                }
            }
            else
            {
                // A decode failure sends ack 5 with a single error, code 2.
                ackc10 = 5;
                err_num = 1;
                rsp = new ObdeLia.RecipeSectionResponse();
                rsp.set_init_info(1, "rcp_body", ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_err(i + 2, "err_text-" + i);
                }
            }

            ObdeLia.PrilavelS15F18Response reply = new ObdeLia.PrilavelS15F18Response(eqid);
            reply.response(trid, ref rsp);

            rdat.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }


}
