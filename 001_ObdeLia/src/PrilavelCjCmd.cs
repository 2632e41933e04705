using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Control job command of S16F27: the job id, the command and at most one parameter, present
    /// only when para_flag is true.
    /// </summary>
    public class PrilavelCjCmd : IDisposable
    {
        public string cjid = "";
        public int cmd = 0;
        public bool para_flag = false;
        public DshObjPara obj_para = new DshObjPara();

        private bool disposed = false;

        public PrilavelCjCmd() { new_up(); }
        ~PrilavelCjCmd() { Dispose(); PrilavelDebug.OutLogN(16, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                obj_para.Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(16, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(16, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(16); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(16, ref nc, ref dc, ref fc); }

        public void set_cmd_info(string cjid, int cmd)
        {
            this.cjid = cjid;
            this.cmd = cmd;
            para_flag = false;
            obj_para.free();
        }

        /// <summary>
        /// The parameter value is sent as ASCII text.
        /// </summary>
        public void set_cmd_info(string cjid, int cmd, string name, string value)
        {
            set_cmd_info(cjid, cmd);
            obj_para.set_para(name, value);
            para_flag = true;
        }

        public void copy(ref PrilavelCjCmd dst)
        {
            dst.cjid = cjid;
            dst.cmd = cmd;
            dst.para_flag = para_flag;
            dst.obj_para.free();
            obj_para.copy(ref dst.obj_para);
        }

        /// <summary>
        /// Returns 0 on success and -1 when the engine cannot decode the message.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            TCJ_CMD_INFO info = new TCJ_CMD_INFO();
            if (dsh_lib.DshDecodeS16F27(ref smsg, ref info) < 0) return -1;
            set_cmd_info(Marshal.PtrToStringAnsi(info.ctljobid), info.cmd);
            if (info.cp_count > 0)
            {
                obj_para.set_para(Marshal.PtrToStringAnsi(info.cpname), info.cpval_fmt, info.cpval_size, info.cpval);
                para_flag = true;
            }
            dsh_lib.DshFreeTCJ_CMD_INFO(ref info);
            return 0;
        }
    }
}
