/*
 * Handles an S2F43 spooling reset. For each stream in the request, the stored spool settings are
 * cleared, refilled with the listed functions and saved, all before any ack is chosen. The S2F44
 * reply takes its ack from setting index 4. A nonzero ack attaches one unit built from the
 * request. A decode failure replies with ack 1 and no unit.
 */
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
            int ei = list.decode(ref smsg);
            if (ei == 0)
            {
                int i = 0;
                while (i < list.count)
                {
                    int stream = list.list[i].stream;
                    OutLog(" s2f43() s=" + stream.ToString());
                    // Clearing first means the listed functions replace the stream's earlier set
                    // rather than adding to it.
                    spool.clear_stream(stream);
                    int j = 0;
                    while (j < list.list[i].count)
                    {
                        spool.add_func(stream, list.list[i].func_list[j]);
                        j++;
                    }
                    spool.SetSpoolInfo(stream);
                    i++;
                }
                disp_spool.disp_DshSpool(ref spool);
                ack = formAckSet.get_ack_data(4);
                sdata = new ObdeLia.DshSpoolRsp(ack);
                // A single unit with strack 1 is filled here. Its stream is overwritten on each
                // pass, so it ends up holding the last listed stream. Functions from every entry
                // accumulate in it.
                if (ack != 0)
                {
                    ObdeLia.PrilavelSpoolRspUnit sdataPara = new ObdeLia.PrilavelSpoolRspUnit {
                        strack = 1
                    };
                    int k = 0;
                    while (k < list.count)
                    {
                        sdataPara.stream = list.list[k].stream;
                        // An entry with a count but no function array gets a zero-filled array.
                        // For example, count 2 adds functions 0 and 0 instead of indexing a null
                        // array.
                        if ((list.list[k].count > 0) && (list.list[k].func_list == null))
                        {
                            list.list[k].func_list = new int[list.list[k].count];
                        }
                        int j = 0;
                        while (j < list.list[k].count)
                        {
                            sdataPara.add_func(list.list[k].func_list[j]);
                            j++;
                        }
                        k++;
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
