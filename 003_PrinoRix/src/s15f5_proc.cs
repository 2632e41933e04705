/*
 * Handles S15F5: decodes a rename request, shows it, performs it with do_rename, and replies S15F6
 * with an ack that reflects the rename result rather than formAckSet.
 */
using System;


namespace PrinoRix
{
    class s15f5_proc
    {
        private static void OutLog(string str) { DshLog.log(str + "\n"); }

        public static void s15f5(int eqid, UInt32 trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S15F5 : Recipe Rename Request");
            ObdeLia.PrilavelRecipeRename tmsg = new ObdeLia.PrilavelRecipeRename(eqid);
            ObdeLia.RecipeResponse rsp;
            ObdeLia.PrilavelS15F6Response reply;

            int ackc10 = 0;
            int err_num = 0;

            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_rcp_info.disp_DshRecipeRename(ref tmsg);
                ei = tmsg.do_rename();
                // Any negative result from do_rename gives ack 1; zero or a positive result leaves
                // the ack at 0.
                if (ei < 0) { ackc10 = 1; }

                // A failed rename therefore carries three errors, with codes 2, 3 and 4.
                if (ackc10 != 0) { err_num = 3; }
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i + 2, "err_text-" + i);
                }
            }
            else
            {
                OutLog("  !! S15F5 decode error");
                // On a decode failure the reply has ack 5 and one error, code 2.
                ackc10 = 5;
                err_num = 1;
                rsp = new ObdeLia.RecipeResponse(ackc10);
                for (int i = 0; i < err_num; i++)
                {
                    rsp.add_error(i + 2, "err_text-" + i);
                }
            }

            reply = new ObdeLia.PrilavelS15F6Response(eqid);
            reply.response(trid, ref rsp);

            tmsg.Dispose();
            rsp.Dispose();
            reply.Dispose();
        }

    }

}
