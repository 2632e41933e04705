using System;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;

namespace ObdeLia
{
    /// <summary>
    /// Format conversions between SECS-II item data in unmanaged memory and managed values.
    /// Every buffer handed out here comes from AllocCoTaskMem; the caller frees it with
    /// Marshal.FreeCoTaskMem.
    /// </summary>
    public static class DshLib
    {
        public static readonly object syncObjFree = new object();   // serialises frees of value buffers
        public static readonly object syncObjAcc  = new object();   // serialises native set + buffer swap

        // Item format codes (SECS-II octal codes in decimal), under the names the callers use.
        public const int TDATA_LIST  = 0;
        public const int TDATA_BOOL  = 9;
        public const int TDATA_ASCII = 16;
        public const int TDATA_JIS8  = 17;
        public const int TDATA_I8    = 24;
        public const int TDATA_I1    = 25;
        public const int TDATA_I2    = 26;
        public const int TDATA_I4    = 28;
        public const int TDATA_F8    = 32;
        public const int TDATA_F4    = 36;
        public const int TDATA_U8    = 40;
        public const int TDATA_U1    = 41;
        public const int TDATA_U2    = 42;
        public const int TDATA_U4    = 44;

        public const int FMT_LIST   = 0;
        public const int FMT_BOOL   = 9;
        public const int FMT_STR    = 16;
        public const int FMT_INT64  = 24;
        public const int FMT_INT8   = 25;
        public const int FMT_INT16  = 26;
        public const int FMT_INT32  = 28;
        public const int FMT_DOUBLE = 32;
        public const int FMT_FLOAT  = 36;
        public const int FMT_UINT64 = 40;
        public const int FMT_UINT8  = 41;
        public const int FMT_UINT16 = 42;
        public const int FMT_UINT32 = 44;

        public const int PRILAVEL_FMT_LIST = 0;
        public const int PRILAVEL_FMT_TEXT = 16;

        private const int FMT_B    = 8;
        private const int FMT_JIS8 = 17;

        /// Buffers allocated by this class so far.
        public static int m_count = 0;

        private static bool is_text(int format) { return format == FMT_STR || format == FMT_JIS8; }

        /// Bytes of one unit of the format; 0 for a list or an unknown code.
        public static int GetFormatUnitSize(int format)
        {
            switch (format)
            {
                case FMT_B: case FMT_BOOL: case FMT_STR: case FMT_JIS8: case FMT_INT8: case FMT_UINT8:
                    return 1;
                case FMT_INT16: case FMT_UINT16:
                    return 2;
                case FMT_INT32: case FMT_UINT32: case FMT_FLOAT:
                    return 4;
                case FMT_INT64: case FMT_UINT64: case FMT_DOUBLE:
                    return 8;
            }
            return 0;
        }

        /// 0 when format is an integer format (B, BOOLEAN, I*, U*) of unitSize bytes, or with real
        /// also a float format (F4, F8) of unitSize bytes (the value readers); else -1.
        public static int num_format_check(int format, int unitSize, bool real = false)
        {
            if (is_text(format) || (!real && (format == FMT_FLOAT || format == FMT_DOUBLE))) return -1;
            int size = GetFormatUnitSize(format);
            return (size != 0 && size == unitSize) ? 0 : -1;
        }

        private static IntPtr alloc(int bytes)
        {
            m_count++;
            return Marshal.AllocCoTaskMem(bytes);
        }

        /// A new copy of size units of format at src; text gets a terminating 0. Zero for a null
        /// src or a format without units.
        public static IntPtr PtrToFormatData(IntPtr src, int format, int size)
        {
            if (src == IntPtr.Zero) return IntPtr.Zero;
            int unit = GetFormatUnitSize(format);
            if (unit == 0) return IntPtr.Zero;
            if (size < 0) size = 0;
            int bytes = unit * size;
            IntPtr dst = alloc(is_text(format) ? bytes + 1 : Math.Max(bytes, 1));
            CopyMemory(dst, src, (uint)bytes);
            if (is_text(format)) Marshal.WriteByte(dst, bytes, 0);
            return dst;
        }

        public static IntPtr DataToPtr(byte val)   { IntPtr p = alloc(1); Marshal.WriteByte(p, val); return p; }
        public static IntPtr DataToPtr(short val)  { IntPtr p = alloc(2); Marshal.WriteInt16(p, val); return p; }
        public static IntPtr DataToPtr(int val)    { IntPtr p = alloc(4); Marshal.WriteInt32(p, val); return p; }
        public static IntPtr DataToPtr(long val)   { IntPtr p = alloc(8); Marshal.WriteInt64(p, val); return p; }
        public static IntPtr DataToPtr(float val)  { return DataToPtr(BitConverter.ToInt32(BitConverter.GetBytes(val), 0)); }
        public static IntPtr DataToPtr(double val) { return DataToPtr(BitConverter.DoubleToInt64Bits(val)); }

        /// One value of format parsed from text (a text format takes the whole string); Zero when
        /// the text does not parse or the format has no units.
        public static IntPtr StringToFormatData(string s, int format)
        {
            if (s == null) return IntPtr.Zero;
            if (is_text(format)) return m_alostr(s);
            CultureInfo c = CultureInfo.InvariantCulture;
            string t = s.Trim();
            try
            {
                switch (format)
                {
                    case FMT_B: case FMT_UINT8: return DataToPtr(byte.Parse(t, c));
                    case FMT_BOOL:
                        bool b;
                        if (bool.TryParse(t, out b)) return DataToPtr((byte)(b ? 1 : 0));
                        return DataToPtr(byte.Parse(t, c));
                    case FMT_INT8:   return DataToPtr((byte)sbyte.Parse(t, c));
                    case FMT_INT16:  return DataToPtr(short.Parse(t, c));
                    case FMT_UINT16: return DataToPtr((short)ushort.Parse(t, c));
                    case FMT_INT32:  return DataToPtr(int.Parse(t, c));
                    case FMT_UINT32: return DataToPtr((int)uint.Parse(t, c));
                    case FMT_INT64:  return DataToPtr(long.Parse(t, c));
                    case FMT_UINT64: return DataToPtr((long)ulong.Parse(t, c));
                    case FMT_FLOAT:  return DataToPtr(float.Parse(t, c));
                    case FMT_DOUBLE: return DataToPtr(double.Parse(t, c));
                }
            }
            catch (FormatException) { }
            catch (OverflowException) { }
            return IntPtr.Zero;
        }

        private static string unit_to_string(IntPtr p, int format, int i)
        {
            CultureInfo c = CultureInfo.InvariantCulture;
            switch (format)
            {
                case FMT_B: case FMT_BOOL: case FMT_UINT8: return Marshal.ReadByte(p, i).ToString(c);
                case FMT_INT8:   return ((sbyte)Marshal.ReadByte(p, i)).ToString(c);
                case FMT_INT16:  return Marshal.ReadInt16(p, 2 * i).ToString(c);
                case FMT_UINT16: return ((ushort)Marshal.ReadInt16(p, 2 * i)).ToString(c);
                case FMT_INT32:  return Marshal.ReadInt32(p, 4 * i).ToString(c);
                case FMT_UINT32: return ((uint)Marshal.ReadInt32(p, 4 * i)).ToString(c);
                case FMT_INT64:  return Marshal.ReadInt64(p, 8 * i).ToString(c);
                case FMT_UINT64: return ((ulong)Marshal.ReadInt64(p, 8 * i)).ToString(c);
                case FMT_FLOAT:  return BitConverter.ToSingle(BitConverter.GetBytes(Marshal.ReadInt32(p, 4 * i)), 0).ToString(c);
                case FMT_DOUBLE: return BitConverter.Int64BitsToDouble(Marshal.ReadInt64(p, 8 * i)).ToString(c);
            }
            return "";
        }

        /// size units of format at p as text, numbers separated by one space; "" for a null p,
        /// a list or an unknown code.
        public static string DshPtrToFmtDataString(IntPtr p, int format, int size)
        {
            if (p == IntPtr.Zero || size <= 0) return "";
            if (is_text(format)) return Marshal.PtrToStringAnsi(p, size);
            if (GetFormatUnitSize(format) == 0) return "";
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < size; i++)
            {
                if (i > 0) sb.Append(' ');
                sb.Append(unit_to_string(p, format, i));
            }
            return sb.ToString();
        }

        /// One value (or a whole text) at p as text.
        public static string ptr_to_string(IntPtr p, int format)
        {
            if (p == IntPtr.Zero) return "";
            if (is_text(format)) return Marshal.PtrToStringAnsi(p);
            return DshPtrToFmtDataString(p, format, 1);
        }

        /// The first value at p as an int (wider values are truncated); 0 for a null p, a list or
        /// text.
        public static int DshPtrFmtDataInt(int format, IntPtr p)
        {
            if (p == IntPtr.Zero) return 0;
            switch (format)
            {
                case FMT_B: case FMT_BOOL: case FMT_UINT8: return Marshal.ReadByte(p);
                case FMT_INT8:   return (sbyte)Marshal.ReadByte(p);
                case FMT_INT16:  return Marshal.ReadInt16(p);
                case FMT_UINT16: return (ushort)Marshal.ReadInt16(p);
                case FMT_INT32: case FMT_UINT32: return Marshal.ReadInt32(p);
                case FMT_INT64: case FMT_UINT64: return (int)Marshal.ReadInt64(p);
                case FMT_FLOAT:  return (int)BitConverter.ToSingle(BitConverter.GetBytes(Marshal.ReadInt32(p)), 0);
                case FMT_DOUBLE: return (int)BitConverter.Int64BitsToDouble(Marshal.ReadInt64(p));
            }
            return 0;
        }

        /// Bytes of s as the engine receives it (ANSI).
        public static int GetStrByteLength(string s)
        {
            return s == null ? 0 : Encoding.Default.GetByteCount(s);
        }

        /// An ANSI copy of s.
        public static IntPtr m_alostr(string s)
        {
            m_count++;
            return Marshal.StringToCoTaskMemAnsi(s);
        }

        public static void CopyMemory(IntPtr dst, IntPtr src, uint len)
        {
            if (len == 0) return;
            byte[] tmp = new byte[len];
            Marshal.Copy(src, tmp, 0, (int)len);
            Marshal.Copy(tmp, 0, dst, (int)len);
        }

        public static string LeftPad(string s, int n)
        {
            return (s ?? "").PadLeft(n);
        }

        /// A send's saved request, kept for its completion callback as a handle to the same
        /// objects; the callback (or a failed send) releases it with free_attr.
        public static IntPtr save_attr(object o) { return GCHandle.ToIntPtr(GCHandle.Alloc(o)); }
        public static object load_attr(IntPtr p) { return GCHandle.FromIntPtr(p).Target; }
        public static void free_attr(IntPtr p) { GCHandle.FromIntPtr(p).Free(); }

        public static void m_print()
        {
            PrilavelDebug.OutLog("m_count = " + m_count.ToString());
        }

        public static void StartPerformanceTimer(int id) { dsh_lib.DshStartPerformanceTimer(id); }
        public static float StopPerformanceTimer(int id) { return dsh_lib.DshStopPerformanceTimer(id); }
        public static void BeepAccept() { dsh_lib.DshBeepAccept(); }
        public static void SetMemLeakCkFlag(int flag) { dsh_lib.DshSetMemLeakCkFlag(flag); }
        public static void DshFreeMessage(ref DshMessage msg) { dsh_lib.DshFreeMsg(ref msg); }
    }
}
