/*
 * Writes a readable dump of an S3F35 record and an S3F36 error reply to DshLog, one line per
 * OutLog call. The S3F35 dump reads ANSI strings and counted pointer arrays out of unmanaged
 * memory. For each list field, Marshal.Copy first copies the native pointer array into an
 * IntPtr[], then each element is turned into a managed struct with PtrToStructure. Attribute
 * entries, at the top level or nested under a remove instruction, all go through disp_attr_info,
 * which uses attr_index to decide how to read attrdata. The code only reads native memory and
 * releases none of it, so the native structures must stay valid for the whole call.
 */
using System;
using ObdeLia;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class disp_s3f35
    {
        /// <summary>
        /// Adds the newline here, so callers pass text without line endings and each call becomes
        /// one log line.
        /// </summary>
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_TS3F35_INFO(ref ObdeLia.TS3F35_INFO info)
        {
            OutLog("*----- S3F35 Information ------");
            OutLog("    jobaction   = " + Marshal.PtrToStringAnsi(info.jobaction));
            OutLog("    podid       = " + Marshal.PtrToStringAnsi(info.podid));
            OutLog("    attr_count  = " + info.attr_count.ToString());

            int i, j;
            ObdeLia.TRTC_ATTR_INFO rtc_attr;
            ObdeLia.TRTC_REMOVE_INST_INFO rtc_remove;
            ObdeLia.TRTC_PLACE_INST_INFO rtc_place;
            IntPtr[] ptr_list;
            // Checking for a positive count keeps attr_list from being read when the list is
            // empty; a zero count prints only the count line above.
            if (info.attr_count > 0)
            {
                ptr_list = new IntPtr[info.attr_count];
                // attr_list is read as a native array of attr_count pointers, one per attribute
                // struct; for example, attr_count 3 copies three pointer-sized values starting at
                // attr_list.
                Marshal.Copy(info.attr_list, ptr_list, 0, info.attr_count);
                for (i = 0; i < info.attr_count; i++)
                {
                    // Each pointer is marshalled into a new managed copy of the attribute struct;
                    // disp_attr_info only reads that copy and does not change it.
                    rtc_attr = (ObdeLia.TRTC_ATTR_INFO)Marshal.PtrToStructure(
                                    ptr_list[i], typeof(ObdeLia.TRTC_ATTR_INFO));
                    disp_attr_info(ref rtc_attr);
                }
            }

            OutLog("    remove count= " + info.remove_inst_count.ToString());
            if (info.remove_inst_count > 0)
            {
                ptr_list = new IntPtr[info.remove_inst_count];
                Marshal.Copy(info.remove_inst_list, ptr_list, 0, info.remove_inst_count);
                for (i = 0; i < info.remove_inst_count; i++)
                {
                    rtc_remove = (ObdeLia.TRTC_REMOVE_INST_INFO)Marshal.PtrToStructure(
                                    ptr_list[i], typeof(ObdeLia.TRTC_REMOVE_INST_INFO));
                    // Remove entries are numbered from 0 and print ret_id and inst on separate
                    // lines, followed by that entry's own attribute list.
                    OutLog("     " + i.ToString() + ". "
                                    + Marshal.PtrToStringAnsi(rtc_remove.ret_id));
                    OutLog("        "
                                    + Marshal.PtrToStringAnsi(rtc_remove.inst));
                    OutLog("        attr_count  = "
                                    + rtc_remove.attr_count.ToString());
                    if (rtc_remove.attr_count > 0)
                    {
                        // A separate array and index j are used here because reusing ptr_list or i
                        // would break the outer loop over remove entries.
                        IntPtr[] ptr_list2 = new IntPtr[rtc_remove.attr_count];
                        Marshal.Copy(rtc_remove.attr_list, ptr_list2, 0, rtc_remove.attr_count);
                        for (j = 0; j < rtc_remove.attr_count; j++)
                        {
                            rtc_attr = (ObdeLia.TRTC_ATTR_INFO)Marshal.PtrToStructure(
                                            ptr_list2[j], typeof(ObdeLia.TRTC_ATTR_INFO));
                            disp_attr_info(ref rtc_attr);
                        }
                    }
                }
            }

            OutLog("    place_count  = " + info.place_inst_count.ToString());
            // Place entries print only ret_id and inst; no attribute list is read for them.
            if (info.place_inst_count > 0)
            {
                ptr_list = new IntPtr[info.place_inst_count];
                Marshal.Copy(info.place_inst_list, ptr_list, 0, info.place_inst_count);
                for (i = 0; i < info.place_inst_count; i++)
                {
                    rtc_place = (ObdeLia.TRTC_PLACE_INST_INFO)Marshal.PtrToStructure(
                                    ptr_list[i], typeof(ObdeLia.TRTC_PLACE_INST_INFO));
                    OutLog("     " + i.ToString() + ". "
                                    + Marshal.PtrToStringAnsi(rtc_place.ret_id));
                    OutLog("        "
                                    + Marshal.PtrToStringAnsi(rtc_place.inst));
                }
            }
        }


        /// <summary>
        /// Decodes one attribute. attr_index selects how the pointer-sized attrdata is read: as a
        /// pointer to an ANSI string, as an integer held in the pointer value itself, or as a
        /// pointer to a content-map or slot-map struct. Any other index prints a placeholder line.
        /// </summary>
        public static void disp_attr_info(ref ObdeLia.TRTC_ATTR_INFO info)
        {
            OutLog("      attrid   = " + Marshal.PtrToStringAnsi(info.attrid));
            switch (info.attr_index)
            {
                case 0:
                case 1:
                case 6:
                    OutLog("      attrdata = " + Marshal.PtrToStringAnsi(info.attrdata));
                    break;
                case 2:
                case 3:
                case 4:
                case 7:
                case 9:
                    // For these indexes attrdata holds the number itself, not an address, so an
                    // attrdata of 25 prints as 25.
                    OutLog("      attrdata = " + ((Int32)info.attrdata).ToString());
                    break;
                case 5:
                    // A null map pointer returns at once, so no attrdata line at all is printed
                    // for this attribute.
                    if (info.attrdata == IntPtr.Zero) return;
                    ObdeLia.TPACT_CONTENTMAP contentmap
                                = (ObdeLia.TPACT_CONTENTMAP)Marshal.PtrToStructure(
                                    info.attrdata, typeof(ObdeLia.TPACT_CONTENTMAP));
                    OutLog("      attrdata - count = " + contentmap.count);
                    if (contentmap.count > 0)
                    {
                        IntPtr[] ptr_list = new IntPtr[contentmap.count];
                        // slotid points to count string pointers; they are copied as pointers
                        // first, then each is read as an ANSI string.
                        Marshal.Copy(contentmap.slotid, ptr_list, 0, contentmap.count);
                        for (int i = 0; i < contentmap.count; i++)
                        {
                            OutLog("         slotid  = " + Marshal.PtrToStringAnsi(ptr_list[i]));
                        }
                    }
                    break;

                case 8:
                    if (info.attrdata == IntPtr.Zero) return;
                    ObdeLia.TPACT_SLOTMAP slotmap
                                = (ObdeLia.TPACT_SLOTMAP)Marshal.PtrToStructure(
                                    info.attrdata, typeof(ObdeLia.TPACT_SLOTMAP));
                    OutLog("      attrdata - count = " + slotmap.count);
                    if (slotmap.count > 0)
                    {
                        // The slot map is a native int array rather than a pointer array, so it is
                        // copied straight into an int[].
                        int[] slot_list = new int[slotmap.count];
                        Marshal.Copy(slotmap.slotmap, slot_list, 0, slotmap.count);
                        for (int i = 0; i < slotmap.count; i++)
                        {
                            OutLog("        slotmap = " + slot_list[i].ToString());
                        }
                    }
                    break;

                default:
                    OutLog("     ????");
                    break;

            }     
        }

        /// <summary>
        /// Dumps an S3F36 error reply: rpmack, then err_count entries read from err_list as
        /// pointers to error structs, each printed as a numbered code and text.
        /// </summary>
        public static void disp_TS3F36_ERR_INFO(ref ObdeLia.TS3F36_ERR_INFO info)
        {
            OutLog("----- S3F36 error information -----");
            OutLog("  rpmack = " + info.rpmack.ToString());
            OutLog("  count  = " + info.err_count.ToString());
            if (info.err_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.err_count];
                Marshal.Copy(info.err_list, ptr_list, 0, info.err_count);
                for (int i=0; i<info.err_count; i++)
                {
                    ObdeLia.TERR_INFO err = (ObdeLia.TERR_INFO)Marshal.PtrToStructure(
                                                    ptr_list[i], typeof(ObdeLia.TERR_INFO));
                   OutLog("   " + i + ".  err_code = " + err.errcode.ToString());
                   OutLog("       err_text = " + Marshal.PtrToStringAnsi(err.errtext));
                }
            }
        }


    }
}
