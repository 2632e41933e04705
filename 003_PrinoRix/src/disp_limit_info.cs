/*
 * Logs variable limit data. disp_DshLimitList prints a list by calling disp_DshLimit once per
 * entry. disp_DshLimitRspList prints a reply with acknowledge codes for each limit ID.
 * disp_DshS2F48LimitRspList prints each variable's units, overall bounds and per-limit bounds.
 * Every bound is one value in the format shared by its variable. Names come from the entry itself,
 * except in disp_DshLimitRspList, where a DshV built for the variable supplies them.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_limit_info
    {
        static void OutLog(string str)
        {
            DshLog.log (str + "\n");
        }
        static public void disp_DshLimitList(PrilavelLimitList info)
        {
            OutLog("===== DshLimitList Information =====");
            OutLog("    vid count  = " + info.count.ToString ());
            for (int i = 0; i < info.count; i++)
            {
                DshLimit limit = info.list[i];
                // Each entry adds its own header and trailing blank line, so a list of 3 gives 3
                // blocks under one heading.
                disp_DshLimit(limit);
            }
            OutLog("");
        }

        /// <summary>
        /// Prints the variable's ID and name, then the upper and lower deadband for each limit ID
        /// at the same index.
        /// </summary>
        static public void disp_DshLimit(DshLimit info)
        {
            OutLog("----- DshLimit Class Information -----");
            OutLog("    vid            = " + info.vid.ToString() + "  " + info.name);
            OutLog("    limitid count  = " + info.count.ToString());
            if (info.count > 0)
            {
                string str;
                for (int i = 0; i < info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". limit id = " + info.id_list[i].ToString());
                    // Size 1 is passed because each upper_db or lower_db element is a single value
                    // in the variable's one format.
                    str = DshLib.DshPtrToFmtDataString(info.upper_db[i], info.format, 1);
                    OutLog("         upperdb  = " + str);
                    str = DshLib.DshPtrToFmtDataString(info.lower_db[i], info.format, 1);
                    OutLog("         lowerdb  = " + str);
                }
            }
            OutLog("");
        }

        static public void disp_DshLimitRspList(int eqid, PrilavelLimitRspList info)
        {
            OutLog("----- DshLimitRspList Class Information -----");
            OutLog("    vlaack   = " + info.vlaack.ToString());
            OutLog("    count    = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // The reply carries only the vid, so a DshV for eqid and that vid supplies the
                // name shown beside it.
                DshV v = new DshV(eqid, info.list[i].vid);
                OutLog("    " + i.ToString() + ". vid    = " + info.list[i].vid.ToString() + "  " + v.name);
                OutLog("       lvack  = " + info.list[i].lvack.ToString());
                OutLog("       idcount= " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    // limit_id and limitack are read at the same index j, so both must hold count
                    // entries.
                    OutLog("         " + j.ToString() + ". limitid = " + info.list[i].limit_id[j].ToString());
                    OutLog("            limitack= " + info.list[i].limitack[j].ToString());
                }
            }
        }

        static public void disp_DshS2F48LimitRspList(int eqid, DshS2F48LimitRspList info)
        {
            OutLog("----- DshS2F48LimitRspList Class Information -----");
            OutLog("    count    = " + info.count.ToString());
            string str;
            for (int i = 0; i < info.count; i++)
            {
                OutLog("        " + i.ToString() + ". vid   = " + info.list[i].vid.ToString() + "  " + info.list[i].name);
                OutLog("           units = " + info.list[i].units);
                OutLog("           limitid count  = " + info.list[i].count.ToString());
                // limit_max and limit_min are printed once per variable, before its per-limit
                // bounds.
                str = DshLib.DshPtrToFmtDataString(info.list[i].limit_max, info.list[i].format, 1);
                OutLog("           limit_max      = " + str);
                str = DshLib.DshPtrToFmtDataString(info.list[i].limit_min, info.list[i].format, 1);
                OutLog("           limit_min      = " + str);
                for (int j = 0; j < info.list[i].count ; j++)
                {
                    OutLog ("           " + j.ToString() + ". limit id = " + info.list[i].id_list[j].ToString());
                    str = DshLib.DshPtrToFmtDataString(info.list[i].upper_db[j], info.list[i].format, 1);
                    OutLog ("              upperdb  = " + str);
                    str = DshLib.DshPtrToFmtDataString(info.list[i].lower_db[j], info.list[i].format, 1);
                    OutLog ("              lowerdb  = " + str);
                }
            }
        }

    }
}
