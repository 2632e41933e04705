/*
 * Wraps one value held in unmanaged CoTaskMem memory together with its format code and size. The
 * memory comes from Marshal.StringToCoTaskMemAnsi for text (format 16) or from
 * DshLib.PtrToFormatData for other formats, and clear frees it and zeroes format and size. copy
 * gives the destination its own buffer through set_data instead of sharing the pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelPPara : IDisposable
    {
        public int format;
        public int size;
        public IntPtr value;

        private bool disposed = false;

        public PrilavelPPara()
        {
            this.new_up();
        }

        public PrilavelPPara(string val)
        {
            format = 16;
            size = val.Length;
            value = Marshal.StringToCoTaskMemAnsi(val);

            this.new_up();
        }

        public PrilavelPPara(int format, int size, IntPtr value)
        {
            this.set_data(format, size, value);
            this.new_up();
        }

        ~PrilavelPPara()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(181, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                this.clear();

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(181, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(181, 1);
        }

        public void clear()
        {
            if (this.value != IntPtr.Zero)
            {
                Marshal.FreeCoTaskMem(this.value);
                this.value = IntPtr.Zero;
            }
            // Zeroing the pointer, format and size marks the object empty, so a second clear finds
            // nothing to free.
            format = size = 0;
        }

        public void set_data(int format, int size, IntPtr value)
        {
            this.format = format;
            this.size = size;
            this.value = DshLib.PtrToFormatData(value, format, size);
        }
        public void set_data(string value)
        {        //only for text
            // A null string is stored as empty text, so size becomes 0; size counts characters
            // from Length.
            if (value == null) value = "";
            this.format = 16;
            this.size = value.Length;
            this.value = Marshal.StringToCoTaskMemAnsi(value);
        }

        public void copy(ref PrilavelPPara dst)
        {
            dst.set_data(this.format, this.size, this.value);
        }
    }
}
