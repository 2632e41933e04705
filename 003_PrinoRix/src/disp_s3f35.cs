/*
 * Logs an S3F35 reticle job request and its S3F36 reply. The request holds three native pointer
 * arrays (attributes, remove instructions and place instructions), each copied into a managed
 * IntPtr array by count and unmarshalled entry by entry, and every remove instruction carries its
 * own nested attribute array. All attribute records go through disp_attr_info, which reads
 * attrdata as text, an inline integer or a pointer to a slot map structure depending on
 * attr_index.
 */
using System;
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    class disp_s3f35
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_TS3F35_INFO(TS3F35_INFO info)
        {
            OutLog("*----- S3F35 Information ------");
            OutLog("    jobaction   = " + Marshal.PtrToStringAnsi(info.jobaction));
            OutLog("    podid       = " + Marshal.PtrToStringAnsi(info.podid));

            OutLog("    attr_count  = " + info.attr_count.ToString());
            // Every list here follows the same pattern: a count of zero or less skips both the
            // copy and the unmarshalling, so the list pointer is not touched.
            if (info.attr_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.attr_count];
                Marshal.Copy(info.attr_list, ptr_list, 0, info.attr_count);

                for (int i = 0; i < info.attr_count; i++)
                {
                    TRTC_ATTR_INFO at = (TRTC_ATTR_INFO)Marshal.PtrToStructure(ptr_list[i], typeof(TRTC_ATTR_INFO));
                    disp_attr_info(ref at);
                }
            }

            OutLog("    remove count= " + info.remove_inst_count.ToString());
            if (info.remove_inst_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.remove_inst_count];
                Marshal.Copy(info.remove_inst_list, ptr_list, 0, info.remove_inst_count);

                for (int i = 0; i < info.remove_inst_count; i++)
                {
                    TRTC_REMOVE_INST_INFO rm = (TRTC_REMOVE_INST_INFO)Marshal.PtrToStructure(ptr_list[i], typeof(TRTC_REMOVE_INST_INFO));
                    
                    // Each instruction is numbered from 0 with its reticle id, then its
                    // instruction text on a further indented line.
                    OutLog("     " + i.ToString() + ". " + Marshal.PtrToStringAnsi(rm.ret_id));
                    OutLog("        " + Marshal.PtrToStringAnsi(rm.inst));
                    OutLog("        attr_count  = " + rm.attr_count.ToString());
                    // The nested attribute list uses the remove instruction's own count and
                    // pointer array and is printed with the same layout as the top-level
                    // attributes.
                    if (rm.attr_count > 0)
                    {
                        IntPtr[] ptr_attr_list = new IntPtr[rm.attr_count];
                        Marshal.Copy(rm.attr_list, ptr_attr_list, 0, rm.attr_count);

                        for (int j = 0; j < rm.attr_count; j++)
                        {
                            TRTC_ATTR_INFO at = (TRTC_ATTR_INFO)Marshal.PtrToStructure(ptr_attr_list[j], typeof(TRTC_ATTR_INFO));
                            disp_attr_info(ref at);
                        }
                    }
                }
           }

            OutLog("    place_count  = " + info.place_inst_count.ToString());
            if (info.place_inst_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.place_inst_count];
                Marshal.Copy(info.place_inst_list, ptr_list, 0, info.place_inst_count);

                for (int i = 0; i < info.place_inst_count; i++)
                {
                    TRTC_PLACE_INST_INFO pl = (TRTC_PLACE_INST_INFO)Marshal.PtrToStructure(ptr_list[i], typeof(TRTC_PLACE_INST_INFO));
                    OutLog("     " + i.ToString() + ". " + Marshal.PtrToStringAnsi(pl.ret_id));
                    OutLog("        " + Marshal.PtrToStringAnsi(pl.inst));
                }
           }  
        }

        public static void disp_attr_info(ref TRTC_ATTR_INFO info)
        {
            OutLog("      attrid   = " + Marshal.PtrToStringAnsi(info.attrid));

            // For the text attributes attrdata points to ANSI text; for the integer ones the
            // number is stored in the pointer field itself, so ATTR_SETCOUNT with attrdata holding
            // 5 logs attrdata = 5.
            switch (info.attr_index)
            {
                case TRTC_ATTRINDEX.ATTR_CHUCKID:     // s32 - ATTR_CHUCKID=0;	
                case TRTC_ATTRINDEX.ATTR_RECIPEID:    // s32 - ATTR_RECIPEID=1;
                case TRTC_ATTRINDEX.ATTR_JOBID:       // s32 - ATTR_JOBID=6;
                    OutLog("      attrdata = " + Marshal.PtrToStringAnsi(info.attrdata));
                    break;

                case TRTC_ATTRINDEX.ATTR_SETCOUNT:    // u32 - ATTR_SETCOUNT=2;
                case TRTC_ATTRINDEX.ATTR_RETURNMODE:  // u32 - ATTR_RETURNMODE=3;
                case TRTC_ATTRINDEX.ATTR_OVERRIDE:    // u32 - ATTR_OVERRIDE=4;
                case TRTC_ATTRINDEX.ATTR_SLOTCALLIST: // u32 - ATTR_SLOTCALLIST=7;
                case TRTC_ATTRINDEX.ATTR_POD_TRANFLAG:// u32 - ATTR_POD_TRANFLAG=9;
                    OutLog("      attrdata = " + ((int)info.attrdata).ToString());
                    break;

                case TRTC_ATTRINDEX.ATTR_SLOTMAP:     // STRUCT - TPACT_SLOTMAP #define SEMI_slotmap u2[256]	  (0, 1, 2	No Substrate)
                    // A zero attrdata returns from the method before any slot data is read, so
                    // nothing past the attrid line is logged for it.
                    if (info.attrdata == IntPtr.Zero) return;

                    TPACT_CONTENTMAP cmap = (TPACT_CONTENTMAP)Marshal.PtrToStructure(info.attrdata, typeof(TPACT_CONTENTMAP));
                    OutLog("      attrdata - count = " + cmap.count);
                    if (cmap.count > 0)
                    {
                        IntPtr[] ptr_list = new IntPtr[cmap.count];

                        // cmap.slotid points to an array of cmap.count string pointers; each
                        // pointer is copied out and then read as ANSI text.
                        Marshal.Copy(cmap.slotid, ptr_list, 0, cmap.count);
                        for (int i = 0; i < cmap.count; i++)
                        {
                            OutLog("         slotid  = " + Marshal.PtrToStringAnsi(ptr_list[i]));
                        }
                    }
                    break;

                case TRTC_ATTRINDEX.ATTR_CAL_SLOTMAP: // s2(slotmap) u2[256] (1,2,3,4, ... No Access)
                    if (info.attrdata == IntPtr.Zero) return;

                    TPACT_SLOTMAP smap = (TPACT_SLOTMAP)Marshal.PtrToStructure(info.attrdata, typeof(TPACT_SLOTMAP));
                    OutLog("      attrdata - count = " + smap.count);
                    if (smap.count > 0)
                    {
                        int[] list = new int[smap.count];

                        // Here smap.count 32-bit integers are copied straight into an int array,
                        // so a count of 3 logs three slotmap lines.
                        Marshal.Copy(smap.slotmap, list, 0, smap.count);
                        for (int i = 0; i < smap.count; i++)
                        {
                            OutLog("        slotmap = " + list[i].ToString());
                        }
                    }
                    break;

                default:
                    // Any other index logs this marker in place of a value.
                    OutLog("     ????");
                    break;

            }
        }

        /// <summary>
        /// Unlike the S14F20 reply, each error here is printed inline as a numbered code and text
        /// rather than through disp_err_info.
        /// </summary>
        public static void disp_TS3F36_ERR_INFO(ref TS3F36_ERR_INFO info)
        {
            OutLog("----- S3F36 error information -----");
            OutLog("  rpmack = " + info.rpmack.ToString());
            OutLog("  count  = " + info.err_count.ToString());
            if (info.err_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.err_count];
                Marshal.Copy(info.err_list, ptr_list, 0, info.err_count);

                for (int i = 0; i < info.err_count; i++)
                {
                    TERR_INFO err = (TERR_INFO)Marshal.PtrToStructure(ptr_list[i], typeof(TERR_INFO));
                    OutLog("   " + i + ".  err_code = " + err.errcode.ToString());
                    OutLog("       err_text = " + Marshal.PtrToStringAnsi(err.errtext));
                }
            }
        }
    }
}
