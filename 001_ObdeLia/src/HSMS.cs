using System;
using System.Runtime.InteropServices;
using System.Text;

namespace ObdeLia
{
    /// <summary>
    /// SECS-II item codes and the item writer for reply messages built by hand. An item is a
    /// format byte (code &lt;&lt; 2 | number of length bytes), 1-3 length bytes (big-endian; for a list
    /// the element count, else the data bytes) and the data, each unit big-endian.
    /// </summary>
    public static class HSMS
    {
        public const int F_L       = 0;
        public const int F_B       = 8;
        public const int F_BOOLEAN = 9;
        public const int F_A       = 16;
        public const int F_J       = 17;
        public const int F_I8      = 24;
        public const int F_I1      = 25;
        public const int F_I2      = 26;
        public const int F_I4      = 28;
        public const int F_F8      = 32;
        public const int F_F4      = 36;
        public const int F_U8      = 40;
        public const int F_U1      = 41;
        public const int F_U2      = 42;
        public const int F_U4      = 44;

        public const int ICODE_L       = F_L;
        public const int ICODE_B       = F_B;
        public const int ICODE_BOOLEAN = F_BOOLEAN;
        public const int ICODE_A       = F_A;
        public const int ICODE_J       = F_J;
        public const int ICODE_I8      = F_I8;
        public const int ICODE_I1      = F_I1;
        public const int ICODE_I2      = F_I2;
        public const int ICODE_I4      = F_I4;
        public const int ICODE_F8      = F_F8;
        public const int ICODE_F4      = F_F4;
        public const int ICODE_U8      = F_U8;
        public const int ICODE_U1      = F_U1;
        public const int ICODE_U2      = F_U2;
        public const int ICODE_U4      = F_U4;

        private static string[] ic_name = null;

        public static void init_icode_name()
        {
            string[] t = new string[64];
            t[F_L] = "L"; t[F_B] = "B"; t[F_BOOLEAN] = "BOOLEAN"; t[F_A] = "A"; t[F_J] = "J";
            t[F_I8] = "I8"; t[F_I1] = "I1"; t[F_I2] = "I2"; t[F_I4] = "I4";
            t[F_F8] = "F8"; t[F_F4] = "F4";
            t[F_U8] = "U8"; t[F_U1] = "U1"; t[F_U2] = "U2"; t[F_U4] = "U4";
            ic_name = t;
        }

        /// Name of an item code; the code as a number when it has none.
        public static string get_ic_name(int format)
        {
            if (ic_name == null) init_icode_name();
            if (format >= 0 && format < ic_name.Length && ic_name[format] != null) return ic_name[format];
            return format.ToString();
        }

        public static int D_GetItemCodeSize(int format)
        {
            return DshLib.GetFormatUnitSize(format);
        }

        /// Starts item writing: the buffer size given in length becomes bufsize, length becomes 0.
        public static void D_InitItemPut(ref DshMessage msg)
        {
            msg.bufsize = msg.length;
            msg.length = 0;
        }

        private static int put(ref DshMessage msg, int fmt, int count, byte[] data)
        {
            int len = (fmt == F_L) ? count : data.Length;
            int nlb = len > 0xFFFF ? 3 : (len > 0xFF ? 2 : 1);
            if (len < 0 || len > 0xFFFFFF || msg.buffer == IntPtr.Zero
                || msg.length + 1 + nlb + data.Length > msg.bufsize) return -1;
            byte[] item = new byte[1 + nlb + data.Length];
            item[0] = (byte)((fmt << 2) | nlb);
            for (int i = 0; i < nlb; i++) item[nlb - i] = (byte)(len >> (8 * i));
            Array.Copy(data, 0, item, 1 + nlb, data.Length);
            Marshal.Copy(item, 0, IntPtr.Add(msg.buffer, msg.length), item.Length);
            msg.length += item.Length;
            return 0;
        }

        /// count units of fmt read from val (host byte order), or a list header of count elements.
        public static int D_PutItem(ref DshMessage msg, int fmt, IntPtr val, int count)
        {
            int unit = DshLib.GetFormatUnitSize(fmt);
            byte[] data = new byte[(fmt == F_L || val == IntPtr.Zero) ? 0 : unit * count];
            if (data.Length > 0) Marshal.Copy(val, data, 0, data.Length);
            if (unit > 1)
                for (int i = 0; i < data.Length; i += unit) Array.Reverse(data, i, unit);
            return put(ref msg, fmt, count, data);
        }

        /// count units of fmt, each holding val.
        public static int D_PutItem(ref DshMessage msg, int fmt, ref int val, int count)
        {
            int unit = DshLib.GetFormatUnitSize(fmt);
            if (fmt == F_L || unit == 0 || count < 0) return put(ref msg, fmt, count, new byte[0]);
            byte[] data = new byte[unit * count];
            long v = val;
            if (fmt == F_F4) v = BitConverter.ToInt32(BitConverter.GetBytes((float)val), 0);
            if (fmt == F_F8) v = BitConverter.DoubleToInt64Bits(val);
            for (int i = 0; i < count; i++)
                for (int j = 0; j < unit; j++) data[i * unit + j] = (byte)(v >> (8 * (unit - 1 - j)));
            return put(ref msg, fmt, count, data);
        }

        /// Text of count bytes (cut or padded with blanks), or a list header of count elements.
        public static int D_PutItem(ref DshMessage msg, int fmt, string val, int count)
        {
            if (fmt == F_L || count < 0) return put(ref msg, fmt, count, new byte[0]);
            byte[] src = Encoding.Default.GetBytes(val ?? "");
            byte[] data = new byte[count];
            for (int i = 0; i < count; i++) data[i] = i < src.Length ? src[i] : (byte)' ';
            return put(ref msg, fmt, count, data);
        }

        // Engine state that only the engine holds.

        /// 0 once the transaction trid has no reply left to send.
        [DllImport("dshgemlib64.dll")]
        public static extern int D_CheckTridBusy(uint trid);

        [DllImport("dshgemlib64.dll")]
        public static extern void D_set_fpt_flag(int flag);

        [DllImport("dshgemlib64.dll")]
        public static extern void D_SetDebugMode(int mode);

        [DllImport("dshgemlib64.dll")]
        public static extern int D_GetDebugInfo(int kind, ref int value);
    }
}
