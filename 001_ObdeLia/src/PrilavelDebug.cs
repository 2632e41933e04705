/*
 * Provides process-wide debug support and a helper that reads one typed value from unmanaged
 * memory. In PrilavelDebug, all state is static and keyed by a DBG_ index. init_PrilavelDebug
 * builds the per-index trace flags and display names. OutLogN takes an index and an event kind (1,
 * -1 or other). It counts the event under a lock and hands a formatted line onward only when the
 * global trace switch and that index's flag are both on. Counters can be read or cleared before
 * init, but flags and names need init first, which OutLogN triggers on demand. PrilavelPtrToData
 * clears its fields and then fills the ones matching a format code from PrilavelGemDefine.
 */
using System;

namespace ObdeLia
{
    /// <summary>
    /// Every member is static, so all state is shared by the whole process. The only lock,
    /// syncObject, covers the counter updates in OutLogN.
    /// </summary>
    public class PrilavelDebug
    {
        /// <summary>
        /// RECV and SEND are distinct single bits, so a caller can combine them with | and test
        /// each one with &amp;.
        /// </summary>
        public const int PRILAVEL_DEBUG_RECV = 0x1;                                  // 수신 메세지
        public const int PRILAVEL_DEBUG_SEND = 0x2;                                  // 발신 메세지

        /// <summary>
        /// Set to true only at the end of init_PrilavelDebug, so the trace flags and class names
        /// already exist once this reads true.
        /// </summary>
        public static bool active = false;
        /// <summary>
        /// Stored by set_log_form_handle and IntPtr.Zero until then.
        /// </summary>
        public static System.IntPtr     log_handle = IntPtr.Zero;              // 로그를 위한 폼 핸들
        /// <summary>
        /// Stored by set_WM and 0 until then, as for any static int.
        /// </summary>
        public static int           wm_log_id;                                  // 통지를 위한 ID

        /// <summary>
        /// OutLogN hands this handle and wm_log_id_N, not log_handle and wm_log_id, to OutLogCommon
        /// with each trace line. set_trace_form_handle and set_trace_WM fill them.
        /// </summary>
        public static System.IntPtr log_handle_N = IntPtr.Zero;                    // 로그를 위한 폼 핸들
        public static int wm_log_id_N;                                          // 통지를 위한 ID

        /// <summary>
        /// Defaults to on. enable_log is the only writer in this class.
        /// </summary>
        public static bool debug_opt_A = true;									// DEBUG Log
        /// <summary>
        /// Global trace gate that OutLogN checks before the per-index flag. It defaults to off, so
        /// no trace line is produced until enable_trace_log(true) is called.
        /// </summary>
        public static bool debug_opt_trace = false;                             // Trace의 표시 여부


        /// <summary>
        /// Stays 0 until init_PrilavelDebug runs, so get_trace_flag and set_trace_flag reject every
        /// index before then.
        /// </summary>
        private static int trace_flag_count = 0;								// trace의 총개수
        /// <summary>
        /// Null until init_PrilavelDebug resizes it to DBG_PrilavelCount entries, all false.
        /// set_trace_flag then turns individual indices on.
        /// </summary>
        private static bool[] trace_flag_list;									// 각 Trace의 개별 flag

        /// <summary>
        /// The counter arrays are sized by DBG_PrilavelCount when the type loads, so they exist
        /// before init_PrilavelDebug. Every DBG_ index must stay below DBG_PrilavelCount.
        /// </summary>
        private static int[] new_count = new int[DBG_PrilavelCount];          // 지금까지 생성된 n번째 객체의 개수
        /// <summary>
        /// OutLogN increments this for any flag value other than 1 and -1, including 0.
        /// </summary>
        private static int[] dis_count = new int[DBG_PrilavelCount];           // 지금까지 파괴된 n번째 객체의 개수
        /// <summary>
        /// OutLogN increments this only for flag value -1.
        /// </summary>
        private static int[] fin_count = new int[DBG_PrilavelCount];          // 지금까지 마지막으로 파괴된 n번째 객체의 개수

        /// <summary>
        /// Each DBG_ constant indexes the counter arrays, the flag list and the name table. The
        /// values run from 0 to 187 with no gaps, so a new entry takes the next number and
        /// DBG_PrilavelCount must rise with it.
        /// </summary>
        public const int DBG_PrilavelAccessError = 0;
        public const int DBG_PrilavelAlarm = 1;
        public const int DBG_PrilavelAlarmData = 2;
        public const int DBG_PrilavelAlarmList = 3;
        public const int DBG_PrilavelCar = 4;
        public const int DBG_PrilavelCarAction = 5;
        public const int DBG_PrilavelCarActionPara = 6;
        public const int DBG_PrilavelCarActionRsp = 7;
        public const int DBG_PrilavelCarSlot = 8;
        public const int DBG_PrilavelCE = 9;
        public const int DBG_PrilavelCeContent = 10;
        public const int DBG_PrilavelCeRpList = 11;
        public const int DBG_PrilavelCj = 12;
        public const int DBG_PrilavelCjAttr = 13;
        public const int DBG_PrilavelCjAttrList = 14;
        public const int DBG_PrilavelCjCarSlotList = 15;
        public const int DBG_PrilavelCjCmd = 16;
        public const int DBG_PrilavelContentMap = 17;
        public const int DBG_PrilavelControlRule = 18;
        public const int DBG_PrilavelCpAck = 19;
        public const int DBG_PrilavelDataItem = 20;
        public const int DBG_PrilavelDataItemList = 21;
        public const int DBG_PrilavelDV = 22;
        public const int DBG_PrilavelEC = 23;
        public const int DBG_PrilavelEC_Name = 24;
        public const int DBG_PrilavelEC_NameList = 25;
        public const int DBG_PrilavelEngine = 26;
        public const int DBG_PrilavelEquipment = 27;
        public const int DBG_PrilavelERCmd = 28;
        public const int DBG_PrilavelLimit = 29;
        public const int DBG_PrilavelLimitList = 30;
        public const int DBG_PrilavelLimitRsp = 31;
        public const int DBG_PrilavelLimitRspList = 32;
        public const int DBG_PrilavelLocHist = 33;
        public const int DBG_PrilavelMaterialOutSpec = 34;
        public const int DBG_PrilavelMaterialOutStatus = 35;
        public const int DBG_PrilavelMultiPrj = 36;
        public const int DBG_PrilavelObjError = 37;
        public const int DBG_PrilavelObjPara = 38;
        public const int DBG_PrilavelObjParaList = 39;
        public const int DBG_PrilavelObjSubPara = 40;
        public const int DBG_PrilavelOutputRule = 41;
        public const int DBG_PrilavelPauseEvent = 42;
        public const int DBG_PrilavelPortAccess = 43;
        public const int DBG_PrilavelPortAccessRsp = 44;
        public const int DBG_PrilavelPortAction = 45;
        public const int DBG_PrilavelPortActionRsp = 46;
        public const int DBG_PrilavelPortGroupAction = 47;
        public const int DBG_PrilavelPP = 48;
        public const int DBG_PrilavelPPI = 49;
        public const int DBG_PrilavelPrj = 50;
        public const int DBG_PrilavelPrjCmd = 51;
        public const int DBG_PrilavelPrjIdList = 52;
        public const int DBG_PrilavelPrjStateList = 53;
        public const int DBG_PrilavelProcControlSpec = 54;
        public const int DBG_PrilavelPVS = 55;
        public const int DBG_PrilavelPVSList = 56;
        public const int DBG_PrilavelRCmd = 57;
        public const int DBG_PrilavelRCmdRsp = 58;
        public const int DBG_PrilavelRcpS15F18Rsp = 59;
        public const int DBG_PrilavelRcpSECNM = 60;
        public const int DBG_PrilavelRecipe = 61;
        public const int DBG_PrilavelRecipeNameAction = 62;
        public const int DBG_PrilavelRecipeRename = 63;
        public const int DBG_PrilavelRecipeRetrieve = 64;
        public const int DBG_PrilavelReport = 65;
        public const int DBG_PrilavelRpContent = 66;
        public const int DBG_PrilavelRpVList = 67;
        public const int DBG_PrilavelS10F1Send = 68;
        public const int DBG_PrilavelS10F2Response = 69;
        public const int DBG_PrilavelS10F3Send = 70;
        public const int DBG_PrilavelS10F4Response = 71;
        public const int DBG_PrilavelS10F5Send = 72;
        public const int DBG_PrilavelS10F6Response = 73;
        public const int DBG_PrilavelS14F10Response = 74;
        public const int DBG_PrilavelS14F11Send = 75;
        public const int DBG_PrilavelS14F12Response = 76;
        public const int DBG_PrilavelS14F9Send = 77;
        public const int DBG_PrilavelS14Rsp = 78;
        public const int DBG_PrilavelS15F13Send = 79;
        public const int DBG_PrilavelS15F14Response = 80;
        public const int DBG_PrilavelS15F17Send = 81;
        public const int DBG_PrilavelS15F18Response = 82;
        public const int DBG_PrilavelS15F3Send = 83;
        public const int DBG_PrilavelS15F4Response = 84;
        public const int DBG_PrilavelS15F5Send = 85;
        public const int DBG_PrilavelS15F6Response = 86;
        public const int DBG_PrilavelS15F7Send = 87;
        public const int DBG_PrilavelS15F9Send = 88;
        public const int DBG_PrilavelS15Rsp = 89;
        public const int DBG_PrilavelS16F11Send = 90;
        public const int DBG_PrilavelS16F12Response = 91;
        public const int DBG_PrilavelS16F15Send = 92;
        public const int DBG_PrilavelS16F16Response = 93;
        public const int DBG_PrilavelS16F17Send = 94;
        public const int DBG_PrilavelS16F18Response = 95;
        public const int DBG_PrilavelS16F19Send = 96;
        public const int DBG_PrilavelS16F21Send = 97;
        public const int DBG_PrilavelS16F27Rsp = 98;
        public const int DBG_PrilavelS16F27Send = 99;
        public const int DBG_PrilavelS16F28Response = 100;
        public const int DBG_PrilavelS16F5Send = 101;
        public const int DBG_PrilavelS16F6Response = 102;
        public const int DBG_PrilavelS16MultiPrjRsp = 103;
        public const int DBG_PrilavelS16Rsp = 104;
        public const int DBG_PrilavelS1F11Send = 105;
        public const int DBG_PrilavelS1F15Send = 106;
        public const int DBG_PrilavelS1F16Response = 107;
        public const int DBG_PrilavelS1F17Send = 108;
        public const int DBG_PrilavelS1F18Response = 109;
        public const int DBG_PrilavelS1F3Send = 110;
        public const int DBG_PrilavelS2F13Send = 111;
        public const int DBG_PrilavelS2F15Send = 112;
        public const int DBG_PrilavelS2F23Send = 113;
        public const int DBG_PrilavelS2F24Response = 114;
        public const int DBG_PrilavelS2F29Send = 115;
        public const int DBG_PrilavelS2F31Send = 116;
        public const int DBG_PrilavelS2F33Send = 117;
        public const int DBG_PrilavelS2F35Send = 118;
        public const int DBG_PrilavelS2F37Send = 119;
        public const int DBG_PrilavelS2F41Send = 120;
        public const int DBG_PrilavelS2F42Response = 121;
        public const int DBG_PrilavelS2F43Send = 122;
        public const int DBG_PrilavelS2F44Response = 123;
        public const int DBG_PrilavelS2F45Send = 124;
        public const int DBG_PrilavelS2F46Response = 125;
        public const int DBG_PrilavelS2F47Send = 126;
        public const int DBG_PrilavelS2F48LimitRspList = 127;
        public const int DBG_PrilavelS2F49Send = 128;
        public const int DBG_PrilavelS2F50Response = 129;
        public const int DBG_PrilavelS3F17Send = 130;
        public const int DBG_PrilavelS3F18Response = 131;
        public const int DBG_PrilavelS3F23Send = 132;
        public const int DBG_PrilavelS3F24Response = 133;
        public const int DBG_PrilavelS3F25Send = 134;
        public const int DBG_PrilavelS3F26Response = 135;
        public const int DBG_PrilavelS3F27Send = 136;
        public const int DBG_PrilavelS3F28Response = 137;
        public const int DBG_PrilavelS5F1Send = 138;
        public const int DBG_PrilavelS5F2Response = 139;
        public const int DBG_PrilavelS5F3Send = 140;
        public const int DBG_PrilavelS5F5Send = 141;
        public const int DBG_PrilavelS6F11Send = 142;
        public const int DBG_PrilavelS6F12Response = 143;
        public const int DBG_PrilavelS6F15Send = 144;
        public const int DBG_PrilavelS6F19Send = 145;
        public const int DBG_PrilavelS6F23Send = 146;
        public const int DBG_PrilavelS6F2Response = 147;
        public const int DBG_PrilavelS7F17Send = 148;
        public const int DBG_PrilavelS7F19Send = 149;
        public const int DBG_PrilavelS7F1Send = 150;
        public const int DBG_PrilavelS7F27Send = 151;
        public const int DBG_PrilavelS7F29Send = 152;
        public const int DBG_PrilavelS7F2Response = 153;
        public const int DBG_PrilavelS7F3Send = 154;
        public const int DBG_PrilavelS7F4Response = 155;
        public const int DBG_PrilavelS7F5Send = 156;
        public const int DBG_PrilavelSlotMap = 157;
        public const int DBG_PrilavelSpool = 158;
        public const int DBG_PrilavelSpoolList = 159;
        public const int DBG_PrilavelSpoolRsp = 160;
        public const int DBG_PrilavelSpoolRspUnit = 161;
        public const int DBG_PrilavelSpoolSend = 162;
        public const int DBG_PrilavelSpoolUnit = 163;
        public const int DBG_PrilavelStatusPara = 164;
        public const int DBG_PrilavelStatusParaList = 165;
        public const int DBG_PrilavelStrList = 166;
        public const int DBG_PrilavelSubst = 167;
        public const int DBG_PrilavelSV = 168;
        public const int DBG_PrilavelSV_Name = 169;
        public const int DBG_PrilavelSV_NameList = 170;
        public const int DBG_PrilavelTermMsg = 171;
        public const int DBG_PrilavelTermMultiMsg = 172;
        public const int DBG_PrilavelTextList = 173;
        public const int DBG_PrilavelTrace = 174;
        public const int DBG_PrilavelTraceData = 175;
        public const int DBG_PrilavelV = 176;
        public const int DBG_PrilavelV_Value = 177;
        public const int DBG_PrilavelV_ValueList = 178;
        public const int DBG_PrilavelFPP = 179;
        public const int DBG_PrilavelCCode = 180;
        public const int DBG_PrilavelPPara = 181;
        public const int DBG_PrilavelS7F23Send = 182;
        public const int DBG_PrilavelS7F24Response = 183;
        public const int DBG_PrilavelS7F25Send = 184;
        public const int DBG_PrilavelS7F28Response = 185;
        public const int DBG_PrilavelS7F6Response = 186;
        public const int DBG_PrilavelS7F26Response = 187;
        /// <summary>
        /// One past the highest index. It sizes every per-index array, so it must equal the number
        /// of DBG_ indices or the last ones will index past the arrays.
        /// </summary>
        public const int DBG_PrilavelCount = 188;                               // for debug copy

        /// <summary>
        /// Null until init. After init it has one slot per index, filled by set_flag_name.
        /// </summary>
        private static String[] class_name;                               // 총 Trace개수는 DBG_PrilavelCount에 대입. trace 설정창에 표시할 문자열


        /// <summary>
        /// Taken only in OutLogN, around the increment and read of a counter. Two threads logging
        /// the same index therefore each see their own count.
        /// </summary>
        private static Object syncObject = new Object();                    // 동기화 범위 제어.

        /// <summary>
        /// Runs only once: the active check makes later calls return at once. The flag list and the
        /// name table are sized to DBG_PrilavelCount before set_flag_name writes into them. active
        /// is set last so callers never see a half-built table.
        /// </summary>
        public static void init_PrilavelDebug() {
            // active becomes true only after the tables exist. A later call returns here without
            // resetting flags that set_trace_flag has since changed.
            if (PrilavelDebug.active)
                return;

            // The flag list and the name table get the same length. That is why get_trace_flag can
            // bound by trace_flag_count while the counter methods bound by DBG_PrilavelCount.
            int count = DBG_PrilavelCount;
            PrilavelDebug.trace_flag_count = count;
            // While the list is still null, Array.Resize allocates a fresh array of count elements
            // and stores it through the ref.
            System.Array.Resize(ref PrilavelDebug.trace_flag_list, count);
            // Every index starts untraced until set_trace_flag enables it.
            for (int x = 0; x < count; x++) {
                PrilavelDebug.trace_flag_list[x] = false;
            }

            // The new table holds only nulls. set_flag_name must run after this resize, or its
            // writes would go to a null array.
            System.Array.Resize(ref PrilavelDebug.class_name, count);
            set_flag_name();

            PrilavelDebug.active = true;
        }

        /// <summary>
        /// Only stores the handle. None of the methods in this class read log_handle.
        /// </summary>
        public static void set_log_form_handle(IntPtr handle) { PrilavelDebug.log_handle = handle; }   // log form을 설정. 로깅을 위해 필요. 라이브러리를 사용하는 측에서 호출.
        public static void set_trace_form_handle(IntPtr handle) { PrilavelDebug.log_handle_N = handle; } // trace form을 설정.

        /// <summary>
        /// Stores the message id that pairs with log_handle.
        /// </summary>
        public static void set_WM(int wm) { PrilavelDebug.wm_log_id = wm; }
        /// <summary>
        /// Stores the id that OutLogN passes together with log_handle_N.
        /// </summary>
        public static void set_trace_WM(int wm) { PrilavelDebug.wm_log_id_N = wm; }

        public static void enable_trace_log(bool flag) { debug_opt_trace = flag; }                  // Trace 기능 On/Off
        public static void enable_log(bool flag) { debug_opt_A = flag; }                            // 전체 Log 기능 On/Off

        /// <summary>
        /// Returns false for any index at or past trace_flag_count instead of throwing. For
        /// example, after init get_trace_flag(188) is false because the count is 188.
        /// </summary>
        public static bool get_trace_flag(int x) {
            return (x >= PrilavelDebug.trace_flag_count) ? false : PrilavelDebug.trace_flag_list[x];
        }

        /// <summary>
        /// The return value says whether the flag was stored. False leaves the list untouched for
        /// an index at or past trace_flag_count. True means OutLogN uses the new value on its next
        /// call for that index.
        /// </summary>
        public static bool set_trace_flag(int x, bool flag) {
            if (x >= PrilavelDebug.trace_flag_count)
                return false;

            PrilavelDebug.trace_flag_list[x] = flag;
            return true;
        }

        /// <summary>
        /// Bounded by DBG_PrilavelCount rather than trace_flag_count, so counters can be cleared
        /// before init. All three counters for the index return to 0, and the next OutLogN event of
        /// each kind counts from 1.
        /// </summary>
        public static void reset_trace_count(int x) {
            if (x >= PrilavelDebug.DBG_PrilavelCount)
                return;
            PrilavelDebug.new_count[x] = 0;
            PrilavelDebug.dis_count[x] = 0;
            PrilavelDebug.fin_count[x] = 0;
        }

        /// <summary>
        /// Writes the three counters through the ref parameters and also returns the creation
        /// count. For example, after three flag-1 calls and one flag-0 call on index 12, it sets
        /// nc=3, dc=1 and fc=0 and returns 3.
        /// </summary>
        public static int get_trace_count(int x, ref int nc, ref int dc, ref int fc) { 
            // The outputs are zeroed first, so an index at or past the bound yields 0 in all three
            // outputs as well as in the return value.
            nc = dc = fc = 0;
            if (x >= PrilavelDebug.DBG_PrilavelCount)
                return 0;

            nc = PrilavelDebug.new_count[x];
            dc = PrilavelDebug.dis_count[x];
            fc = PrilavelDebug.fin_count[x];

            return nc;
        }

        /// <summary>
        /// Called with flag 1 on creation, -1 on the fin path and any other value on disposal. The
        /// counter always increments, even when trace output is off, so get_trace_count stays
        /// accurate. Calls init_PrilavelDebug on demand because class_name is null until then.
        /// </summary>
        public static void OutLogN(int x, int flag) {                    // 로그 출력. trace count를 위한 함수임
            if (!PrilavelDebug.active)
                PrilavelDebug.init_PrilavelDebug();

            // x is not range-checked here, so it must be below DBG_PrilavelCount. Its name must
            // also have been set, because a null entry would make PadRight throw.
            String cn = PrilavelDebug.class_name[x];
            // The pad width is the value of DBG_PrilavelCjCmd, 16. "PrilavelCj" (10 chars) gets 6
            // trailing spaces. Longer names are left unchanged, so their columns shift.
            cn = cn.PadRight(DBG_PrilavelCjCmd);

            int count;
            String head;

            // The increment and the read happen together under the lock. The count in the trace
            // line is therefore the value this call produced, not one that another thread bumped
            // in between.
            lock (syncObject) {
                // Any flag other than 1 or -1 falls through to the dis branch.
                if (flag == 1) {
                    PrilavelDebug.new_count[x]++;
                    count = PrilavelDebug.new_count[x];
                    // The leading marker (+++++, ----- or >>>>>) and the word new, fin or dis show
                    // the event kind at a glance and keep the three kinds aligned.
                    head = "+++++ " + cn + " new  = ";
                }
                else if (flag == -1) {
                    PrilavelDebug.fin_count[x]++;
                    count = PrilavelDebug.fin_count[x];
                    head = "----- " + cn + " fin  = ";
                }
                else {
                    PrilavelDebug.dis_count[x]++;
                    count = PrilavelDebug.dis_count[x];
                    head = ">>>>> " + cn + " dis  = ";
                }
            }

            // The loop body runs once. Each break skips the rest, giving early exits without
            // nested ifs.
            do {
                if (!(PrilavelDebug.debug_opt_trace))                        // TRACE를 출력하지 않는 경우
                    break;

                // The per-index flag is checked second, so a class is traced only when both
                // switches are on.
                if (!(get_trace_flag(x)))                               // 클래스별로 TRACE가 off인 경우
                    break;

                // PadLeft(7) right-aligns the count, and larger counts are not truncated. For
                // index 12 with count 42 the line is '+++++ PrilavelCj       new  =      42'.
                PrilavelDebug.OutLogCommon(head + count.ToString().PadLeft(7), PrilavelDebug.log_handle_N, wm_log_id_N); // 로그를 출력
                break;
            } while (true);
        }

        /// <summary>
        /// Appends a newline and writes to System.Diagnostics.Debug. Its Write calls are compiled
        /// in only when DEBUG is defined, so builds without DEBUG drop this output.
        /// </summary>
        public static void OutLog(string str) {
            System.Diagnostics.Debug.Write(str + "\n");
        }

        /// <summary>
        /// Receives the finished line along with the handle and message id chosen by the caller.
        /// </summary>
        private static void OutLogCommon(string str, IntPtr h_log, int wm_id)
        {
        }

        // ----------------------------------------------------------------------
        // size만큼 hex_d를 수행. 
        // ----------------------------------------------------------------------
        public static void hex_dump(System.IntPtr p, int size) {
            int count;
            String str;

            // The blank line sets the dump apart from earlier debugger output.
            PrilavelDebug.OutLog("");
            // The header is written before the size check, so a call with 0 or a negative size
            // still prints it. For 20 bytes it reads 'size = 20 (0x14)'.
            PrilavelDebug.OutLog("----- hex_dump - size = " + size + " (0x" + size.ToString("x") + ") -----");
            // Returning here also skips the closing blank line. It avoids a zero-length copy and a
            // negative array size, which would throw.
            if (size <= 0)
                return;

            byte[] bytePtr = new byte[size];
            // Copies size bytes from unmanaged memory at p into the managed buffer, so p must
            // point to at least that many readable bytes.
            System.Runtime.InteropServices.Marshal.Copy(p, bytePtr, 0, size);

            int rsize = size;
            // rsize counts the bytes still to print and drops by 16 per row. y is the running byte
            // offset, advanced inside the inner loop, and it both labels the row and indexes
            // bytePtr. For 20 bytes the rows are 0000 with 16 bytes and 0010 with the last 4.
            for (int y = 0; rsize > 0; rsize -= 16) {
                count = 16;
                // Only the last row can be shorter than 16 bytes.
                if (rsize < 16)
                    count = rsize;

                str = y.ToString("x4") + ": ";
                for (int x = 0; x < count; x++, y++) {
                    // A '- ' marker splits each row into two groups of eight bytes. A last row of
                    // 8 or fewer bytes gets no marker.
                    if (x == 8)
                        str += "- ";

                    // Each byte prints as two lowercase hex digits followed by a space.
                    str += bytePtr[y].ToString("x2") + " ";
                }
                // Each row of up to 16 bytes becomes one debugger line.
                PrilavelDebug.OutLog(str);
            }// for
            PrilavelDebug.OutLog("");
        }

        /// <summary>
        /// Indexes at or past DBG_PrilavelCount return "????". An entry that set_flag_name never
        /// assigned comes back null. Before init the table itself is null.
        /// </summary>
        public static String get_class_name(int x) {
            // A negative index passes this check and reaches the array access, which throws.
            if (x < PrilavelDebug.DBG_PrilavelCount)
                return PrilavelDebug.class_name[x];
            else return "????";
        }

        //
        // Debug 정보를 표현하기 위해 클래스별로 이름을 설정.
        //

        private static void set_flag_name() {
            // Each line stores the constant's identifier without its DBG_ prefix, the same text
            // OutLogN pads into its trace lines. Each index is written directly, so the order of
            // these lines does not matter.
            PrilavelDebug.class_name[DBG_PrilavelAlarm] = "PrilavelAlarm";
            PrilavelDebug.class_name[DBG_PrilavelAlarmData] = "PrilavelAlarmData";
            PrilavelDebug.class_name[DBG_PrilavelAlarmList] = "PrilavelAlarmList";
            PrilavelDebug.class_name[DBG_PrilavelCar] = "PrilavelCar";
            PrilavelDebug.class_name[DBG_PrilavelCarSlot] = "PrilavelCarSlot";
            PrilavelDebug.class_name[DBG_PrilavelContentMap] = "PrilavelContentMap";
            PrilavelDebug.class_name[DBG_PrilavelSlotMap] = "PrilavelSlotMap";
            PrilavelDebug.class_name[DBG_PrilavelCarActionPara] = "PrilavelCarActionPara";
            PrilavelDebug.class_name[DBG_PrilavelCarAction] = "PrilavelCarAction";

            PrilavelDebug.class_name[DBG_PrilavelCE] = "PrilavelCE";
            PrilavelDebug.class_name[DBG_PrilavelRpVList] = "PrilavelRpVList";
            PrilavelDebug.class_name[DBG_PrilavelCeRpList] = "PrilavelCeRpList";
            PrilavelDebug.class_name[DBG_PrilavelRpContent] = "PrilavelRpContent";
            PrilavelDebug.class_name[DBG_PrilavelCeContent] = "PrilavelCeContent";

            PrilavelDebug.class_name[DBG_PrilavelCj] = "PrilavelCj";
            PrilavelDebug.class_name[DBG_PrilavelPauseEvent] = "PrilavelPauseEvent";
            PrilavelDebug.class_name[DBG_PrilavelCjCmd] = "PrilavelCjCmd";
            PrilavelDebug.class_name[DBG_PrilavelCjAttr] = "PrilavelCjAttr";
            PrilavelDebug.class_name[DBG_PrilavelCjAttrList] = "PrilavelCjAttrList";
            PrilavelDebug.class_name[DBG_PrilavelStatusPara] = "PrilavelStatusPara";
            PrilavelDebug.class_name[DBG_PrilavelStatusParaList] = "PrilavelStatusParaList";
            PrilavelDebug.class_name[DBG_PrilavelMaterialOutStatus] = "PrilavelMaterialOutStatus";
            PrilavelDebug.class_name[DBG_PrilavelMaterialOutSpec] = "PrilavelMaterialOutSpec";
            PrilavelDebug.class_name[DBG_PrilavelCjCarSlotList] = "PrilavelCjCarSlotList";
            PrilavelDebug.class_name[DBG_PrilavelProcControlSpec] = "PrilavelProcControlSpec";
            PrilavelDebug.class_name[DBG_PrilavelControlRule] = "PrilavelControlRule";
            PrilavelDebug.class_name[DBG_PrilavelOutputRule] = "PrilavelOutputRule";
            PrilavelDebug.class_name[DBG_PrilavelTextList] = "PrilavelTextList";
            PrilavelDebug.class_name[DBG_PrilavelCpAck] = "PrilavelCpAck";
            PrilavelDebug.class_name[DBG_PrilavelRCmdRsp] = "PrilavelRCmdRsp";

            PrilavelDebug.class_name[DBG_PrilavelPPI] = "PrilavelPPI";
            PrilavelDebug.class_name[DBG_PrilavelPVS] = "PrilavelPVS";
            PrilavelDebug.class_name[DBG_PrilavelPVSList] = "PrilavelPVSList";
            PrilavelDebug.class_name[DBG_PrilavelDV] = "PrilavelDV";
            PrilavelDebug.class_name[DBG_PrilavelEC] = "PrilavelEC";
            PrilavelDebug.class_name[DBG_PrilavelEngine] = "PrilavelEngine";
            PrilavelDebug.class_name[DBG_PrilavelEquipment] = "PrilavelEquipment";
            PrilavelDebug.class_name[DBG_PrilavelERCmd] = "PrilavelERCmd";
            PrilavelDebug.class_name[DBG_PrilavelObjError] = "PrilavelObjError";

            PrilavelDebug.class_name[DBG_PrilavelLimit] = "PrilavelLimit";
            PrilavelDebug.class_name[DBG_PrilavelLimitList] = "PrilavelLimitList";
            PrilavelDebug.class_name[DBG_PrilavelLimitRsp] = "PrilavelLimitRsp";
            PrilavelDebug.class_name[DBG_PrilavelLimitRspList] = "PrilavelLimitRspList";
            PrilavelDebug.class_name[DBG_PrilavelS2F48LimitRspList] = "PrilavelS2F48LimitRspList";

            PrilavelDebug.class_name[DBG_PrilavelObjPara] = "PrilavelObjPara";
            PrilavelDebug.class_name[DBG_PrilavelObjSubPara] = "PrilavelObjSubPara";
            PrilavelDebug.class_name[DBG_PrilavelObjParaList] = "PrilavelObjParaList";

            PrilavelDebug.class_name[DBG_PrilavelDataItem] = "PrilavelDataItem";
            PrilavelDebug.class_name[DBG_PrilavelDataItemList] = "PrilavelDataItemList";
            PrilavelDebug.class_name[DBG_PrilavelStrList] = "PrilavelStrList";

            PrilavelDebug.class_name[DBG_PrilavelPortAccess] = "PrilavelPortAccess";
            PrilavelDebug.class_name[DBG_PrilavelPortAction] = "PrilavelPortAction";
            PrilavelDebug.class_name[DBG_PrilavelPortGroupAction] = "PrilavelPortGroupAction";
            PrilavelDebug.class_name[DBG_PrilavelPP] = "PrilavelPP";
            PrilavelDebug.class_name[DBG_PrilavelPrj] = "PrilavelPrj";
            PrilavelDebug.class_name[DBG_PrilavelMultiPrj] = "PrilavelMultiPrj";
            PrilavelDebug.class_name[DBG_PrilavelPrjIdList] = "PrilavelPrjIdList";
            PrilavelDebug.class_name[DBG_PrilavelPrjCmd] = "PrilavelPrjCmd";

            PrilavelDebug.class_name[DBG_PrilavelRCmd] = "PrilavelRCmd";
            PrilavelDebug.class_name[DBG_PrilavelRecipe] = "PrilavelRecipe";
            PrilavelDebug.class_name[DBG_PrilavelRecipeNameAction] = "PrilavelRecipeNameAction";
            PrilavelDebug.class_name[DBG_PrilavelRecipeRename] = "PrilavelRecipeRename";
            PrilavelDebug.class_name[DBG_PrilavelRecipeRetrieve] = "PrilavelRecipeRetrieve";
            PrilavelDebug.class_name[DBG_PrilavelReport] = "PrilavelReport";

            PrilavelDebug.class_name[DBG_PrilavelS10F1Send] = "PrilavelS10F1Send";
            PrilavelDebug.class_name[DBG_PrilavelS10F2Response] = "PrilavelS10F2Response";
            PrilavelDebug.class_name[DBG_PrilavelS10F3Send] = "PrilavelS10F3Send";
            PrilavelDebug.class_name[DBG_PrilavelS10F4Response] = "PrilavelS10F4Response";
            PrilavelDebug.class_name[DBG_PrilavelS10F5Send] = "PrilavelS10F5Send";
            PrilavelDebug.class_name[DBG_PrilavelS10F6Response] = "PrilavelS10F6Response";

            PrilavelDebug.class_name[DBG_PrilavelS14F10Response] = "PrilavelS14F10Response";
            PrilavelDebug.class_name[DBG_PrilavelS14F11Send] = "PrilavelS14F11Send";
            PrilavelDebug.class_name[DBG_PrilavelS14F12Response] = "PrilavelS14F12Response";
            PrilavelDebug.class_name[DBG_PrilavelS14F9Send] = "PrilavelS14F9Send";
            PrilavelDebug.class_name[DBG_PrilavelS14Rsp] = "PrilavelS14Rsp";

            PrilavelDebug.class_name[DBG_PrilavelS15F13Send] = "PrilavelS15F13Send";
            PrilavelDebug.class_name[DBG_PrilavelS15F14Response] = "PrilavelS15F14Response";
            PrilavelDebug.class_name[DBG_PrilavelS15F17Send] = "PrilavelS15F17Send";
            PrilavelDebug.class_name[DBG_PrilavelS15F18Response] = "PrilavelS15F18Response";
            PrilavelDebug.class_name[DBG_PrilavelS15F3Send] = "PrilavelS15F3Send";
            PrilavelDebug.class_name[DBG_PrilavelS15F4Response] = "PrilavelS15F4Response";
            PrilavelDebug.class_name[DBG_PrilavelS15F5Send] = "PrilavelS15F5Send";
            PrilavelDebug.class_name[DBG_PrilavelS15F6Response] = "PrilavelS15F6Response";
            PrilavelDebug.class_name[DBG_PrilavelS15F7Send] = "PrilavelS15F7Send";
            PrilavelDebug.class_name[DBG_PrilavelS15F9Send] = "PrilavelS15F9Send";
            PrilavelDebug.class_name[DBG_PrilavelS15Rsp] = "PrilavelS15Rsp";
            PrilavelDebug.class_name[DBG_PrilavelRcpSECNM] = "PrilavelRcpSECNM";
            PrilavelDebug.class_name[DBG_PrilavelRcpS15F18Rsp] = "PrilavelRcpS15F18Rsp";

            PrilavelDebug.class_name[DBG_PrilavelS16F11Send] = "PrilavelS16F11Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F12Response] = "PrilavelS16F12Response";
            PrilavelDebug.class_name[DBG_PrilavelS16F15Send] = "PrilavelS16F15Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F16Response] = "PrilavelS16F16Response";
            PrilavelDebug.class_name[DBG_PrilavelS16F17Send] = "PrilavelS16F17Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F18Response] = "PrilavelS16F18Response";
            PrilavelDebug.class_name[DBG_PrilavelS16F19Send] = "PrilavelS16F19Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F21Send] = "PrilavelS16F21Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F27Send] = "PrilavelS16F27Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F28Response] = "PrilavelS16F28Response";		
            PrilavelDebug.class_name[DBG_PrilavelS16F5Send] = "PrilavelS16F5Send";
            PrilavelDebug.class_name[DBG_PrilavelS16F6Response] = "PrilavelS16F6Response";
            PrilavelDebug.class_name[DBG_PrilavelS16Rsp] = "PrilavelS16Rsp";
            PrilavelDebug.class_name[DBG_PrilavelS16MultiPrjRsp] = "PrilavelS16MultiPrjRsp";
            PrilavelDebug.class_name[DBG_PrilavelPrjStateList] = "PrilavelPrjStateList";
            PrilavelDebug.class_name[DBG_PrilavelS16F27Rsp] = "PrilavelS16F27Rsp";

            PrilavelDebug.class_name[DBG_PrilavelS1F11Send] = "PrilavelS1F11Send";
            PrilavelDebug.class_name[DBG_PrilavelS1F15Send] = "PrilavelS1F15Send";
            PrilavelDebug.class_name[DBG_PrilavelS1F16Response] = "PrilavelS1F16Response";
            PrilavelDebug.class_name[DBG_PrilavelS1F17Send] = "PrilavelS1F17Send";
            PrilavelDebug.class_name[DBG_PrilavelS1F18Response] = "PrilavelS1F18Response";
            PrilavelDebug.class_name[DBG_PrilavelS1F3Send] = "PrilavelS1F3Send";

            PrilavelDebug.class_name[DBG_PrilavelS2F13Send] = "PrilavelS2F13Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F15Send] = "PrilavelS2F15Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F23Send] = "PrilavelS2F23Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F24Response] = "PrilavelS2F24Response";
            PrilavelDebug.class_name[DBG_PrilavelS2F29Send] = "PrilavelS2F29Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F31Send] = "PrilavelS2F31Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F33Send] = "PrilavelS2F33Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F35Send] = "PrilavelS2F35Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F37Send] = "PrilavelS2F37Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F41Send] = "PrilavelS2F41Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F42Response] = "PrilavelS2F42Response";
            PrilavelDebug.class_name[DBG_PrilavelS2F43Send] = "PrilavelS2F43Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F44Response] = "PrilavelS2F44Response";
            PrilavelDebug.class_name[DBG_PrilavelS2F45Send] = "PrilavelS2F45Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F46Response] = "PrilavelS2F46Response";
            PrilavelDebug.class_name[DBG_PrilavelS2F47Send] = "PrilavelS2F47Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F49Send] = "PrilavelS2F49Send";
            PrilavelDebug.class_name[DBG_PrilavelS2F50Response] = "PrilavelS2F50Response";

            PrilavelDebug.class_name[DBG_PrilavelS3F17Send] = "PrilavelS3F17Send";
            PrilavelDebug.class_name[DBG_PrilavelS3F18Response] = "PrilavelS3F18Response";
            PrilavelDebug.class_name[DBG_PrilavelS3F23Send] = "PrilavelS3F23Send";
            PrilavelDebug.class_name[DBG_PrilavelS3F24Response] = "PrilavelS3F24Response";
            PrilavelDebug.class_name[DBG_PrilavelS3F25Send] = "PrilavelS3F25Send";
            PrilavelDebug.class_name[DBG_PrilavelS3F26Response] = "PrilavelS3F26Response";
            PrilavelDebug.class_name[DBG_PrilavelS3F27Send] = "PrilavelS3F27Send";
            PrilavelDebug.class_name[DBG_PrilavelS3F28Response] = "PrilavelS3F28Response";

            PrilavelDebug.class_name[DBG_PrilavelCarActionRsp] = "PrilavelCarActionRsp";
            PrilavelDebug.class_name[DBG_PrilavelPortActionRsp] = "PrilavelPortActionRsp";
            PrilavelDebug.class_name[DBG_PrilavelAccessError] = "PrilavelAccessError";
            PrilavelDebug.class_name[DBG_PrilavelPortAccessRsp] = "PrilavelPortAccessRsp";
            
            PrilavelDebug.class_name[DBG_PrilavelS5F1Send] = "PrilavelS5F1Send";
            PrilavelDebug.class_name[DBG_PrilavelS5F2Response] = "PrilavelS5F2Response";
            PrilavelDebug.class_name[DBG_PrilavelS5F3Send] = "PrilavelS5F3Send";
            PrilavelDebug.class_name[DBG_PrilavelS5F5Send] = "PrilavelS5F5Send";

            PrilavelDebug.class_name[DBG_PrilavelS6F11Send] = "PrilavelS6F11Send";
            PrilavelDebug.class_name[DBG_PrilavelS6F12Response] = "PrilavelS6F12Response";
            PrilavelDebug.class_name[DBG_PrilavelS6F15Send] = "PrilavelS6F15Send";
            PrilavelDebug.class_name[DBG_PrilavelS6F19Send] = "PrilavelS6F19Send";
            PrilavelDebug.class_name[DBG_PrilavelS6F2Response] = "PrilavelS6F2Response";
            PrilavelDebug.class_name[DBG_PrilavelS6F23Send] = "PrilavelS6F23Send";

            PrilavelDebug.class_name[DBG_PrilavelS7F17Send] = "PrilavelS7F17Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F19Send] = "PrilavelS7F19Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F1Send] = "PrilavelS7F1Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F2Response] = "PrilavelS7F2Response";
            PrilavelDebug.class_name[DBG_PrilavelS7F27Send] = "PrilavelS7F27Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F29Send] = "PrilavelS7F29Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F3Send] = "PrilavelS7F3Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F4Response] = "PrilavelS7F4Response";
            PrilavelDebug.class_name[DBG_PrilavelS7F5Send] = "PrilavelS7F5Send";

            PrilavelDebug.class_name[DBG_PrilavelSpool] = "PrilavelSpool";
            PrilavelDebug.class_name[DBG_PrilavelSpoolList] = "PrilavelSpoolList";
            PrilavelDebug.class_name[DBG_PrilavelSpoolUnit] = "PrilavelSpoolUnit";
            PrilavelDebug.class_name[DBG_PrilavelSpoolSend] = "PrilavelSpoolSend";
            PrilavelDebug.class_name[DBG_PrilavelSpoolRsp] = "PrilavelSpoolRsp";
            PrilavelDebug.class_name[DBG_PrilavelSpoolRspUnit] = "PrilavelSpoolRspUnit";
            PrilavelDebug.class_name[DBG_PrilavelSubst] = "PrilavelSubst";
            PrilavelDebug.class_name[DBG_PrilavelLocHist] = "PrilavelLocHist";

            PrilavelDebug.class_name[DBG_PrilavelSV] = "PrilavelSV";
            PrilavelDebug.class_name[DBG_PrilavelTermMsg] = "PrilavelTermMsg";
            PrilavelDebug.class_name[DBG_PrilavelTermMultiMsg] = "PrilavelTermMultiMsg";
            PrilavelDebug.class_name[DBG_PrilavelTrace] = "PrilavelTrace";
            PrilavelDebug.class_name[DBG_PrilavelTraceData] = "PrilavelTraceData";
            PrilavelDebug.class_name[DBG_PrilavelV] = "PrilavelV";
            PrilavelDebug.class_name[DBG_PrilavelV_Value] = "PrilavelV_Value";
            PrilavelDebug.class_name[DBG_PrilavelV_ValueList] = "PrilavelV_ValueList";
            PrilavelDebug.class_name[DBG_PrilavelEC_Name] = "PrilavelEC_Name";
            PrilavelDebug.class_name[DBG_PrilavelEC_NameList] = "PrilavelEC_NameList";
            PrilavelDebug.class_name[DBG_PrilavelSV_Name] = "PrilavelSV_Name";
            PrilavelDebug.class_name[DBG_PrilavelSV_NameList] = "PrilavelSV_NameList";

            // These three indices were already set above with identical strings, so writing them
            // again leaves the table unchanged.
            PrilavelDebug.class_name[DBG_PrilavelRpVList] = "PrilavelRpVList";
            PrilavelDebug.class_name[DBG_PrilavelRpContent] = "PrilavelRpContent";
            PrilavelDebug.class_name[DBG_PrilavelCeContent] = "PrilavelCeContent";

            // Indices 179 through 187 are named in this last group.
            PrilavelDebug.class_name[DBG_PrilavelFPP] = "PrilavelFPP";
            PrilavelDebug.class_name[DBG_PrilavelCCode] = "PrilavelCCode";
            PrilavelDebug.class_name[DBG_PrilavelPPara] = "PrilavelPPara";

            PrilavelDebug.class_name[DBG_PrilavelS7F23Send] = "PrilavelS7F23Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F24Response] = "PrilavelS7F24Response";
            PrilavelDebug.class_name[DBG_PrilavelS7F25Send] = "PrilavelS7F25Send";
            PrilavelDebug.class_name[DBG_PrilavelS7F28Response] = "PrilavelS7F28Response";
            PrilavelDebug.class_name[DBG_PrilavelS7F6Response] = "PrilavelS7F6Response";
            PrilavelDebug.class_name[DBG_PrilavelS7F26Response] = "PrilavelS7F26Response";
        }
    }


    /// <summary>
    /// Holds one decoded value in a field for each supported width. After ptr_to_value, only the
    /// fields matching the format code carry data, and the rest stay zero, false or empty.
    /// </summary>
    public class PrilavelPtrToData
    {
        public sbyte int_8;
        public byte uint_8;
        public Int16 int_16;
        public UInt16 uint_16;
        public Int32 int_32;
        public UInt32 uint_32;
        public Int64 int_64;
        public UInt64 uint_64;
        public float f_32;
        public double f_64;
        public bool b_bool;
        public String s_str;

        /// <summary>
        /// Leaves the fields at their CLR defaults, so s_str is null here, whereas ptr_to_value
        /// resets it to an empty string.
        /// </summary>
        public PrilavelPtrToData()
        {
        }

        /// <summary>
        /// Decodes immediately, so the pointer is read only while the object is being constructed.
        /// </summary>
        public PrilavelPtrToData(IntPtr ptr, int fmt) { ptr_to_value(ptr, fmt); }

        public void ptr_to_value(IntPtr ptr, int fmt)
        {
            // Every field is reset first, so a reused instance carries nothing over from an
            // earlier decode.
            int_8 = 0;
            uint_8 = 0;
            b_bool = false;
            int_16 = 0;
            uint_16 = 0;
            int_32 = 0;
            uint_32 = 0;
            int_64 = 0;
            uint_64 = 0;
            f_32 = 0;
            f_64 = 0;
            s_str = "";

            // A null pointer returns the all-default result without reading memory.
            if (ptr == IntPtr.Zero)
                return;

            // This one-byte buffer serves both the byte formats and BOOL.
            byte[] bytePtr = new byte[1];
            Int16[] shortPtr;
            Int32[] intPtr;
            Int64[] longPtr;
            float[] floatPtr;
            double[] doublePtr;

            // Each case label is a compile-time constant from PrilavelGemDefine, so those codes
            // must be distinct for this switch to compile.
            switch (fmt)
            {
                // S1 reads four bytes as one Int32 into int_32. Only the first of the two array
                // slots is filled.
                case PrilavelGemDefine.RP_TYPE_S1:
                    intPtr = new Int32[2];
                    System.Runtime.InteropServices.Marshal.Copy(ptr, intPtr, 0, 1);
                    int_32 = intPtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_B:
                case PrilavelGemDefine.RP_TYPE_U1:
                case PrilavelGemDefine.RP_TYPE_I1:
                    // U1 and B set both uint_8 and int_8 from the same byte, while I1 sets only
                    // int_8. A byte of 0xFF gives uint_8 255 and int_8 -1.
                    System.Runtime.InteropServices.Marshal.Copy(ptr, bytePtr, 0, 1);
                    if (fmt == PrilavelGemDefine.RP_TYPE_U1) uint_8 = bytePtr[0];
					if(fmt == PrilavelGemDefine.RP_TYPE_B){
						uint_8 = bytePtr[0];
						int_8 = (sbyte)uint_8;
					}
					else
	                    int_8 = (sbyte)bytePtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_BOOL:
                    System.Runtime.InteropServices.Marshal.Copy(ptr, bytePtr, 0, 1);
                    // Any nonzero byte counts as true, not only 1.
                    if (bytePtr[0] != 0)
                        b_bool = true;
                    break;
                case PrilavelGemDefine.RP_TYPE_S2:
                case PrilavelGemDefine.RP_TYPE_U2:
                    shortPtr = new Int16[1];
                    // Marshal.Copy copies raw bytes, so multi-byte values here and below are read
                    // in the machine's byte order.
                    System.Runtime.InteropServices.Marshal.Copy(ptr, shortPtr, 0, 1);
                    // U2 reuses the signed read and reinterprets the bits, so -1 becomes 65535.
                    if (fmt == PrilavelGemDefine.RP_TYPE_S2) int_16 = shortPtr[0];
                    else uint_16 = (UInt16)shortPtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_S4:
                case PrilavelGemDefine.RP_TYPE_U4:
                    intPtr = new Int32[1];
                    System.Runtime.InteropServices.Marshal.Copy(ptr, intPtr, 0, 1);
                    // U4 reinterprets the same way, so -1 becomes 4294967295.
                    if (fmt == PrilavelGemDefine.RP_TYPE_S4) int_32 = intPtr[0];
                    else uint_32 = (UInt32)intPtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_S8:
                case PrilavelGemDefine.RP_TYPE_U8:
                    longPtr = new Int64[1];
                    System.Runtime.InteropServices.Marshal.Copy(ptr, longPtr, 0, 1);
                    // U8 likewise turns -1 into 18446744073709551615.
                    if (fmt == PrilavelGemDefine.RP_TYPE_S8) int_64 = longPtr[0];
                    else uint_64 = (UInt64)longPtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_F4:
                    floatPtr = new float[1];
                    System.Runtime.InteropServices.Marshal.Copy(ptr, floatPtr, 0, 1);
                    f_32 = floatPtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_F8:
                    doublePtr = new double[1];
                    System.Runtime.InteropServices.Marshal.Copy(ptr, doublePtr, 0, 1);
                    f_64 = doublePtr[0];
                    break;
                case PrilavelGemDefine.RP_TYPE_A:
                case PrilavelGemDefine.RP_TYPE_J:
                    // A and J read a string starting at ptr itself, not at a pointer stored there.
                    // The string ends at the first zero byte.
                    s_str = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptr);
                    break;
                // An unknown format code leaves every field at its reset value.
                default:
                    break;
            }
        }
    }
}
