/*
 * Logs variables of several kinds and the value lists returned for them. The four
 * DshEC/DshSV/DshDV/DshV dumps share one layout. Each stops on an invalid object, otherwise prints
 * name, format and size, then value, nominal, max and min formatted by DshLib using format and
 * size, then units. A format of 0 marks a list variable, whose member ids disp_linked_var expands
 * by building a DshV per id and recursing into nested lists. disp_L_list_value does the same for
 * value trees already held in PrilavelV_Value; the remaining methods dump name lists and single
 * values.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_v_info
    {
        /// <summary>
        /// When this is 1, disp_linked_var returns at once and list variables show only their own
        /// lines; any other value leaves expansion on.
        /// </summary>
        static int SKIP_LIST_VID = 0;
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshEC(ref DshEC info)
        {
            string str2;
            OutLog("----- DshEC Class Information -----");
            // An invalid object stops the dump after this line, so none of its value pointers are
            // read.
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            // Value, nominal, max and min are all formatted with the variable's own format and
            // size.
            str2 = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str2);
            
            OutLog("    units = " + info.units);


            OutLog("");

            // Format 0 is the list format, so the member ids are expanded below the header one
            // level deeper.
            if (info.format == 0)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }
        public static void disp_DshSV(ref DshSV info)
        {
            string str2;
            OutLog("----- DshSV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str2 = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str2);
            
            OutLog("    units = " + info.units);


            OutLog("");

            if (info.format == 0)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }
        public static void disp_DshDV(ref DshDV info)
        {
            string str2;
            OutLog("----- DshDV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str2 = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str2);
            
            OutLog("    units = " + info.units);


            OutLog("");

            if (info.format == 0)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }
        public static void disp_DshV(ref DshV info)
        {
            string str2;
            OutLog("----- DshV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str2 = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str2);
            str2 = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str2);
            
            OutLog("    units = " + info.units);


            OutLog("");

            if (info.format == 0)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Prints v_count member ids of a list variable, indented six spaces plus two per lvl. Each
        /// id is looked up as a DshV. An invalid id prints a warning and is skipped; a valid list
        /// member shows its member count as its value and is expanded at lvl + 1.
        /// </summary>
        public static void disp_linked_var(int eqid, int v_count, uint[] v_list, int lvl)
        {
            if (SKIP_LIST_VID == 1) return;

            string str;
            string str2;
            DshV v_item;
            int j;

            str2 = "      ";
            for (j = lvl; j > 0; j--) str2 += "  ";

            // v_list must hold at least v_count ids.
            for (int i = 0; i < v_count; i++)
            {
                v_item = new DshV(eqid, v_list[i]);
                if (v_item.valid == false)
                {
                    OutLog(" !! vid : " + v_list[i].ToString() + " invalid id");
                    // The invalid DshV is disposed before moving on to the next id.
                    v_item.Dispose();
                    continue;
                }
                // For a list, the value column shows how many members it has, such as 3, rather
                // than formatted data.
                if (v_item.format == 0)
                {
                    str = v_item.list_vcount.ToString();
                }
                else
                {
                    str = DshLib.DshPtrToFmtDataString(v_item.value, v_item.format, v_item.size);
                }
                OutLog(str2 + i.ToString() + ". vid = " + v_item.id.ToString() + "  " + v_item.name);
                OutLog(str2 + "         value = " + str);

                if (v_item.format == 0)
                {
                    disp_linked_var(eqid, v_item.list_vcount, v_item.list_vid_list, lvl + 1);
                }
            }
        }

        /// <summary>
        /// Prints a value list under the given title. Each entry shows id, format, size and
        /// formatted value, and format 0 entries are expanded by disp_L_list_value starting at lvl
        /// 1.
        /// </summary>
        public static void disp_DshV_ValueList(int eqid, string title, ref PrilavelV_ValueList rsp_info)
        {
            string str;

            OutLog(title);
            OutLog("    vid count = " + rsp_info.count.ToString());

            if (rsp_info.count > 0)
            {
                for (int i = 0; i < rsp_info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". id = " + rsp_info.list[i].vid.ToString());
                    OutLog("         format = " + rsp_info.list[i].format.ToString());
                    OutLog("         size   = " + rsp_info.list[i].size.ToString());
                    str = DshLib.DshPtrToFmtDataString(rsp_info.list[i].value,
                                rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         v value= " + str);

                    if (rsp_info.list[i].format == 0)
                    {
                        disp_L_list_value(eqid, ref rsp_info.list[i], 1);
                    }
                }
            }
        }

        /// <summary>
        /// Walks the children already stored in vinfo.v_L_list instead of looking up member ids, so
        /// it shows the values actually received. A DshV is built for each child only to get its
        /// name and, for lists, list_vcount. The indent is six spaces plus two per lvl, so lvl 1
        /// gives eight.
        /// </summary>
        public static void disp_L_list_value(int eqid, ref PrilavelV_Value vinfo, int lvl)
        {
            string lstr;
            string sstr = "      ";
            for (int i = lvl; i > 0; i--)
            {
                sstr += "  ";
            }
            PrilavelV_ValueList lilist = vinfo.v_L_list;

            for (int j = 0; j < lilist.count; j++)
            {
                PrilavelV_Value lval = new PrilavelV_Value();
                lval = lilist.list[j];
                DshV lvv = new DshV(eqid, lval.vid);
                if (lval.format == 0)
                {
                    // For a nested list, the count shown comes from the variable definition, while
                    // the recursion below walks the received child list.
                    lstr = lvv.list_vcount.ToString();
                }
                else
                {
                    lstr = DshLib.DshPtrToFmtDataString(lval.value, lval.format, lval.size);
                }
                OutLog(sstr + j.ToString() + ". vid = " + lval.vid.ToString() + "  " + lvv.name);
                OutLog(sstr + "         value = " + lstr);

                if (lval.format == 0)
                {
                    // The recursion passes the local copy lval, and its children are read from
                    // that copy's v_L_list.
                    disp_L_list_value(eqid, ref lval, lvl + 1);
                }
            }


        }
        /// <summary>
        /// Dumps a single value without expanding lists; a format 0 value is still passed only
        /// through DshPtrToFmtDataString.
        /// </summary>
        public static void disp_DshV_Value(ref PrilavelV_Value info)
        {
            string str;
            OutLog("----- DshV_Value Class -----");
            OutLog("         id     = " + info.vid.ToString());
            OutLog("         format = " + info.format.ToString());
            OutLog("         size   = " + info.size.ToString());
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("         v value= " + str);
            OutLog("");
        }

        /// <summary>
        /// Each entry's min, max and default pointers are formatted with that entry's own format
        /// and size.
        /// </summary>
        public static void disp_DshEC_NameList(ref DshEC_NameList rsp_info)
        {
            string str;

            OutLog("----- S2F30 DshEC_NameList -----");
            OutLog("    vid count = " + rsp_info.count.ToString());
            if (rsp_info.count > 0)
            {
                for (int i = 0; i < rsp_info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". id     = " + rsp_info.list[i].vid.ToString());
                    OutLog("         name   = " + rsp_info.list[i].name);
                    OutLog("         format = " + rsp_info.list[i].format.ToString());
                    OutLog("         size   = " + rsp_info.list[i].size.ToString());
                    str = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecmin,
                                rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         min_val= " + str);
                    str = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecmax,
                                rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         max_val= " + str);
                    str = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecdef,
                                rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         default= " + str);
                    OutLog("         units  = " + rsp_info.list[i].units);
                }
            }
        }

        /// <summary>
        /// Only id, name and units are printed, since this list has no value pointers to format.
        /// </summary>
        public static void disp_DshSV_NameList(ref DshSV_NameList rsp_info)
        {
            OutLog("----- S1F12 DshSV_NameList -----");
            OutLog("    vid count = " + rsp_info.count.ToString());
            if (rsp_info.count > 0)
            {
                for (int i = 0; i < rsp_info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". id     = " + rsp_info.list[i].vid.ToString());
                    OutLog("         name   = " + rsp_info.list[i].name);
                    OutLog("         units  = " + rsp_info.list[i].units);
                }
            }
        }
    }
}
