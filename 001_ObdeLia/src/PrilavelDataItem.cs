using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// One formatted data item; value is a copy owned by this object.
    /// </summary>
    public class PrilavelDataItem : IDisposable
    {
        public int format;
        public int size;
        public IntPtr value = IntPtr.Zero;

        private bool disposed = false;

        public PrilavelDataItem(int format, int size, IntPtr value)
        {
            this.format = format;
            this.size = size;
            this.value = DshLib.PtrToFormatData(value, format, size);
            new_up();
        }
        ~PrilavelDataItem() { Dispose(); PrilavelDebug.OutLogN(20, -1); }
        public void Dispose() {
            if (!disposed) {
                free();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(20, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(20, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(20); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(20, ref nc, ref dc, ref fc); }

        public void free() {
            if (value != IntPtr.Zero) {
                Marshal.FreeCoTaskMem(value);
                value = IntPtr.Zero;
            }
        }
    }
}
