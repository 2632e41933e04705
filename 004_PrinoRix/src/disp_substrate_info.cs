/*
 * Logs a DshSubst object. One method prints its identity, location and status fields in a fixed
 * order, and the other walks its location history. Both only read the object passed in.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_substrate_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshSubst(ref ObdeLia.DshSubst info)
        {
            OutLog("----- DshSubst Class Information ----");

            OutLog("   state           = " + info.state.ToString());
            // String fields are concatenated directly, so a null field prints as an empty value.
            OutLog("   name            = " + info.name);

            OutLog("   acquired_id     = " + info.acquired_id);
            OutLog("   lot_id          = " + info.lot_id);
            OutLog("   location        = " + info.location);
            OutLog("   source          = " + info.source);
            OutLog("   destination     = " + info.destination);
            OutLog("   batch_location  = " + info.batch_location);
            OutLog("   pos_in_batch    = " + info.pos_in_batch);

            OutLog("   id_status       = " + info.id_status.ToString());
            OutLog("   material_status = " + info.material_status.ToString());
            OutLog("   proc_state      = " + info.proc_state.ToString());
            OutLog("   loc_state       = " + info.loc_state.ToString());
            OutLog("   usage           = " + info.usage.ToString());
            OutLog("   type            = " + info.type.ToString());

            // Only the history count is shown here; disp_DshLocHist prints the entries themselves.
            OutLog("   hist_count      = " + info.hist_count.ToString());
        }

        public static void disp_DshLocHist(ref ObdeLia.DshSubst info)
        {
            OutLog("----- DshSubst - LocHist information -----");
            OutLog("  hist count = " + info.hist_count.ToString());
            if (info.hist_count > 0)
            {
                // hist_list is indexed up to hist_count, so it must hold at least that many
                // entries.
                for (int i = 0; i < info.hist_count; i++)
                {
                    OutLog("    " + i.ToString() + ". Location = " + info.hist_list[i].location);
                    OutLog("       TimeIn     = " + info.hist_list[i].time_in);
                    OutLog("       TimeOut    = " + info.hist_list[i].time_out);
                }
            }
        }
    }
}
