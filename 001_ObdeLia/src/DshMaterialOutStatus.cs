using System;

namespace ObdeLia
{
    /// <summary>
    /// Material out by status of a control job: a material status with a carrier and its slots.
    /// </summary>
    public class DshMaterialOutStatus : IDisposable
    {
        public int status = 0;
        public DshCjCarSlotList car_slot = new DshCjCarSlotList();

        private bool disposed = false;

        public DshMaterialOutStatus() { new_up(); }
        ~DshMaterialOutStatus() { Dispose(); PrilavelDebug.OutLogN(35, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                car_slot.Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(35, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(35, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(35); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(35, ref nc, ref dc, ref fc); }
    }
}
