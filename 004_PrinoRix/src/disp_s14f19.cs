/*
 * Logs S14F19 reticle action requests and S14F20 responses, both held in native structures,
 * through DshLog.log. Each record keeps its service parameters as a pointer to an array of
 * pointers: Marshal.Copy pulls sp_count pointers into a managed array, and each one is
 * unmarshalled into a TRACT_PARA and handed to disp_TRACT_PARA with its index. The response also
 * unmarshals err_count TERR_INFO entries from err_list and passes each one to
 * disp_err_info.disp_TERR_INFO.
 */
using System;
using ObdeLia;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class disp_s14f19
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_TRACT_INFO(ref TRACT_INFO info)
        {
            OutLog("----- TRACT_INFO - S14F19 Reticle Action Information ----");
            OutLog("    opid      = " + info.opid.ToString());
            string str="";

            str = Marshal.PtrToStringAnsi(info.objspec);
            OutLog("    objspec   = " + str);
            string action = Marshal.PtrToStringAnsi(info.action);
            OutLog("    action    = " + action);
            OutLog("    sp_count  = " + info.sp_count.ToString());
            
            IntPtr[] ptr;
            
            // With an sp_count of zero or less, no copy is made and sp_list is never read.
            if (info.sp_count > 0)
            {
                ptr = new IntPtr[info.sp_count];
                // sp_list must point to at least sp_count contiguous pointers; the copy reads
                // exactly that many.
                Marshal.Copy(info.sp_list, ptr, 0, info.sp_count);
                for(int i=0;i<info.sp_count;i++)
                {
                    // PtrToStructure builds a managed TRACT_PARA from the native memory at each
                    // pointer.
                    TRACT_PARA para = (TRACT_PARA)(Marshal.PtrToStructure(ptr[i],typeof(TRACT_PARA)));
                    disp_TRACT_PARA(i, ref para);
                }
            }
        }
        
        public static void disp_TRACT_PARA(int i, ref TRACT_PARA para)
        {
            string str = Marshal.PtrToStringAnsi(para.sp_name);
            OutLog("      i-" + i.ToString());
            OutLog("        sp_name   = " + str);
            string str2;        
            int n;
            // sp_index decides how sp_val is read: indexes 0, 2 and 3 treat it as a pointer to
            // ANSI text, while 1, 4 and 5 carry the integer in the pointer value itself. Any other
            // index prints no sp_val line.
            switch (para.sp_index)
            {
                case 0:     // string
                    str2 = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + str2);
                    break;
                case 1:     // int
                    // The explicit conversion from IntPtr to Int32 throws OverflowException in a
                    // 64-bit process if the value does not fit in 32 bits.
                    n = (Int32)(IntPtr)(para.sp_val);
                    OutLog("        sp_val    = " + n.ToString());
                    break;
                case 2:     // E87 Carrier ID
                    string carid = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + carid);
                    break;
                case 3:     // RCMD string
                    string rcmd = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + rcmd);
                    break;
                case 4:     // E87 Location ID
                    int lid = (Int32)(IntPtr)(para.sp_val);
                    OutLog("        sp_val    = " + lid.ToString());
                    break;
                case 5:     // E87 Port ID
                    int id = (Int32)(IntPtr)(para.sp_val);
                    OutLog("        sp_val    = " + id.ToString());
                    break;
            }

        }
        
        public static void disp_TRACT_ERR_INFO(ref TRACT_ERR_INFO pinfo)
        {
            OutLog("----- TRACT_ERR_INFO - S14F20 Response Information -----");
            OutLog("    svcack    = " + pinfo.svcack.ToString());
            OutLog("    linkid    = " + pinfo.linkid.ToString());
            OutLog("    sp_count  = " + pinfo.sp_count.ToString());
            IntPtr[] ptr;
            int i;
            if (pinfo.sp_count > 0)
            {
                ptr = new IntPtr[pinfo.sp_count];
                Marshal.Copy(pinfo.sp_list, ptr, 0, pinfo.sp_count);
                for (i = 0; i < pinfo.sp_count; i++)
                {
                    TRACT_PARA para = (TRACT_PARA)(Marshal.PtrToStructure(ptr[i], typeof(TRACT_PARA)));
                    disp_TRACT_PARA(i, ref para);
                }
            }
            // The error list follows the same pointer-array pattern as the parameters, reusing ptr
            // and i.
            OutLog("    err_count = " + pinfo.err_count.ToString());
            if (pinfo.err_count > 0)
            {
                ptr = new IntPtr[pinfo.err_count];
                Marshal.Copy(pinfo.err_list, ptr, 0, pinfo.err_count);
                for (i = 0; i < pinfo.err_count; i++)
                {
                    TERR_INFO err = (TERR_INFO)Marshal.PtrToStructure(ptr[i],typeof(TERR_INFO));
                    disp_err_info.disp_TERR_INFO(i, ref err);
                }
            }

        }
       
    }
}
