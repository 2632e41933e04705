using System;

namespace ObdeLia
{
    /// <summary>
    /// Control rules of a processing control spec.
    /// </summary>
    public class DshControlRule : IDisposable
    {
        public int count = 0;
        public DshObjPara[] control_list = new DshObjPara[0];

        private bool disposed = false;

        public DshControlRule() { new_up(); }
        ~DshControlRule() { Dispose(); PrilavelDebug.OutLogN(18, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                for (int i = 0; i < count; i++) control_list[i].Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(18, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(18, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(18); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(18, ref nc, ref dc, ref fc); }
    }
}
