/*
 * Handles an S16F17 job dequeue request and replies with S16F18. A nonempty id list deletes each
 * named job. An empty list deletes every job that get_id_list reports. Ids whose delete succeeds
 * are joined into the reply's job id field, and each failure becomes an error entry. The ack stays
 * 0 whenever any delete fails.
 */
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
            int ack = 0;
            int err_count = 0;
            // The error and deleted arrays hold 256 entries. The delete-all path asks get_id_list
            // for at most that many ids.
            int[] err_codes = new int[0x100];
            string[] err_texts = new string[0x100];
            int deleted_count = 0;
            string[] deleted_ids = new string[0x100];
            int ei = prlist.decode(ref smsg);
            if (ei == 0)
            {
                int i;
                disp_prj_info.disp_DshPrjIdList(ref prlist);
                if (prlist.count > 0)
                {
                    i = 0;
                    while (i < prlist.count)
                    {
                        ObdeLia.DshPrj prj = new ObdeLia.DshPrj(eqid);
                        // A fresh DshPrj is created and disposed for each id. A negative result
                        // counts as a failed delete and is recorded with the list position as its
                        // error code and the id as its text.
                        ei = prj.delete(prlist.list[i]);
                        prj.Dispose();
                        if (ei < 0)
                        {
                            err_codes[err_count] = i;
                            err_texts[err_count] = prlist.list[i];
                            err_count++;
                        }
                        else
                        {
                            deleted_ids[deleted_count++] = prlist.list[i];
                        }
                        i++;
                    }
                    // The configured ack at index 0x18 is read only when every delete succeeded. A
                    // setting of 0 injects one error with code 5 and text "TestError".
                    if (err_count == 0)
                    {
                        ack = formAckSet.get_ack_data(0x18);
                        if (ack == 0)
                        {
                            err_count = 1;
                            err_codes[0] = 5;
                            err_texts[0] = "TestError";
                        }
                    }
                    sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                    OutLog("**** err_count=" + err_count.ToString());
                    if (err_count > 0)
                    {
                        i = 0;
                        while (i < err_count)
                        {
                            sdata.add_error(err_codes[i], err_texts[i]);
                            i++;
                        }
                    }
                    i = 0;
                    while (i < deleted_count)
                    {
                        sdata.prjid = sdata.prjid + deleted_ids[i];
                        i++;
                    }
                }
                else
                {
                    string[] name_list;
                    int j;
                    OutLog("  delete all prj");
                    ObdeLia.DshPrj prj = new ObdeLia.DshPrj(eqid);
                    string[] prjid = new string[0x100];
                    name_list = new string[0x100];
                    // get_id_list fills prjid and name_list and returns how many ids it wrote. If
                    // it returns none, the loop is skipped and the ack still becomes 1 below.
                    int id_count = prj.get_id_list(prjid, name_list, 0x100);
                    j = 0;
                    while (j < id_count)
                    {
                        ei = prj.delete(prjid[j]);
                        if (ei < 0)
                        {
                            // On the delete-all path every failure uses error code 1, with the
                            // failed id as its text.
                            err_codes[err_count] = 1;
                            err_texts[err_count++] = prjid[j];
                        }
                        else
                        {
                            deleted_ids[deleted_count++] = prjid[j];
                        }
                        j++;
                    }
                    prj.Dispose();
                    if (err_count == 0)
                    {
                        // Here the ack does not come from a setting: it is 1 when nothing failed
                        // and stays 0 otherwise.
                        ack = 1;
                    }
                }
                // The reply that is sent is the one built here, from the deleted ids and errors of
                // whichever path ran. For example, deleting A and B while C fails gives prjid "AB"
                // and one error naming C.
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                int del_index = 0;
                while (del_index < deleted_count)
                {
                    sdata.prjid = sdata.prjid + deleted_ids[del_index];
                    del_index++;
                }
                int err_index = 0;
                while (err_index < err_count)
                {
                    sdata.add_error(err_codes[err_index], err_texts[err_index]);
                    err_index++;
                }
            }
            else
            {
                OutLog("  !! S16F17 decode error");
                ack = 0;
                err_count = 1;
                sdata = new ObdeLia.DshS16MultiPrjRsp(ack);
                sdata.add_error(5, "decode error");
            }
            // The reply is logged with its contents before it is sent.
            disp_prj_info.disp_DshS16MultiPrjRsp(0x12, ref sdata);
            ObdeLia.PrilavelS16F18Response response = new ObdeLia.PrilavelS16F18Response(eqid);
            response.response(trid, sdata);
            prlist.Dispose();
            sdata.Dispose();
            response.Dispose();
        }
    }
}
