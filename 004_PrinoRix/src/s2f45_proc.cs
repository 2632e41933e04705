/*
 * Handles an S2F45 variable limit definition by decoding the limit list, logging it and replying
 * with S2F46. The limits are written only when the configured ACK_S2F45 ack is 0. A decode failure
 * replies with ack 1 and sets nothing.
 */
namespace PrinoRix
{
    internal class s2f45_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s2f45(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S2F45 : Define Variable Limit Attributes");
            ObdeLia.PrilavelLimitList list = new ObdeLia.PrilavelLimitList();
            ObdeLia.PrilavelLimitRspList sdata = new ObdeLia.PrilavelLimitRspList();
            if (list.decode(eqid, ref smsg) == 0)
            {
                disp_limit_info.disp_DshLimitList(ref list);
                sdata.vlaack = formAckSet.get_ack_data(formAckSet.ACK_S2F45);
                if (sdata.vlaack == 0)
                {
                    for (int i = 0; i < list.count; i++)
                    {
                        // Each set() result is only logged. A failing entry neither stops the loop
                        // nor changes the ack that was already chosen.
                        int ei = list.list[i].set();
                        OutLog("  vid = " + list.list[i].vid + " set() ei = " + ei);
                    }
                }
            }
            else
            {
                OutLog("  !! S2F45 decode error");
                sdata.vlaack = 1;
            }
            ObdeLia.PrilavelS2F46Response response = new ObdeLia.PrilavelS2F46Response(eqid);
            response.response(trid, ref sdata);
            list.Dispose();
            sdata.Dispose();
            response.Dispose();
        }

    }

}
