/*
 * Logs variable definitions and reported variable values. The four per-class methods print the
 * same fields (name, format name, size, current, nominal, maximum and minimum value, units),
 * decoding each raw value pointer with the variable's format and size, and hand list-format
 * variables to disp_linked_var, which looks up each member id and recurses into nested lists.
 * Reported value lists are expanded through disp_L_list_value, which walks the value tree itself
 * rather than the definitions. The static SKIP_LIST_VID switch turns off only the definition-based
 * expansion.
 */
using System;
using System.Collections.Generic;
using ObdeLia;

namespace PrinoRix
{
    class disp_v_info
    {
        /// <summary>
        /// Set to 1, this makes disp_linked_var return at once, so list-format definitions print
        /// their own fields without member lines; the value-list walk does not check it.
        /// </summary>
        static int SKIP_LIST_VID = 0;
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_DshEC(DshEC info)
        {
            OutLog("----- DshEC Class Information -----");
            // An invalid object logs a single marker line and returns before any of its fields are
            // read.
            if (!info.valid)
            {
                OutLog("    !!  invalid");
                return;
            }

            OutLog("    vname = " + info.name);
            // HSMS.get_ic_name turns the numeric format into its name; all four values below are
            // decoded with the same format and size.
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string msg = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + msg);

            OutLog("    units = " + info.units);
            OutLog("");

            // For a list-format variable the member lines follow the blank separator, starting at
            // level 0 with six spaces of indent.
            if (info.format == (int)FMT_CODE.FMT_L)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// disp_DshSV, disp_DshDV and disp_DshV take the same steps as disp_DshEC for their own
        /// classes.
        /// </summary>
        public static void disp_DshSV(DshSV info)
        {
            OutLog("----- DshSV Class Information -----");
            if (!info.valid)
            {
                OutLog("    !!  invalid");
                return;
            }

            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string msg = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + msg);

            OutLog("    units = " + info.units);
            OutLog("");

            if (info.format == (int)FMT_CODE.FMT_L)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }

        public static void disp_DshDV(DshDV info)
        {
            OutLog("----- DshDV Class Information -----");
            if (!info.valid)
            {
                OutLog("    !!  invalid");
                return;
            }

            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string msg = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + msg);

            OutLog("    units = " + info.units);
            OutLog("");

            if (info.format == (int)FMT_CODE.FMT_L)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }

        public static void disp_DshV(DshV info)
        {
            OutLog("----- DshV Class Information -----");
            if (!info.valid)
            {
                OutLog("    !!  invalid");
                return;
            }

            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string msg = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + msg);
            msg = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + msg);

            OutLog("    units = " + info.units);
            OutLog("");

            if (info.format == (int)FMT_CODE.FMT_L)
            {
                disp_linked_var(info.eqid, info.list_vcount, info.list_vid_list, 0);
            }
        }

        public static void disp_DshV_ValueList(int eqid, string title, ref PrilavelV_ValueList rsp_info)
        {
            OutLog(title);
            OutLog("    vid count = " + rsp_info.count.ToString());
            if (rsp_info.count > 0)
            {
                for (int i = 0; i < rsp_info.count; i++)
                {
                    // Entries are numbered from 0 and show the numeric format code, not its name
                    // as the per-class methods do.
                    OutLog("      " + i.ToString() + ". id = " + rsp_info.list[i].vid.ToString());
                    OutLog("         format = " + rsp_info.list[i].format.ToString());
                    OutLog("         size   = " + rsp_info.list[i].size.ToString());
                    string msg = DshLib.DshPtrToFmtDataString(rsp_info.list[i].value, rsp_info.list[i].format, rsp_info.list[i].size);
                    // The value is decoded first for every entry, list or not; list entries are
                    // then expanded below it starting at level 1.
                    OutLog("         v value= " + msg);    // DshV_Value.v_value handles List

                    // Check list
                    if (rsp_info.list[i].format == (int)FMT_CODE.FMT_L)
                    {
                        disp_L_list_value(eqid, ref rsp_info.list[i], 1);
                    }
                }
            }
        }

        public static void disp_L_list_value(int eqid, ref PrilavelV_Value vinfo, int lvl)
        {
            string txt;
            string pad = "      ";  // pre-pad 6 spaces
            // The indent is six spaces plus two per level, so lvl 1 gives eight and lvl 2 gives
            // ten.
            for (int i = lvl; i > 0; i--)
            {
                pad = pad + "  ";
            }
            PrilavelV_ValueList list = vinfo.v_L_list;
            for (int i = 0; i < list.count; i++)
            {
                PrilavelV_Value child = new PrilavelV_Value();
                child = list.list[i];
                // A DshV is built for each child only to look up its name and, for list children,
                // its member count.
                DshV dv = new DshV(eqid, (int)child.vid);
                if (child.format == (int)FMT_CODE.FMT_L)
                {
                    // For a list child the shown value is the member count from the variable
                    // definition, not the number of elements in child.v_L_list.
                    txt = dv.list_vcount.ToString();
                }
                else
                {
                    txt = DshLib.DshPtrToFmtDataString(child.value, child.format, child.size);
                }
                OutLog(pad + i.ToString() + ". vid = " + child.vid.ToString() + "  " + dv.name);
                // Both lines for a child share the same indent, with the value line shifted nine
                // more spaces.
                OutLog(pad + "         value = " + txt);   // DshV_Value.v_value handles List

                // Check list - recursive call
                if (child.format == (int)FMT_CODE.FMT_L)
                {
                    // The recursion receives the local child variable and walks its v_L_list one
                    // level deeper, indented two more spaces.
                    disp_L_list_value(eqid, ref child, (lvl + 1));
                }
            }
        }

        /// <summary>
        /// Logs one value's id, format number and decoded value, without expanding lists.
        /// </summary>
        public static void disp_DshV_Value(PrilavelV_Value info)
        {
            OutLog("----- DshV_Value Class -----");
            OutLog("         id     = " + info.vid.ToString());
            OutLog("         format = " + info.format.ToString());
            OutLog("         size   = " + info.size.ToString());
            string msg = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("         v value= " + msg);    // DshV_Value.v_value handles List
            OutLog("");
        }

        public static void disp_DshEC_NameList(DshEC_NameList rsp_info)
        {
            OutLog("----- S2F30 DshEC_NameList -----");
            OutLog("    vid count = " + rsp_info.count.ToString());
            // A count of zero or less logs just the header and count.
            if (rsp_info.count > 0)
            {
                for (int i = 0; i < rsp_info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". id     = " + rsp_info.list[i].vid.ToString());
                    OutLog("         name   = " + rsp_info.list[i].name);
                    OutLog("         format = " + rsp_info.list[i].format.ToString());
                    OutLog("         size   = " + rsp_info.list[i].size.ToString());

                    // Minimum, maximum and default values are all decoded with the entry's own
                    // format and size.
                    string msg = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecmin, rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         min_val= " + msg);
                    msg = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecmax, rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         max_val= " + msg);
                    msg = DshLib.DshPtrToFmtDataString(rsp_info.list[i].ecdef, rsp_info.list[i].format, rsp_info.list[i].size);
                    OutLog("         default= " + msg);

                    OutLog("         units  = " + rsp_info.list[i].units);
                }
            }
        }

        /// <summary>
        /// Only id, name and units are logged for each status variable name entry.
        /// </summary>
        public static void disp_DshSV_NameList(DshSV_NameList rsp_info)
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

        // Debug print utility - Recursive
        public static void disp_linked_var(int eqid, Int32 v_count, UInt32[] v_list, int lvl)
        {
            if (SKIP_LIST_VID == 1) return;

            string txt;
            string pad = "      ";  // pre-pad 6 spaces
            for (int i = lvl; i > 0; i--)
            {
                pad = pad + "  ";
            }

            // v_list must hold at least v_count ids; a count of zero or less logs nothing.
            for (int i = 0; i < v_count; i++)
            {
                // Each member id is looked up with the equipment id, and the DshV supplies
                // validity, name, format, value and nested member list.
                DshV dv = new DshV(eqid, (int)v_list[i]);
                // An invalid vid is reported and skipped.
                if (!dv.valid)
                {
                    OutLog(" !! vid : " + v_list[i].ToString() + " invalid id");
                    // The invalid object is disposed before moving on, and the loop index still
                    // advances, so later members keep their positions in the numbering.
                    dv.Dispose();
                    continue;
                }

                // Recursive
                if (dv.format == (int)FMT_CODE.FMT_L)
                {
                    // List members show their member count as the value, other members their
                    // decoded value.
                    txt = dv.list_vcount.ToString();
                }
                else
                {
                    txt = DshLib.DshPtrToFmtDataString(dv.value, dv.format, dv.size);
                }

                OutLog(pad + i.ToString() + ". vid = " + dv.id.ToString() + "  " + dv.name);
                OutLog(pad + "         value = " + txt);

                if (dv.format == (int)FMT_CODE.FMT_L)
                {
                    // For example, a list variable with two members, the second itself a
                    // two-member list, logs members 0 and 1 with six spaces of indent, then the
                    // second member's own members 0 and 1 with eight.
                    disp_linked_var(eqid, dv.list_vcount, dv.list_vid_list, lvl + 1);
                }
            }
        }
    }
}
