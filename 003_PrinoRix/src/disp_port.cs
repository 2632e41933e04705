/*
 * Logs port and carrier actions and their replies. Three methods print requests: a port action, a
 * port-group action, and a port-access mode with its port numbers. Action parameters are shown by
 * name and by a value formatted through DshLib. Three methods print replies: the caack code
 * followed by an error list, where port-access errors also name their port. Every list is walked
 * by its count field, and every block ends with a blank line.
 */
using ObdeLia;

namespace PrinoRix
{
    class disp_port
    {
        static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Each parameter value is turned into text by DshLib.DshPtrToFmtDataString from its value,
        /// format and size.
        /// </summary>
        static public void disp_DshPortAction(DshPortAction info)
        {
            OutLog ("----- DshPortAction Class -----");
            OutLog ("    action     = " + info.action);
            OutLog ("    port       = " + info.port.ToString());
            int count = info.count;
            OutLog ("    para count = " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". para name = " + info.list[i].name);
                string data;
                data = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog ("         para val  = " + data);
            }
            OutLog ("");
        }

        /// <summary>
        /// Same layout as disp_DshPortAction, with a group name in place of a port number.
        /// </summary>
        static public void disp_DshPortGroupAction(DshPortGroupAction info)
        {
            OutLog ("----- DshPortGroupAction Class -----");
            OutLog ("    action     = " + info.action);
            OutLog ("    group name = " + info.group_name);
            int count = info.count;
            OutLog ("    para count = " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". para name = " + info.list[i].name);
                string data;
                data = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog ("         para val  = " + data);
            }
            OutLog ("");
        }

        /// <summary>
        /// The mode is printed first, then each port number in port_list up to count.
        /// </summary>
        static public void disp_DshPortAccess(PrilavelPortAccess info)
        {
            OutLog ("----- DshPortAccess Class -----");
            OutLog ("    mode       = " + info.mode);
            int count = info.count;
            OutLog ("    port count = " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". port = " + info.port_list[i].ToString());
            }
            OutLog ("");
        }

        /// <summary>
        /// Prints the same fields as disp_DshPortActionRsp; only the heading and the argument type
        /// differ.
        /// </summary>
        static public void disp_DshCarActionRsp(DshCarActionRsp info)
        {
            OutLog ("----- DshCarActionRsp Class -----");
            OutLog ("    caack    = " + info.caack.ToString());
            int count = info.count;
            OutLog ("    err count= " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog ("         errtext = " + info.list[i].errtext);
            }
            OutLog ("");
        }

        /// <summary>
        /// The heading names S3F23 and S3F25; the body is the caack code followed by the error
        /// list.
        /// </summary>
        static public void disp_DshPortActionRsp(PrilavelPortActionRsp info)
        {
            OutLog ("----- DshPortActionRsp Class (S3F23,F25)-----");
            OutLog ("    caack    = " + info.caack.ToString());
            int count = info.count;
            OutLog ("    err count= " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog ("         errtext = " + info.list[i].errtext);
            }
            OutLog ("");
        }

        /// <summary>
        /// Each error is printed with the port it belongs to, followed by its code and text.
        /// </summary>
        static public void disp_DshPortAccessRsp(DshPortAccessRsp info)
        {
            OutLog ("----- DshPortAccessRsp Class -----");
            OutLog ("    caack    = " + info.caack.ToString());
            int count = info.count;
            OutLog ("    err count= " + count.ToString());
            for(int i = 0; i < count; i++)
            {
                OutLog ("      " + i.ToString() + ". port    = " + info.list[i].port.ToString());
                OutLog ("         errcode = " + info.list[i].errcode.ToString());
                OutLog ("         errtext = " + info.list[i].errtext);
            }
            OutLog ("");
        }
    }
}
