/*
 * Logs port, port-group and carrier-action requests and their responses through DshLog.log. Each
 * record is written as a header line, then its scalar fields, then a numbered list sized by the
 * record's count. Parameter values are turned into text by DshLib.DshPtrToFmtDataString from each
 * entry's value, format and size. Response lists print an error code and text, plus the port for
 * access responses. Every method ends with a blank line that separates one record from the next.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_port
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
        public static void disp_DshPortAction(ref DshPortAction info)
        {
            OutLog("----- DshPortAction Class -----");
            OutLog("    action     = " + info.action);
            OutLog("    port       = " + info.port.ToString());
            // count is read once into cnt, which bounds the loop, so list must hold at least cnt
            // entries; a count of zero prints only the header lines.
            int cnt = info.count;
            OutLog("    para count = " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". para name = " + info.list[i].name);
                string str = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         para val  = " + str);
            }
            OutLog("");
        }
        public static void disp_DshPortGroupAction(ref DshPortGroupAction info)
        {
            OutLog("----- DshPortGroupAction Class -----");
            OutLog("    action     = " + info.action);
            // Same layout as disp_DshPortAction, with the group name in place of the port number.
            OutLog("    group name = " + info.group_name);
            int cnt = info.count;
            OutLog("    para count = " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". para name = " + info.list[i].name);
                string str = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         para val  = " + str);
            }
            OutLog("");
        }
        public static void disp_DshPortAccess(ref PrilavelPortAccess info)
        {
            OutLog("----- DshPortAccess Class -----");
            OutLog("    mode       = " + info.mode);
            // port_list entries are printed as bare numbers, with no parameters for each port.
            int cnt = info.count;
            OutLog("    port count = " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". port = " + info.port_list[i].ToString());
            }
            OutLog("");
        }
        /// <summary>
        /// Prints caack followed by zero or more error entries; with a count of zero, only caack
        /// and "err count= 0" appear.
        /// </summary>
        public static void disp_DshCarActionRsp(ref DshCarActionRsp info)
        {
            OutLog("----- DshCarActionRsp Class -----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }
        public static void disp_DshPortActionRsp(ref PrilavelPortActionRsp info)
        {
            // Prints the same fields as disp_DshCarActionRsp, but reads them from a
            // PrilavelPortActionRsp.
            OutLog("----- DshPortActionRsp Class (S3F23,F25)-----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }
        public static void disp_DshPortAccessRsp(ref DshPortAccessRsp info)
        {
            OutLog("----- DshPortAccessRsp Class -----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            // Each error entry names the port it concerns, so the port line comes before its
            // errcode and errtext.
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". port    = " + info.list[i].port.ToString());
                OutLog("         errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }

    }
}
