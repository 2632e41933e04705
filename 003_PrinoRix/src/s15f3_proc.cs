/*
 * Handles S15F3: decodes a recipe name action, shows it, and replies S15F4 with an ack from
 * formAckSet slot 18; nothing else is done with the recipe here.
 */
using System;


namespace PrinoRix
{
    class s15f3_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s15f3(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S15F3 : Recipe Name Action Request");

            ObdeLia.DshRecipeNameAction tmsg = new ObdeLia.DshRecipeNameAction();
            ObdeLia.RecipeResponse rsp;
            int ackc10 = 0;
            int err_num = 0;

            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_rcp_info.disp_DshRecipeNameAction(ref tmsg);

                ackc10 = formAckSet.get_ack_data(18);

                // A nonzero ack adds two errors, with codes 5 and 7 from i * 2 + 5.
                if (ackc10 != 0) { err_num = 2; }
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i * 2 + 5, "errtext-" + i);
                }
            }
            else
            {
                OutLog("  !! S15F3 decode error");
                // On a decode failure the reply has ack 5 and one error with code 5 and text
                // errtext-0.
                ackc10 = 5;
                err_num = 1;
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i * 2 + 5, "errtext-" + i);
                }
            }

            ObdeLia.PrilavelS15F4Response reply = new ObdeLia.PrilavelS15F4Response(eqid);
            reply.response(trid, ref rsp);

            tmsg.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }

}
