using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Collections.Generic;

namespace ObdeLia
{
    /// <summary>
    /// The limit definition of one variable: its limit ids with their upper and lower deadbands.
    /// Deadbands and limit_min/limit_max are single items in format, owned by this object.
    /// </summary>
    public class DshLimit : IDisposable
    {
        public int eqid = 0;
        public uint vid = 0;
        public string name = "";
        public string units = "";
        public int format = 0;
        public int size = 0;
        public IntPtr limit_min = IntPtr.Zero;
        public IntPtr limit_max = IntPtr.Zero;
        public int count = 0;
        public int[] id_list;
        public IntPtr[] upper_db;
        public IntPtr[] lower_db;

        private bool disposed = false;

        public DshLimit(int eqid) { this.eqid = eqid; new_up(); }
        public DshLimit(int eqid, uint vid) { this.eqid = eqid; get(vid); new_up(); }
        ~DshLimit() { Dispose(); PrilavelDebug.OutLogN(29, -1); }
        public void Dispose() {
            if (!disposed) {
                clear();
                set_min_max(IntPtr.Zero, IntPtr.Zero);
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(29, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(29, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(29); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(29, ref nc, ref dc, ref fc); }

        private static IntPtr free_data(IntPtr data) {
            if (data != IntPtr.Zero) Marshal.FreeCoTaskMem(data);
            return IntPtr.Zero;
        }

        /// <summary>
        /// Drops the limit ids; vid, name, format and size stay.
        /// </summary>
        public void clear() {
            for (int i = 0; i < count; i++) {
                upper_db[i] = free_data(upper_db[i]);
                lower_db[i] = free_data(lower_db[i]);
            }
            count = 0;
            Array.Resize(ref id_list, 0);
            Array.Resize(ref upper_db, 0);
            Array.Resize(ref lower_db, 0);
        }

        /// <summary>
        /// Selects the variable and reads its name, limit format and array size.
        /// </summary>
        public int set_id(uint vid) {
            clear();
            this.vid = vid;
            byte[] buff = new byte[256];
            int len = buff.Length;
            if (prilavel_api.GemGetVName(eqid, vid, buff, ref len) >= 0) {
                int n = Array.IndexOf(buff, (byte)0);
                name = System.Text.Encoding.Default.GetString(buff, 0, n < 0 ? buff.Length : n);
            }
            prilavel_api.GemGetVLimitArraySize(eqid, vid, ref size);
            return prilavel_api.GemGetVLimitFormat(eqid, vid, ref format);
        }

        public void set_min_max(IntPtr min, IntPtr max) {
            limit_min = free_data(limit_min);
            limit_max = free_data(limit_max);
            if (min != IntPtr.Zero) limit_min = DshLib.PtrToFormatData(min, format, 1);
            if (max != IntPtr.Zero) limit_max = DshLib.PtrToFormatData(max, format, 1);
        }

        /// <summary>
        /// upperdb and lowerdb are copied; the caller keeps its own buffers.
        /// </summary>
        public void add_limitid(int limitid, IntPtr upperdb, IntPtr lowerdb) {
            Array.Resize(ref id_list, count + 1);
            Array.Resize(ref upper_db, count + 1);
            Array.Resize(ref lower_db, count + 1);
            id_list[count] = limitid;
            upper_db[count] = DshLib.PtrToFormatData(upperdb, format, 1);
            lower_db[count++] = DshLib.PtrToFormatData(lowerdb, format, 1);
        }

        /// <summary>
        /// Fills info for the engine; the caller frees it with DshFreeTLIMIT_INFO.
        /// </summary>
        public int set_prepare(ref TLIMIT_INFO info) {
            int ret = 0;
            dsh_lib.DshInitTLIMIT_INFO(ref info, vid, format, size, count);
            for (int i = 0; i < count && ret >= 0; i++) {
                ret = dsh_lib.DshPutTLIMIT_INFO(ref info, id_list[i], upper_db[i], lower_db[i]);
            }
            return ret;
        }

        public int get(uint vid) {
            set_id(vid);
            TLIMIT_INFO info = new TLIMIT_INFO();
            int ret = prilavel_api.GemGetVLimit(eqid, vid, ref info);
            if (ret >= 0) {
                setup_info(ref info);
                dsh_lib.DshFreeTLIMIT_INFO(ref info);
            }
            return ret;
        }

        internal void setup_info(ref TLIMIT_INFO info) {
            format = info.format;
            size = info.asize;
            if (info.count > 0) {
                int[] ids = new int[info.count];
                IntPtr[] upper = new IntPtr[info.count];
                IntPtr[] lower = new IntPtr[info.count];
                Marshal.Copy(info.limit_id, ids, 0, info.count);
                Marshal.Copy(info.upperdb, upper, 0, info.count);
                Marshal.Copy(info.lowerdb, lower, 0, info.count);
                for (int i = 0; i < info.count; i++) add_limitid(ids[i], upper[i], lower[i]);
            }
        }

        public int set() {
            TLIMIT_INFO info = new TLIMIT_INFO();
            int ret = set_prepare(ref info);
            if (ret >= 0) ret = prilavel_api.GemSetVLimit(eqid, vid, ref info);
            dsh_lib.DshFreeTLIMIT_INFO(ref info);
            return ret;
        }

        public int delete(uint vid) {
            return prilavel_api.GemDelVLimit(eqid, vid);
        }

        public void copy(ref DshLimit dst) {
            dst.clear();
            dst.vid = vid;
            dst.name = name;
            dst.units = units;
            dst.format = format;
            dst.size = size;
            dst.set_min_max(limit_min, limit_max);
            for (int i = 0; i < count; i++) dst.add_limitid(id_list[i], upper_db[i], lower_db[i]);
        }

        // Limit event monitor: one thread per equipment drains the engine's limit event list
        // whenever the engine signals the event (or a second has passed).

        private class monitor_info
        {
            public AutoResetEvent evt = new AutoResetEvent(false);
            public PrilavelCallback.PrilavelLimitEventHandle handler;
            public Thread thread;
            public volatile bool run = true;
        }

        private static Dictionary<int, monitor_info> monitors = new Dictionary<int, monitor_info>();

        public static int start_event_monitor(int eqid, PrilavelCallback.PrilavelLimitEventHandle handler) {
            lock (monitors) {
                if (monitors.ContainsKey(eqid)) return -1;
                monitor_info m = new monitor_info();
                m.handler = handler;
                int ret = prilavel_api.GemSetupVLimitEventList(eqid, m.evt.SafeWaitHandle.DangerousGetHandle());
                if (ret < 0) return ret;
                m.thread = new Thread(() => event_loop(eqid, m));
                m.thread.IsBackground = true;
                monitors[eqid] = m;
                m.thread.Start();
                return ret;
            }
        }

        public static void stop_event_monitor(int eqid) {
            monitor_info m;
            lock (monitors) {
                if (!monitors.TryGetValue(eqid, out m)) return;
                monitors.Remove(eqid);
            }
            m.run = false;
            m.evt.Set();
            m.thread.Join();
            prilavel_api.GemTerminateVLimitEventList(eqid);
        }

        public static bool get_event_monitor_state(int eqid) {
            lock (monitors) return monitors.ContainsKey(eqid);
        }

        private static void event_loop(int eqid, monitor_info m) {
            while (m.run) {
                m.evt.WaitOne(1000);
                TVLIMIT_EVENT_INFO info = new TVLIMIT_EVENT_INFO();
                while (m.run && prilavel_api.GemGetVLimitEventList(eqid, ref info) == 0) {
                    m.handler(eqid, info.vid, info.value, info.direction);
                    dsh_lib.DshFreeTVLIMIT_EVENT_INFO(ref info);
                }
            }
        }
    }
}
