using System;

namespace ObdeLia
{
    /// <summary>
    /// Text list attribute of a control job (carrier input spec, current process jobs).
    /// </summary>
    public class DshTextList : IDisposable
    {
        public int count = 0;
        public string[] text_list = new string[0];

        private bool disposed = false;

        public DshTextList() { new_up(); }
        ~DshTextList() { Dispose(); PrilavelDebug.OutLogN(173, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(173, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(173, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(173); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(173, ref nc, ref dc, ref fc); }

        public void add(string text)
        {
            Array.Resize(ref text_list, count + 1);
            text_list[count++] = text;
        }
    }
}
