namespace PrinoRix
{
    internal class s2f43_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s2f43(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S2F43 Reset Stream and Function(Spooling)");
            ObdeLia.DshSpool spool = new ObdeLia.DshSpool(eqid);
            ObdeLia.PrilavelSpoolList list = new ObdeLia.PrilavelSpoolList();
            int ack = 0;
            ObdeLia.DshSpoolRsp sdata;
            int num2 = list.decode(ref smsg);
            if (num2 == 0)
            {
                int index = 0;
                while (index < list.count)
                {
                    int stream = list.list[index].stream;
                    OutLog(" s2f43() s=" + stream.ToString());
                    spool.clear_stream(stream);
                    int num6 = 0;
                    while (num6 < list.list[index].count)
                    {
                        spool.add_func(stream, list.list[index].func_list[num6]);
                        num6++;
                    }
                    spool.SetSpoolInfo(stream);
                    index++;
                }
                disp_spool.disp_DshSpool(ref spool);
                ack = formAckSet.get_ack_data(4);
                sdata = new ObdeLia.DshSpoolRsp(ack);
                if (ack != 0)
                {
                    ObdeLia.PrilavelSpoolRspUnit sdataPara = new ObdeLia.PrilavelSpoolRspUnit {
                        strack = 1
                    };
                    int num7 = 0;
                    while (num7 < list.count)
                    {
                        sdataPara.stream = list.list[num7].stream;
                        if ((list.list[num7].count > 0) && (list.list[num7].func_list == null))
                        {
                            list.list[num7].func_list = new int[list.list[num7].count];
                        }
                        int num8 = 0;
                        while (num8 < list.list[num7].count)
                        {
                            sdataPara.add_func(list.list[num7].func_list[num8]);
                            num8++;
                        }
                        num7++;
                    }
                    sdata.Add(sdataPara);
                }
            }
            else
            {
                ack = 1;
                sdata = new ObdeLia.DshSpoolRsp(ack);
            }
            ObdeLia.PrilavelS2F44Response response = new ObdeLia.PrilavelS2F44Response(eqid);
            response.response(trid, ref sdata);
            spool.Dispose();
            list.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
