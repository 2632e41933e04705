using System;

namespace ObdeLia
{
    /// <summary>
    /// Material out spec of a control job: source carrier slots and destination carrier slots.
    /// </summary>
    public class DshMaterialOutSpec : IDisposable
    {
        public DshCjCarSlotList src_car_slot = new DshCjCarSlotList();
        public DshCjCarSlotList dst_car_slot = new DshCjCarSlotList();

        private bool disposed = false;

        public DshMaterialOutSpec() { new_up(); }
        ~DshMaterialOutSpec() { Dispose(); PrilavelDebug.OutLogN(34, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                src_car_slot.Dispose();
                dst_car_slot.Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(34, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(34, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(34); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(34, ref nc, ref dc, ref fc); }
    }
}
