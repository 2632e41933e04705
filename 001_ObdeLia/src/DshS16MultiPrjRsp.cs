using System;

namespace ObdeLia
{
    /// <summary>
    /// Reply to S16F15 and S16F17: the accepted process job ids, acka and the error list.
    /// </summary>
    public class DshS16MultiPrjRsp : IDisposable
    {
        public int acka = 0;
        public int prj_count = 0;
        public string[] prj_list = new string[0];
        public int err_count = 0;
        public PrilavelObjError[] err_list;

        private bool disposed = false;

        public DshS16MultiPrjRsp() { new_up(); }
        public DshS16MultiPrjRsp(int acka) { this.acka = acka; new_up(); }
        ~DshS16MultiPrjRsp() { Dispose(); PrilavelDebug.OutLogN(103, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                for (int i = 0; i < err_count; i++) err_list[i].Dispose();
                err_count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(103, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(103, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(103); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(103, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Reading gives "", so prjid = prjid + id (or prjid += id) appends id.
        /// </summary>
        public string prjid
        {
            get { return ""; }
            set { add_prjid(value); }
        }

        public void clear()
        {
            for (int i = 0; i < err_count; i++) err_list[i].free();
            err_count = 0;
            Array.Resize(ref err_list, 0);
            prj_count = 0;
            Array.Resize(ref prj_list, 0);
            acka = 0;
        }

        public void add_prjid(string prjid)
        {
            Array.Resize(ref prj_list, prj_count + 1);
            prj_list[prj_count++] = prjid;
        }

        public void set_acka(int acka) { this.acka = acka; }

        /// <summary>
        /// Makes count empty slots for copy_err_list to fill.
        /// </summary>
        public void set_err_count(int count)
        {
            err_count = count;
            err_list = new PrilavelObjError[count];
        }

        public void add_error(int code, string text)
        {
            Array.Resize(ref err_list, err_count + 1);
            err_list[err_count++] = new PrilavelObjError(code, text);
        }
    }
}
