/*
 * Logs an S14F19 reticle action request and an S14F20 reply. Both walk a native array of pointers:
 * the count field sizes a managed IntPtr array, Marshal.Copy fills it, and each pointer is
 * unmarshalled into a TRACT_PARA. Each TRACT_PARA is passed with its index to disp_TRACT_PARA,
 * which chooses how to read sp_val from sp_index. The reply also walks an error pointer array,
 * handing each TERR_INFO to disp_err_info.
 */
using System;
using System.Runtime.InteropServices;
using ObdeLia;

namespace PrinoRix
{
    class disp_s14f19
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void disp_TRACT_INFO(TRACT_INFO info)
        {
            // STRUCT
            OutLog("----- TRACT_INFO - S14F19 Reticle Action Information ----");
            OutLog("    opid      = " + info.opid.ToString());

            // s32 name
            string name   = "";
            string action = "";
            name = Marshal.PtrToStringAnsi(info.objspec);
            OutLog("    objspec   = " + name);

            action = Marshal.PtrToStringAnsi(info.action);
            OutLog("    action    = " + action);

            OutLog("    sp_count  = " + info.sp_count.ToString());
            // A count of zero or less skips the copy, so sp_list is not read and can then be a
            // zero pointer.
            if (info.sp_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[info.sp_count];
                // sp_list points to sp_count pointers, not to the structures themselves, so the
                // pointers are copied first and each is dereferenced separately below.
                Marshal.Copy(info.sp_list, ptr_list, 0, info.sp_count);

                for (int i = 0; i < info.sp_count; i++)
                {
                    TRACT_PARA sp = (TRACT_PARA)Marshal.PtrToStructure(ptr_list[i], typeof(TRACT_PARA));
                    disp_TRACT_PARA(i, sp);
                }
            }
        }

        public static void disp_TRACT_PARA(int i, TRACT_PARA para)
        {
            // s32 - sp_name
            string pname = "";
            pname = Marshal.PtrToStringAnsi(para.sp_name);
            OutLog("      i-" + i.ToString());
            OutLog("        sp_name   = " + pname);

            // sp_val is one pointer-sized field used two ways: for the carrier location, override
            // disable and control job indexes it points to ANSI text, while for slot list, reticle
            // id and exposure count the number is held in the field itself and cast to int. An
            // index not listed here logs only the index and name lines.
            switch (para.sp_index)
            {
                case TRACT_PINDEX.SP_CARRIERLOCID:
                    string carid = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + carid);
                    break;

                case TRACT_PINDEX.SP_SLOTLIST:
                    int slot = (int)para.sp_val;
                    OutLog("        sp_val    = " + slot.ToString());
                    break;

                case TRACT_PINDEX.SP_OVERRIDEDISABLE:
                    string ovdisable = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + ovdisable);
                    break;

                case TRACT_PINDEX.SP_CJID:
                    string cjid = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + cjid);
                    break;

                case TRACT_PINDEX.SP_RETICLEID:
                    int rtcid = (int)para.sp_val;
                    OutLog("        sp_val    = " + rtcid.ToString());
                    break;

                case TRACT_PINDEX.SP_EXPO_COUNT:
                    int expcnt = (int)para.sp_val;
                    OutLog("        sp_val    = " + expcnt.ToString());
                    break;
            }
        }

        /// <summary>
        /// Takes the reply by reference; the parameter list and the error list are separate native
        /// pointer arrays, each with its own count, and either may be empty on its own.
        /// </summary>
        public static void disp_TRACT_ERR_INFO(ref TRACT_ERR_INFO pinfo)
        {
            // STRUCT
            OutLog("----- TRACT_ERR_INFO - S14F20 Response Information -----");
            OutLog("    svcack    = " + pinfo.svcack.ToString());
            OutLog("    linkid    = " + pinfo.linkid.ToString());

            OutLog("    sp_count  = " + pinfo.sp_count.ToString());
            if (pinfo.sp_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[pinfo.sp_count];
                Marshal.Copy(pinfo.sp_list, ptr_list, 0, pinfo.sp_count);

                for (int i = 0; i < pinfo.sp_count; i++)
                {
                    TRACT_PARA sp = (TRACT_PARA)Marshal.PtrToStructure(ptr_list[i], typeof(TRACT_PARA));
                    disp_TRACT_PARA(i, sp);
                }
            }

            OutLog("    err_count = " + pinfo.err_count.ToString());
            if (pinfo.err_count > 0)
            {
                IntPtr[] ptr_list = new IntPtr[pinfo.err_count];
                Marshal.Copy(pinfo.err_list, ptr_list, 0, pinfo.err_count);

                for (int i = 0; i < pinfo.err_count; i++)
                {
                    TERR_INFO ei = (TERR_INFO)Marshal.PtrToStructure(ptr_list[i], typeof(TERR_INFO));
                    // The loop index is passed along so each error is numbered from 0.
                    disp_err_info.disp_TERR_INFO(i, ref ei);
                }
            }
        }
    }
}
