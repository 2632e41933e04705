namespace PrinoRix
{
    internal class s16f17_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s16f17(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S16F17 : PRJob Dequeue");
            ObdeLia.DshS16MultiPrjRsp sdata;
            ObdeLia.DshPrjIdList prlist = new ObdeLia.DshPrjIdList();
            int num = 0;
            int num2 = 0;
            int[] numArray = new int[0x100];
            string[] strArray = new string[0x100];
            int num3 = 0;
            string[] strArray2 = new string[0x100];
            int num5 = prlist.decode(ref smsg);
            if (num5 == 0)
            {
                int index;
                disp_prj_info.disp_DshPrjIdList(ref prlist);
                if (prlist.count > 0)
                {
                    index = 0;
                    while (index < prlist.count)
                    {
                        ObdeLia.DshPrj prj = new ObdeLia.DshPrj(eqid);
                        num5 = prj.delete(prlist.list[index]);
                        if (num5 < 0)
                        {
                            numArray[num2] = index;
                            strArray[num2] = prlist.list[index];
                            num2++;
                        }
                        else
                        {
                            strArray2[num3++] = prlist.list[index];
                        }
                        index++;
                    }
                    if (num2 == 0)
                    {
                        num = formAckSet.get_ack_data(0x18);
                        if (num == 0)
                        {
                            num2 = 1;
                            numArray[0] = 5;
                            strArray[0] = "TestError";
                        }
                    }
                    sdata = new ObdeLia.DshS16MultiPrjRsp(num);
                    OutLog("**** err_count=" + num2.ToString());
                    if (num2 > 0)
                    {
                        index = 0;
                        while (index < num2)
                        {
                            sdata.add_error(numArray[index], strArray[index]);
                            index++;
                        }
                    }
                    index = 0;
                    while (index < num3)
                    {
                        sdata.prjid = sdata.prjid + strArray2[index];
                        index++;
                    }
                }
                else
                {
                    string[] strArray3;
                    int num8;
                    OutLog("  delete all prj");
                    ObdeLia.DshPrj prj2 = new ObdeLia.DshPrj(eqid);
                    string[] prjid = new string[0x100];
                    strArray3 = new string[0x100];
                    index = prj2.get_id_list(prjid, strArray3, 0x100);
                    num8 = 0;
                    while (num8 < index)
                    {
                        num5 = prj2.delete(prjid[num8]);
                        if (num5 < 0)
                        {
                            numArray[num2] = 1;
                            strArray[num2++] = prjid[num8];
                        }
                        else
                        {
                            strArray2[num3++] = prjid[num8];
                        }
                        num8++;
                    }
                    if (num2 == 0)
                    {
                        num = 1;
                    }
                }
                sdata = new ObdeLia.DshS16MultiPrjRsp(num);
                int num9 = 0;
                while (num9 < num3)
                {
                    sdata.prjid = sdata.prjid + strArray2[num9];
                    num9++;
                }
                int num10 = 0;
                while (num10 < num2)
                {
                    sdata.add_error(numArray[num10], strArray[num10]);
                    num10++;
                }
            }
            else
            {
                OutLog("  !! S16F17 decode error");
                num = 0;
                num2 = 1;
                sdata = new ObdeLia.DshS16MultiPrjRsp(num);
                sdata.add_error(5, "decode error");
            }
            disp_prj_info.disp_DshS16MultiPrjRsp(0x12, ref sdata);
            ObdeLia.PrilavelS16F18Response response = new ObdeLia.PrilavelS16F18Response(eqid);
            response.response(trid, sdata);
            prlist.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
