using System;

namespace ObdeLia
{
    /// <summary>
    /// Output rule of a processing control spec: a material status and its value.
    /// </summary>
    public class DshStatusPara : IDisposable
    {
        public int status = 0;
        public int format = 0;
        public int size = 0;
        /// <summary>
        /// Owned copy, freed by Dispose.
        /// </summary>
        public IntPtr value = IntPtr.Zero;

        private bool disposed = false;

        public DshStatusPara() { new_up(); }
        ~DshStatusPara() { Dispose(); PrilavelDebug.OutLogN(164, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                if (value != IntPtr.Zero) System.Runtime.InteropServices.Marshal.FreeCoTaskMem(value);
                value = IntPtr.Zero;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(164, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(164, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(164); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(164, ref nc, ref dc, ref fc); }
    }
}
