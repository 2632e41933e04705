using System;

namespace ObdeLia
{
    /// <summary>
    /// Processing control spec of a control job: a process job with its control and output rules.
    /// </summary>
    public class DshProcControlSpec : IDisposable
    {
        public string prjobid = "";
        public DshControlRule control_rule_list = new DshControlRule();
        public DshOutputRule output_rule_list = new DshOutputRule();

        private bool disposed = false;

        public DshProcControlSpec() { new_up(); }
        ~DshProcControlSpec() { Dispose(); PrilavelDebug.OutLogN(54, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                control_rule_list.Dispose();
                output_rule_list.Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(54, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(54, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(54); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(54, ref nc, ref dc, ref fc); }
    }
}
