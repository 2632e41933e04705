using System;

namespace ObdeLia
{
    /// <summary>
    /// Reply to S16F5 and S16F11: the process job id, acka and the error list.
    /// </summary>
    public class DshS16Rsp : IDisposable
    {
        public string prjid = "";
        public int acka = 0;
        public int count = 0;
        public PrilavelObjError[] list;

        private bool disposed = false;

        public DshS16Rsp() { new_up(); }
        public DshS16Rsp(string prjid, int acka) { set_init_info(prjid, acka); new_up(); }
        ~DshS16Rsp() { Dispose(); PrilavelDebug.OutLogN(104, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                for (int i = 0; i < count; i++) list[i].Dispose();
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(104, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(104, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(104); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(104, ref nc, ref dc, ref fc); }

        public void clear()
        {
            for (int i = 0; i < count; i++) list[i].free();
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void set_init_info(string prjid, int acka)
        {
            this.prjid = prjid;
            this.acka = acka;
        }

        /// <summary>
        /// Makes count empty slots for copy_err_list to fill.
        /// </summary>
        public void set_count(int count)
        {
            this.count = count;
            list = new PrilavelObjError[count];
        }

        public void add_error(int code, string text)
        {
            Array.Resize(ref list, count + 1);
            list[count++] = new PrilavelObjError(code, text);
        }
    }
}
