using System;

namespace ObdeLia
{
    /// <summary>
    /// Output rules of a processing control spec.
    /// </summary>
    public class DshOutputRule : IDisposable
    {
        public int count = 0;
        public DshStatusPara[] output_list = new DshStatusPara[0];

        private bool disposed = false;

        public DshOutputRule() { new_up(); }
        ~DshOutputRule() { Dispose(); PrilavelDebug.OutLogN(41, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                for (int i = 0; i < count; i++) output_list[i].Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(41, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(41, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(41); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(41, ref nc, ref dc, ref fc); }
    }
}
