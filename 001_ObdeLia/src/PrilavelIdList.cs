using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Copies an id/name list that a GemGet*List call returned into the caller's arrays and frees
    /// the native list. Returns the number of entries copied (at most list_size and the array
    /// lengths).
    /// </summary>
    public static class PrilavelIdList
    {
        private static int fit(int count, Array a, Array b, int list_size)
        {
            int n = Math.Min(count, list_size);
            if (a != null) n = Math.Min(n, a.Length);
            if (b != null) n = Math.Min(n, b.Length);
            return Math.Max(n, 0);
        }

        public static int StoreBIN_DLIST(IntPtr dlist, uint[] id_list, string[] name_list, int list_size)
        {
            if (dlist == IntPtr.Zero) return 0;
            TBIN_DLIST list = (TBIN_DLIST)Marshal.PtrToStructure(dlist, typeof(TBIN_DLIST));
            int n = fit(list.count, id_list, name_list, list_size);
            for (int i = 0; i < n; i++)
            {
                if (id_list != null) id_list[i] = (uint)Marshal.ReadInt32(list.id_list, 4 * i);
                if (name_list != null)
                    name_list[i] = Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(list.name_list, IntPtr.Size * i));
            }
            dsh_lib.DshFreeTBIN_DLIST(dlist);
            return n;
        }

        public static int StoreText_DLIST(IntPtr dlist, string[] id_list, string[] name_list, int list_size)
        {
            if (dlist == IntPtr.Zero) return 0;
            TTEXT_DLIST list = (TTEXT_DLIST)Marshal.PtrToStructure(dlist, typeof(TTEXT_DLIST));
            int n = fit(list.count, id_list, name_list, list_size);
            for (int i = 0; i < n; i++)
            {
                if (id_list != null)
                    id_list[i] = Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(list.id_list, IntPtr.Size * i));
                if (name_list != null)
                    name_list[i] = Marshal.PtrToStringAnsi(Marshal.ReadIntPtr(list.name_list, IntPtr.Size * i));
            }
            dsh_lib.DshFreeTTEXT_DLIST(dlist);
            return n;
        }
    }
}
