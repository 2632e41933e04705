using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Reply to S16F27: acka and at most one error, present only when err_flag is true.
    /// </summary>
    public class DshS16F27Rsp : IDisposable
    {
        public int acka = 0;
        public bool err_flag = false;
        public int errcode = 0;
        public string errtext = "";

        private bool disposed = false;

        public DshS16F27Rsp() { new_up(); }
        public DshS16F27Rsp(int acka) { this.acka = acka; new_up(); }
        public DshS16F27Rsp(int acka, int errcode, string errtext)
        {
            this.acka = acka;
            this.err_flag = true;
            set_obj_err(errcode, errtext);
            new_up();
        }
        ~DshS16F27Rsp() { Dispose(); PrilavelDebug.OutLogN(98, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(98, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(98, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(98); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(98, ref nc, ref dc, ref fc); }

        public void set_obj_err(int code, string text) { errcode = code; errtext = text; }
        public void set_obj_err(int code, IntPtr text) { errcode = code; errtext = Marshal.PtrToStringAnsi(text); }
    }
}
