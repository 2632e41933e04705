using System;

namespace ObdeLia
{
    /// <summary>
    /// One entry of a substrate's location history.
    /// </summary>
    public class DshLocHist : IDisposable
    {
        public string location = "";
        public string time_in = "";
        public string time_out = "";

        private bool disposed = false;

        public DshLocHist() { new_up(); }
        public DshLocHist(string location, string time_in, string time_out)
        {
            this.location = location;
            this.time_in = time_in;
            this.time_out = time_out;
            new_up();
        }
        ~DshLocHist() { Dispose(); PrilavelDebug.OutLogN(33, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(33, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(33, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(33); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(33, ref nc, ref dc, ref fc); }

        /// <summary>
        /// The current local time as a 16-character SECS-II TIME text (YYYYMMDDhhmmsscc).
        /// </summary>
        public string GetTime()
        {
            return DateTime.Now.ToString("yyyyMMddHHmmssff");
        }
    }
}
