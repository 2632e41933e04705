using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// One S2F49 parameter: a single named value (count 1), or a named group of count named
    /// values (multi_flag 1).
    /// </summary>
    public class PrilavelObjParaList : IDisposable
    {
        public string cp_name = "";
        public uint multi_flag = 0;
        public int count = 0;
        public DshObjPara[] para_list;

        private bool disposed = false;

        public PrilavelObjParaList() { new_up(); }
        ~PrilavelObjParaList() { Dispose(); PrilavelDebug.OutLogN(39, -1); }
        public void Dispose() {
            if (!disposed) {
                for (int i = 0; i < count; i++) para_list[i].Dispose();
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(39, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(39, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(39); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(39, ref nc, ref dc, ref fc); }

        public void add(string name, int format, int size, IntPtr value) {
            Array.Resize(ref para_list, count + 1);
            para_list[count++] = new DshObjPara(name, format, size, value);
        }
    }

    /// <summary>
    /// The values of a list-format S2F49 parameter.
    /// </summary>
    public class PrilavelDataItemList : IDisposable
    {
        public int count = 0;
        public PrilavelDataItem[] data_list;

        private bool disposed = false;

        public PrilavelDataItemList() { new_up(); }
        ~PrilavelDataItemList() { Dispose(); PrilavelDebug.OutLogN(21, -1); }
        public void Dispose() {
            if (!disposed) {
                for (int i = 0; i < count; i++) data_list[i].Dispose();
                count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(21, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(21, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(21); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(21, ref nc, ref dc, ref fc); }

        public void add(int format, int size, IntPtr value) {
            Array.Resize(ref data_list, count + 1);
            data_list[count++] = new PrilavelDataItem(format, size, value);
        }
    }

    /// <summary>
    /// S2F49 enhanced remote command. sub_list[i] is set only for a list-format single value;
    /// mlist is list, read where multi_flag is 1.
    /// </summary>
    public class PrilavelERCmd : IDisposable
    {
        public string objspec = "";
        public string cmd = "";
        public int count = 0;
        public PrilavelObjParaList[] list;
        public PrilavelDataItemList[] sub_list;
        public PrilavelObjParaList[] mlist { get { return list; } }

        private bool disposed = false;

        public PrilavelERCmd() { new_up(); }
        ~PrilavelERCmd() { Dispose(); PrilavelDebug.OutLogN(28, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(28, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(28, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(28); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(28, ref nc, ref dc, ref fc); }

        private void clear() {
            for (int i = 0; i < count; i++) {
                list[i].Dispose();
                if (sub_list[i] != null) sub_list[i].Dispose();
            }
            count = 0;
            Array.Resize(ref list, 0);
            Array.Resize(ref sub_list, 0);
        }

        private PrilavelObjParaList add_list() {
            Array.Resize(ref list, count + 1);
            Array.Resize(ref sub_list, count + 1);
            list[count] = new PrilavelObjParaList();
            return list[count++];
        }

        public void add_para(string name, string value) {
            PrilavelObjParaList p = add_list();
            p.cp_name = name;
            p.para_list = new DshObjPara[] { new DshObjPara(name, value) };
            p.count = 1;
        }

        public void copy(ref PrilavelERCmd dst) {
            dst.clear();
            dst.objspec = objspec;
            dst.cmd = cmd;
            for (int i = 0; i < count; i++) {
                PrilavelObjParaList p = dst.add_list();
                p.cp_name = list[i].cp_name;
                p.multi_flag = list[i].multi_flag;
                for (int j = 0; j < list[i].count; j++)
                    p.add(list[i].para_list[j].name, list[i].para_list[j].format, list[i].para_list[j].size, list[i].para_list[j].value);
                if (sub_list[i] == null) continue;
                dst.sub_list[i] = new PrilavelDataItemList();
                for (int j = 0; j < sub_list[i].count; j++)
                    dst.sub_list[i].add(sub_list[i].data_list[j].format, sub_list[i].data_list[j].size, sub_list[i].data_list[j].value);
            }
        }

        /// <summary>
        /// Reads a received S2F49. A list-format value whose items carry names is a group of
        /// parameters; one whose items have no name is a list of values.
        /// </summary>
        public int decode(ref DshMessage smsg) {
            TERCMD_INFO info = new TERCMD_INFO();
            if (dsh_lib.DshDecodeS2F49(ref smsg, ref info) < 0) return -1;
            clear();
            objspec = Marshal.PtrToStringAnsi(info.objspec);
            cmd = Marshal.PtrToStringAnsi(info.rcmd);
            IntPtr[] plist = new IntPtr[info.cp_count];
            if (info.cp_count > 0) Marshal.Copy(info.cp_list, plist, 0, info.cp_count);
            for (int i = 0; i < info.cp_count; i++) {
                TERCMD_PARA para = (TERCMD_PARA)Marshal.PtrToStructure(plist[i], typeof(TERCMD_PARA));
                string name = Marshal.PtrToStringAnsi(para.cp_name);
                PrilavelObjParaList p = add_list();
                p.cp_name = name;
                if (para.cp_fmt != 0 || para.cp_size <= 0) {
                    p.add(name, para.cp_fmt, para.cp_size, para.cp_val);
                    continue;
                }
                IntPtr[] plist2 = new IntPtr[para.cp_size];
                Marshal.Copy(para.cp_val, plist2, 0, para.cp_size);
                TERCMD_PARA first = (TERCMD_PARA)Marshal.PtrToStructure(plist2[0], typeof(TERCMD_PARA));
                if (first.cp_name == IntPtr.Zero) {
                    p.add(name, para.cp_fmt, para.cp_size, IntPtr.Zero);
                    sub_list[i] = new PrilavelDataItemList();
                }
                else p.multi_flag = 1;
                for (int j = 0; j < para.cp_size; j++) {
                    TERCMD_PARA para2 = (TERCMD_PARA)Marshal.PtrToStructure(plist2[j], typeof(TERCMD_PARA));
                    if (sub_list[i] != null) sub_list[i].add(para2.cp_fmt, para2.cp_size, para2.cp_val);
                    else p.add(Marshal.PtrToStringAnsi(para2.cp_name), para2.cp_fmt, para2.cp_size, para2.cp_val);
                }
            }
            dsh_lib.DshFreeTERCMD_INFO(ref info);
            return 0;
        }
    }
}
