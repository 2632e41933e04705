namespace PrinoRix
{
    using System;

    internal class s16f15_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s16f15(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F15 : Multi PRJob Create");
            ObdeLia.DshMultiPrj prj = new ObdeLia.DshMultiPrj(eqid);
            ObdeLia.DshS16MultiPrjRsp sdata = null;
            int num = 0;
            int ack = 0;
            int num2 = prj.decode(ref smsg);
            if (num2 == 0)
            {
                OutLog("---- S16F15 - prj count = " + prj.count.ToString() + "----");
                if (prj.count > 0)
                {
                    int index = 0;
                    while (index < prj.count)
                    {
                        disp_prj_info.disp_DshPrj(ref prj.list[index]);
                        index++;
                    }
                }
                ack = formAckSet.get_ack_data(0x17);
                if (ack == 0)
                {
                    num = 5;
                }
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                int num6 = 0;
                while (num6 < prj.count)
                {
                    sdata.prjid = sdata.prjid + prj.list[num6].prjid;
                    num6++;
                }
                int num7 = 0;
                while (num7 < num)
                {
                    sdata.add_error(num7 + 3, "errtext-" + num7.ToString());
                    num7++;
                }
            }
            else
            {
                OutLog("  !! S16F15 decode error");
                ack = 0;
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                sdata.prjid += "    ";
                sdata.add_error(5, "Decode Error");
            }
            ObdeLia.PrilavelS16F16Response response = new ObdeLia.PrilavelS16F16Response(eqid);
            response.response(trid, ref sdata);
            if ((ack == 1) && (DshWpInfo.wp_proc != null))
            {
                int num8 = DshWpInfo.get_proc_state();
                if (num8 == 9)
                {
                    ObdeLia.DshSV sv = new ObdeLia.DshSV(eqid, 0x2023);
                    num2 = sv.set_value(prj.list[0].prjid);
                    DshWpInfo.set_proc_state(10);
                    DshWpInfo.v_prjid = prj.list[0].prjid;
                    DshWpInfo.set_prjid(prj.list[0].prjid);
                    DshWpInfo.send_wp_msg(2, 0x100b, 0, 0, IntPtr.Zero, IntPtr.Zero);
                }
            }
            prj.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
