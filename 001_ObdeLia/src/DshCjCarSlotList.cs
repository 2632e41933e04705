using System;

namespace ObdeLia
{
    /// <summary>
    /// A carrier and slot ids, as used by the material out attributes of a control job.
    /// </summary>
    public class DshCjCarSlotList : IDisposable
    {
        public string carid = "";
        public int slot_count = 0;
        public int[] slotid_list = new int[0];

        private bool disposed = false;

        public DshCjCarSlotList() { new_up(); }
        ~DshCjCarSlotList() { Dispose(); PrilavelDebug.OutLogN(15, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(15, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(15, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(15); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(15, ref nc, ref dc, ref fc); }

        /// <summary>
        /// slot_list holds slot_count native ints.
        /// </summary>
        public void set_info(IntPtr carid, int slot_count, IntPtr slot_list)
        {
            this.carid = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(carid);
            this.slot_count = slot_count;
            slotid_list = new int[slot_count];
            if (slot_count > 0) System.Runtime.InteropServices.Marshal.Copy(slot_list, slotid_list, 0, slot_count);
        }
    }
}
