using System;

namespace ObdeLia
{
    /// <summary>
    /// One S2F30 entry; ecmin, ecmax and ecdef are copies owned by this object.
    /// </summary>
    public class PrilavelEC_Name : IDisposable
    {
        public uint vid;
        public string name;
        public int format;
        public int size;
        public IntPtr ecmin;
        public IntPtr ecmax;
        public IntPtr ecdef;
        public string units;

        private bool disposed = false;

        public PrilavelEC_Name(uint ecid, string name, int format, int asize, IntPtr ecmin, IntPtr ecmax, IntPtr ecdef, string units)
        {
            vid = ecid; this.name = name; this.format = format; size = asize; this.units = units;
            this.ecmin = DshLib.PtrToFormatData(ecmin, format, asize);
            this.ecmax = DshLib.PtrToFormatData(ecmax, format, asize);
            this.ecdef = DshLib.PtrToFormatData(ecdef, format, asize);
            new_up();
        }
        ~PrilavelEC_Name() { Dispose(); PrilavelDebug.OutLogN(24, -1); }
        public void Dispose() {
            if (!disposed) {
                free();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(24, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(24, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(24); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(24, ref nc, ref dc, ref fc); }

        public void free() {
            if (ecmin != IntPtr.Zero) System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ecmin);
            if (ecmax != IntPtr.Zero) System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ecmax);
            if (ecdef != IntPtr.Zero) System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ecdef);
            ecmin = ecmax = ecdef = IntPtr.Zero;
        }
    }

    public class DshEC_NameList : IDisposable
    {
        public int count = 0;
        public PrilavelEC_Name[] list;

        private bool disposed = false;

        public DshEC_NameList() { new_up(); }
        ~DshEC_NameList() { Dispose(); PrilavelDebug.OutLogN(25, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(25, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(25, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(25); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(25, ref nc, ref dc, ref fc); }

        public void clear() {
            for (int i = 0; i < count; i++) list[i].Dispose();
            count = 0;
            Array.Resize(ref list, 0);
        }

        public void add_info(uint ecid, string name, int format, int asize, IntPtr ecmin, IntPtr ecmax, IntPtr ecdef, string units) {
            Array.Resize(ref list, count + 1);
            list[count++] = new PrilavelEC_Name(ecid, name, format, asize, ecmin, ecmax, ecdef, units);
        }
    }
}
