/*
 * Logs limit-monitoring structures through DshLog.log: a list of limits per variable, a response
 * list with acknowledge codes per variable and per limit id, and an S2F48 response list.
 * disp_DshLimitList walks its list and hands each entry to disp_DshLimit, so both print the same
 * per-limit layout. Each value stored behind a pointer is turned into text by
 * DshLib.DshPtrToFmtDataString, using the record's format code and a size of 1.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_limit_info
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshLimitList(ref PrilavelLimitList info)
        {
            OutLog("===== DshLimitList Information =====");
            OutLog("    vid count  = " + info.count.ToString());
            for (int k = 0; k < info.count; k++)
            {
                // The element goes through a local variable so the call can take it by ref;
                // disp_DshLimit only reads its fields.
                DshLimit limit = info.list[k];
                disp_DshLimit(ref  limit);
            }

            OutLog("");
        }
        public static void disp_DshLimit(ref DshLimit info)
        {
            OutLog("----- DshLimit Class Information -----");
            OutLog("    vid            = " + info.vid.ToString() + "  " + info.name);
            OutLog("    limitid count  = " + info.count.ToString());
            // With a count of zero, only the vid line, the count line and a blank line are
            // written.
            if (info.count > 0)
            {
                string str;
                for (int i = 0; i < info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". limit id = " + info.id_list[i].ToString());
                    // upper_db[i] and lower_db[i] are each passed with the single format shared by
                    // the whole variable and a size of 1.
                    str = DshLib.DshPtrToFmtDataString(info.upper_db[i], info.format, 1);
                    OutLog("         upperdb  = " + str);
                    str = DshLib.DshPtrToFmtDataString(info.lower_db[i], info.format, 1);
                    OutLog("         lowerdb  = " + str);
                }
            }
            
            OutLog("");
        }
        public static void disp_DshLimitRspList(int eqid, ref PrilavelLimitRspList info)
        {
            OutLog("----- DshLimitRspList Class Information -----");
            OutLog("    vlaack   = " + info.vlaack.ToString());
            OutLog("    count    = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // The response does not hold the variable name, so a DshV is built from eqid and
                // the vid to get the name for display.
                DshV v = new DshV(eqid, info.list[i].vid);
                OutLog("    " + i.ToString() + ". vid    = " + info.list[i].vid.ToString() + "  " + v.name);
                OutLog("       lvack  = " + info.list[i].lvack.ToString());
                OutLog("       idcount= " + info.list[i].count.ToString());
                // limit_id and limitack are parallel arrays: the j-th ack belongs to the j-th
                // limit id.
                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("         " + j.ToString() + ". limitid = " + info.list[i].limit_id[j].ToString());
                    OutLog("            limitack= " + info.list[i].limitack[j].ToString());
                }

            }
        }
        public static void disp_DshS2F48LimitRspList(int eqid, ref DshS2F48LimitRspList info)
        {
            OutLog("----- DshS2F48LimitRspList Class Information -----");
            OutLog("    count    = " + info.count.ToString());
            string str;
            for (int i = 0; i < info.count; i++)
            {
                // Each S2F48 entry carries its own name, units, format and min/max values, so no
                // lookup by eqid is made and eqid is not used in this method.
                OutLog("        " + i.ToString() + ". vid   = " + info.list[i].vid.ToString() + "  " + info.list[i].name);
                OutLog("           units = " + info.list[i].units);
                OutLog("           limitid count  = " + info.list[i].count.ToString());
                str = DshLib.DshPtrToFmtDataString(info.list[i].limit_max, info.list[i].format, 1);
                OutLog("           limit_max      = " + str);
                str = DshLib.DshPtrToFmtDataString(info.list[i].limit_min, info.list[i].format, 1);
                OutLog("           limit_min      = " + str);
                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("           " + j.ToString() + ". limit id = " + info.list[i].id_list[j].ToString());
                    str = DshLib.DshPtrToFmtDataString(info.list[i].upper_db[j], info.list[i].format, 1);
                    OutLog("              upperdb  = " + str);
                    str = DshLib.DshPtrToFmtDataString(info.list[i].lower_db[j], info.list[i].format, 1);
                    OutLog("              lowerdb  = " + str);
                }
            }
        }

    }
}
