/*
 * Wraps a native equipment-communication API (prilavel_api) and its helper library (dsh_lib) in
 * managed classes for trace definitions, decoded trace-data samples and variables. PrilavelTrace
 * keeps one trace definition and registers, reads, enables or deletes it through the API.
 * DshTraceData decodes one trace-data report and uses its own PrilavelTrace to learn the SVID
 * order and group size, producing a flat list of PrilavelV_Value entries whose list-format values
 * nest through PrilavelV_ValueList. DshV caches one variable's definition and its value buffers.
 * Unmanaged buffers come from the COM task allocator and are freed by whichever object holds the
 * pointer. Each class counts constructions, disposals and finalizations in PrilavelDebug under its
 * own numeric key.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;


namespace ObdeLia
{
    /// <summary>
    /// Holds one trace definition. The calls must run in this order: first set_id or alloc_id,
    /// because both run init, which wipes the parameters and the SVID list. Then set_parameter and
    /// add_svid, then SetTraceInfo to push the definition to the API. The instance methods pass
    /// eqid as the equipment selector.
    /// </summary>
    public class PrilavelTrace : IDisposable
    {
        public int eqid = 0;

        public string traceid = "";
        public string name;
        public int state = 0;

        public string dsper;
        public int dsper_time;
        public int total_sample;
        public int group_size;
        public int svid_count;
        public UInt32[] svid_list;

        /// <summary>
        /// Set to -1 by init and filled by GemAllocTrInfo through ref; nothing else in this class
        /// reads it.
        /// </summary>
        int index = 0;
        private bool disposed = false;

        /// <summary>
        /// Runs only for objects that were never disposed, because Dispose suppresses finalization.
        /// Such an object therefore logs 0 from the Dispose call and then -1 here.
        /// </summary>
        ~PrilavelTrace()
        {
            Dispose();
            PrilavelDebug.OutLogN(174, -1);
        }
        /// <summary>
        /// Holds no unmanaged memory, so disposal only empties the SVID list. The disposed flag
        /// makes any later call a no-op, which keeps the 0 log entry to one per object.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                clear();

                GC.SuppressFinalize(this);
                this.disposed = true;

                PrilavelDebug.OutLogN(174, 0);
            }

        }

        /// <summary>
        /// Each constructor ends in new_up, which logs 1 under key 174. Together with the 0 from
        /// Dispose and the -1 from the finalizer, these entries feed the counters that reset_count
        /// and get_trace_count expose for this class.
        /// </summary>
        public PrilavelTrace() { new_up(); }
        public PrilavelTrace(string traceid) { this.traceid = traceid; new_up(); }
        public PrilavelTrace(int eqid) { this.eqid = eqid; new_up(); }
        public PrilavelTrace(int eqid, string traceid) { this.traceid = traceid; this.eqid = eqid; new_up(); }

        void new_up()
        {
            PrilavelDebug.OutLogN(174, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(174);
        }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(174, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Leaves svid_list as an empty array rather than null, so svid_list.Length and svid_count
        /// agree afterwards.
        /// </summary>
        public void clear()
        {
            svid_count = 0;
            Array.Resize(ref svid_list, 0);
        }

        /// <summary>
        /// Resets every definition field, including name and traceid, but leaves eqid alone, so an
        /// object stays bound to its equipment across set_id, alloc_id and get_info.
        /// </summary>
        void init()
        {
            this.traceid = this.name = this.dsper = "";
            this.state = this.dsper_time = this.total_sample = this.group_size = this.svid_count = 0;

            clear();

            index = -1;
        }
        public void set_id(string traceid)
        {
            init();

            this.traceid = traceid;
        }

        /// <summary>
        /// Splits a count into four fields using divisors 100, 6000 and 360000. For example, 366123
        /// gives ms=23, sec=3661%60=1, min=61%60=1 and hour=1, so the string is "01010123".
        /// </summary>
        public void set_parameter(int dsper_bin, int total_sample, int group_size)
        {
            int ms = dsper_bin % 100;
            int sec = (dsper_bin / 100) % 60;
            int min = (dsper_bin / 6000) % 60;
            int hour = (dsper_bin / 360000);
            string dsper;

            // D2 is a minimum width, so an hour value of 100 or more yields a string longer than
            // eight characters.
            dsper = String.Format("{0:D2}", hour) + String.Format("{0:D2}", min) + String.Format("{0:D2}", sec) + String.Format("{0:D2}", ms);

            set_parameter(dsper, total_sample, group_size);
        }
        /// <summary>
        /// Stores the string as given and lets the library derive dsper_time from it. Nothing here
        /// checks the format.
        /// </summary>
        public void set_parameter(string dsper, int total_sample, int group_size)
        {
            this.dsper = dsper;
            this.dsper_time = dsh_lib.DshDsperToBin(dsper);
            this.total_sample = total_sample;
            this.group_size = group_size;
        }

        /// <summary>
        /// Grows the array by one slot per call and keeps call order without checking for
        /// duplicates. That order matters: DshTraceData.decode pairs entry i of each group with
        /// svid_list[i].
        /// </summary>
        public void add_svid(UInt32 svid)
        {
            Array.Resize(ref svid_list, svid_count + 1);
            svid_list[svid_count++] = svid;
        }
        

        /// <summary>
        /// Re-registers the current traceid. Because the overload below calls init first, any
        /// parameters or SVIDs already set on this object are discarded.
        /// </summary>
        public int alloc_id()
        {
            return alloc_id(traceid);
        }
        public int alloc_id(string traceid)
        {
            init();

            this.traceid = traceid;

            // The API fills index through ref. A negative result is collapsed to -1, and name is
            // copied from traceid only when the call succeeds.
            int ret = prilavel_api.GemAllocTrInfo(eqid, this.traceid, ref index);
            if (ret < 0) return -1;
            name = traceid;
            return ret;
        }

        /// <summary>
        /// Builds a native TTRACE_INFO from the fields, sends it with GemSetTrInfo and frees it
        /// afterwards. Returns 0 on success or the negative code from preparation or the API.
        /// </summary>
        public int SetTraceInfo()
        {

            TTRACE_INFO info = new TTRACE_INFO();
            int ret = set_prepare(ref info);
            if (ret < 0) return ret;
            ret = prilavel_api.GemSetTrInfo(eqid, ref info);
            dsh_lib.DshFreeTTRACE_INFO(ref info);
            if (ret < 0) return ret;
            return 0;
        }

        /// <summary>
        /// Rejects the definition with -1 when traceid is blank or svid_count, total_sample or
        /// group_size is zero. After that check, the SVIDs are written slot by slot into the native
        /// structure.
        /// </summary>
        int set_prepare(ref TTRACE_INFO info)
        {
            if (traceid.Trim() == "" || svid_count == 0 || total_sample == 0 || group_size == 0)
                return -1;
            dsh_lib.DshInitTTRACE_INFO(ref info, traceid, dsper, total_sample, group_size, svid_count);
            for (int i = 0; i < svid_count; i++)
            {
                if (dsh_lib.DshPutTTRACE_INFO(ref info, i, svid_list[i]) < 0) return -1;
            }
            // dsper_time is recomputed from dsper at this point, so a dsper_time value assigned
            // directly on the object is never sent.
            info.dsper_time = dsh_lib.DshDsperToBin(dsper);

            return 0;
        }

        /* Trace ID 로 Trace Data 읽기 */
        public int GetTraceInfo()
        {
            return GetTraceInfo(traceid);
        }
        public int GetTraceInfo(string traceid)
        {
            return get_info(traceid);
        }

        /// <summary>
        /// Resets the object, records trid as both traceid and name, then fetches the definition
        /// and copies it in through set_info. The native structure is freed only after set_info has
        /// copied out of it.
        /// </summary>
        private int get_info(string trid)
        {
            init();

            this.traceid = this.name = trid;
            if (traceid.Trim() == "") return -1;

            TTRACE_INFO info = new TTRACE_INFO();

            if (traceid.Trim() == "") return -1;


            int ret;
            ret = prilavel_api.GemGetTrInfo(eqid, traceid, ref info);
            if (ret < 0) return -1;

            /* Trace Info 저장 */
            ret = set_info(ref info);

            /* Trace Info 해제 */
            dsh_lib.DshFreeTTRACE_INFO(ref info);

            return ret;
        }
        /// <summary>
        /// Copies every field from the native structure before it checks the SVID count. With zero
        /// SVIDs the scalar fields are therefore already overwritten when it returns -1.
        /// </summary>
        private int set_info(ref TTRACE_INFO info)
        {
            this.traceid = Marshal.PtrToStringAnsi(info.trid);
            this.dsper = Marshal.PtrToStringAnsi(info.dsper);
            this.dsper_time = info.dsper_time;
            this.total_sample = info.totsmp;
            this.group_size = info.repgsz;

            /* Trace Info 저장 */
            this.svid_count = info.svid_count;

            if (svid_count == 0) return -1;

            this.svid_list = new UInt32[svid_count];
            int[] list = new int[svid_count];

            // Marshal.Copy has no UInt32 overload, so the IDs go through int. The unchecked cast
            // keeps the bits unchanged: an int of -1 becomes 4294967295.
            Marshal.Copy(info.svid_list, list, 0, this.svid_count);
            for (int i = 0; i < this.svid_count; i++)
            {
                this.svid_list[i] = (UInt32)list[i];
            }

            return 0;
        }

        public int enable()
        {
            return prilavel_api.GemEnableTrace(eqid, traceid);
        }
        /// <summary>
        /// Deletes the stored traceid through the API but keeps the local fields, so the object can
        /// be registered again with SetTraceInfo.
        /// </summary>
        public int delete()
        {
            return delete(traceid);
        }
        public int delete(string traceid)
        {
            return prilavel_api.GemDelTrInfo(eqid, traceid);
        }
        /// <summary>
        /// Unlike get_info, this does not call init first. name and eqid stay as they were, and on
        /// a decode failure every field keeps its old value.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            TTRACE_INFO info = new TTRACE_INFO();
            if (dsh_lib.DshDecodeS2F23(ref smsg, ref info) < 0) return -1;
            int ret = set_info(ref info);
            dsh_lib.DshFreeTTRACE_INFO(ref info);
            return ret;
        }
        public int get_id_count(int eqid)
        {
            this.eqid = eqid;
            return get_id_count();
        }
        /// <summary>
        /// Maps a negative API result to 0, so a caller cannot tell an error apart from an empty
        /// trace table.
        /// </summary>
        public int get_id_count()
        {
            int num = prilavel_api.GemGetTraceCount(eqid);
            if (num < 0) num = 0;
            return num;
        }

        /// <summary>
        /// GemGetTrList hands back a native list pointer; only a 0 result passes it to
        /// StoreText_DLIST, whose result is then returned. A nonzero API result is returned
        /// unchanged.
        /// </summary>
        public int get_id_list(string[] id_list, string[] name_list, int list_size)
        {
            IntPtr sbintPtr = new IntPtr();
            int ret = prilavel_api.GemGetTrList(eqid, ref sbintPtr);
            if (ret == 0)
            {
                ret = PrilavelIdList.StoreText_DLIST(sbintPtr, id_list, name_list, list_size);
            }
            return ret;
        }
        /// <summary>
        /// Copies every public definition field and a private copy of the SVIDs into dst. index and
        /// the disposed flag are not copied.
        /// </summary>
        public void copy(ref PrilavelTrace dst)
        {
            dst.eqid = this.eqid;
            dst.traceid = this.traceid;
            dst.state = this.state;
            dst.name = this.name;
            dst.dsper = this.dsper;
            dst.dsper_time = this.dsper_time;
            dst.total_sample = this.total_sample;
            dst.group_size = this.group_size;
            dst.svid_count = this.svid_count;
            // Array.Resize allocates when dst.svid_list is null and shrinks or grows it otherwise,
            // so the loop below always has exactly svid_count slots.
            Array.Resize(ref dst.svid_list, dst.svid_count);
            for (int i = 0; i < this.svid_count; i++)
            {
                dst.svid_list[i] = this.svid_list[i];
            }
        }
    }


    /// <summary>
    /// Holds one decoded trace-data sample: its trace ID, sample number, time and one
    /// PrilavelV_Value per reported value. A private PrilavelTrace supplies the definition needed
    /// to interpret the report.
    /// </summary>
    public class DshTraceData : IDisposable
    {
        public int eqid = 0;

        public string traceid; /* Trace ID*/
        public int sample_no;        /* sample number */
        public string sample_time;   /* Sample Date Time*/
        public int count;
        public PrilavelV_Value[] list;

        /// <summary>
        /// Owned by this object and disposed with it. decode reloads it with the definition of
        /// whichever trace the report names.
        /// </summary>
        public PrilavelTrace trace_class;
        /// <summary>
        /// Number of SVIDs per group in the last decoded definition. The number of entries in list
        /// is count, which is vid_count times the group size after a successful decode.
        /// </summary>
        public int vid_count;


        private bool disposed = false;

        ~DshTraceData()
        {
            Dispose();
            PrilavelDebug.OutLogN(175, -1);
        }
        /// <summary>
        /// Disposes every entry and the owned trace object, so entries added through
        /// add_data(PrilavelV_Value) must not be disposed by their caller as well.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                for (int i=0; i < count; i++) list[i].Dispose();
                count = 0;
                Array.Resize<PrilavelV_Value>(ref list, count);

                if (trace_class != null) trace_class.Dispose();
                trace_class = null;

                GC.SuppressFinalize(this);
                this.disposed = true;

                PrilavelDebug.OutLogN(175, 0);
            }

        }

        /// <summary>
        /// Every constructor creates the owned trace object. Only the int overload sets eqid, so
        /// the other two leave it at 0 for the API lookups in decode.
        /// </summary>
        public DshTraceData() {trace_class = new PrilavelTrace(); new_up(); }
        public DshTraceData(int eqid) { this.eqid = eqid; trace_class = new PrilavelTrace(); new_up(); }
        public DshTraceData(string trace_id, int sample_no, string sample_time) { trace_class = new PrilavelTrace(); set_trace_info(trace_id, sample_no, sample_time); new_up(); }

        void new_up()
        {
            PrilavelDebug.OutLogN(175, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(175);
        }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(175, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// free releases each entry's value buffer before emptying the array, whereas clear only
        /// drops the array references.
        /// </summary>
        public void free()
        {
            for (int i = 0; i < count; i++) list[i].free();
            clear();
        }

        public void clear()
        {
            count = 0;
            Array.Resize<PrilavelV_Value>(ref list, 0);
        }

        public void set_trace_info(string trace_id, int sample_no, string sample_time)
        {
            this.traceid = trace_id;
            this.sample_no = sample_no;
            this.sample_time = sample_time;
        }
        /// <summary>
        /// value is passed to the PrilavelV_Value constructor, which copies it, so the caller keeps
        /// ownership of its own buffer.
        /// </summary>
        public void add_data(UInt32 vid, int format, int size, IntPtr value)
        {
            Array.Resize<PrilavelV_Value>(ref list, count + 1);
            list[count++] = new PrilavelV_Value(vid, format, size, value);
        }
        public void add_data(UInt32 vid, string value)
        {
            if (value == null) value = "";
            Array.Resize<PrilavelV_Value>(ref list, count + 1);
            list[count++] = new PrilavelV_Value(vid, value);
        }
        /// <summary>
        /// Stores the node itself rather than a copy; this object then owns it and disposes it in
        /// Dispose.
        /// </summary>
        public void add_data(PrilavelV_Value class_sv)
        {
            Array.Resize<PrilavelV_Value>(ref list, count + 1);
            list[count++] = class_sv;
        }

        /// <summary>
        /// Decodes the report, then looks up the trace's definition through the API to learn the
        /// SVID order and group size. Values are read in group-major order, and any failure
        /// disposes the whole object. Returns 0 or more on success and a negative value otherwise.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            free();

            TTRACE_DATA sinfo = new TTRACE_DATA();
            int sysrc = dsh_lib.DshDecodeS6F1(ref smsg, ref sinfo);

            /* Check Result */
            if (sysrc == 0)
            {
                /* save the trace id */
                this.traceid = Marshal.PtrToStringAnsi(sinfo.trid);

                // A failed decode disposes the object and sets trace_class to null, so the owned
                // trace object is recreated here for the next decode.
                if (trace_class == null) trace_class = new PrilavelTrace(eqid);

                /* Get Additional Trace Info from API */
                sysrc = trace_class.GetTraceInfo(traceid);
                if (sysrc >= 0)
                {
                    // The local count is the number of values in the report. The field count grows
                    // separately through add_data.
                    int vid_count = (this.vid_count = trace_class.svid_count);
                    int count = sinfo.count;
                    this.sample_no = sinfo.smpln;
                    this.sample_time = Marshal.PtrToStringAnsi(sinfo.stime);

                    // Expects one value per SVID per group. For example, 3 SVIDs with a group size
                    // of 2 must report exactly 6 values; any other total sets the result to -1.
                    if (count == (vid_count * trace_class.group_size))
                    {
                        if (count > 0)
                        {
                            IntPtr[] list_svptr = new IntPtr[count];
                            Marshal.Copy(sinfo.sv_list, list_svptr, 0, count);
                            for (int j = 0; j < trace_class.group_size && sysrc >= 0; j++)
                            {
                                for (int i = 0; i < vid_count; i++)
                                {
                                    // Values are laid out group by group. With vid_count=3, the
                                    // value for group j=1 and SVID i=2 sits at 1*3+2=5.
                                    int num = j * vid_count + i;

                                    TTRACE_SV sttinfo = (TTRACE_SV)Marshal.PtrToStructure(list_svptr[num], typeof(TTRACE_SV));

                                    // Scalar and array values are copied out of the native report
                                    // into a new entry tagged with the definition's SVID, not with
                                    // any ID carried in the report.
                                    if (sttinfo.format != PRILAVEL_FMT.MESSAGE)
                                    {
                                        add_data(trace_class.svid_list[i], sttinfo.format, sttinfo.asize, sttinfo.sv);
                                    }
                                    else
                                    {
                                        // A list-format value becomes a node whose size is 1 and
                                        // whose count starts as the reported element count.
                                        // decode_trace_L_data then fills its children and may
                                        // lower that count.
                                        PrilavelV_Value class_data = new PrilavelV_Value();
                                        class_data.format = sttinfo.format;
                                        class_data.size = 1;
                                        class_data.count = sttinfo.asize;
                                        sysrc = decode_trace_L_data(class_data, trace_class.svid_list[i], sttinfo);
                                        if (sysrc < 0)
                                        {
                                            // This break leaves the inner loop, and the outer
                                            // loop stops too because its condition checks sysrc.
                                            break;
                                        }
                                        add_data(class_data);
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        sysrc = -1;
                    }
                }
                /* Free */
                dsh_lib.DshFreeTTRACE_DATA(ref sinfo);

                // On any failure the object is disposed: list emptied, trace_class released and
                // the disposed flag set. A later Dispose does nothing, while decode can still run
                // again.
                if (sysrc < 0)
                {
                    Dispose();

                }
            }


            return sysrc;
        }

        /* list type data */
        int decode_trace_L_data(PrilavelV_Value class_vval, UInt32 vid, TTRACE_SV tinfo)
        {
            // Fills a list-format node from the report, recursing into nested list elements.
            // Returns -1 when the definition of vid is not list-format or when a nested element
            // fails.
            int sysrc = 0;
            class_vval.vid = vid;

            // The variable definition supplies the element IDs, because the report carries only
            // the element values.
            DshSV class_sv = new DshSV(vid);
            if (class_sv.format != PRILAVEL_FMT.MESSAGE)
            {
                sysrc = -1;
            }

            // The element count from the variable definition replaces the count the caller took
            // from the report, but never exceeds it.
            int count = class_vval.count = Math.Min(class_sv.list_vcount, tinfo.asize);
            if (count > 0)
            {
                // Only the first count element IDs are copied, matching the capped element count.
                UInt32[] list_vid = new UInt32[count];
                for (int i = 0; i < count; i++)
                {
                    list_vid[i] = class_sv.list_vid_list[i];
                }

                IntPtr[] list_svptr = new IntPtr[count];
                // For a list-format value, sv points to an array of pointers, each of which points
                // to one element's TTRACE_SV.
                Marshal.Copy(tinfo.sv, list_svptr, 0, count);

                class_vval.v_L_list = new PrilavelV_ValueList();
                class_vval.v_L_list.count = count;
                class_vval.v_L_list.list = new PrilavelV_Value[count];

                for (int i = 0; i < count; i++)
                {
                    // Each element is handled like a top-level value: scalars and arrays are
                    // copied, and list-format elements recurse with their own element ID.
                    TTRACE_SV ttinfo1 = (TTRACE_SV)Marshal.PtrToStructure(list_svptr[i], typeof(TTRACE_SV));
                    if (ttinfo1.format != PRILAVEL_FMT.MESSAGE)
                    {
                        class_vval.v_L_list.list[i] = new PrilavelV_Value(list_vid[i], ttinfo1.format, ttinfo1.asize, ttinfo1.sv);
                    }
                    else
                    {
                        class_vval.v_L_list.list[i] = new PrilavelV_Value();
                        class_vval.v_L_list.list[i].vid = list_vid[i];
                        class_vval.v_L_list.list[i].format = ttinfo1.format;
                        class_vval.v_L_list.list[i].size = 1;
                        class_vval.v_L_list.list[i].count = ttinfo1.asize;
                        // After a failing nested element the loop stops, and the remaining slots
                        // stay null. PrilavelV_ValueList.Dispose skips null entries.
                        sysrc = decode_trace_L_data(class_vval.v_L_list.list[i], list_vid[i], ttinfo1);
                        if (sysrc < 0)
                        {
                            break;
                        }
                    }

                }
            }

            // The PrilavelSV is only needed for its element ID list and is disposed on every path.
            class_sv.Dispose();

            return sysrc;
        }


    }

    /// <summary>
    /// Caches one variable's definition as returned by the API: format, sizes, value, nominal and
    /// limit buffers, CE lists, the element IDs of a list-format variable, and a limit object.
    /// Setters push values to the API and getters refresh the cached value from it. All operations
    /// return -1 when valid is false.
    /// </summary>
    public class DshV : IDisposable
    {
        public int eqid = 0;

        public UInt32 id = 0;
        public string name;
        public bool valid = false;

        public int format = 0;
        public int size = 0;
        public  int max_size = 1;
        public  int min_size = 1;
        /// <summary>
        /// The four pointers are COM task-allocator buffers owned by this object. free releases
        /// them, and each replacement frees the previous buffer first.
        /// </summary>
        public IntPtr value = IntPtr.Zero;
        public IntPtr nominal = IntPtr.Zero;
        public IntPtr max_value = IntPtr.Zero;
        public IntPtr min_value = IntPtr.Zero;
        public string units = "";

        public DshLimit limit;

        public int ce_count;
        public string[] cename_list;
        public UInt32[] ceid_list;

        public int lmt_state = 0;

        public int c_limitid = 0;

        /// <summary>
        /// Element count of a list-format variable. It is reset to 0 by init_info and filled only
        /// when the variable's format is MESSAGE.
        /// </summary>
        public int list_vcount;
        public UInt32[] list_vid_list;
        public string[] list_vname_list;

        public int lmt_dir = 0;

        private bool disposed = false;

        ~DshV()
        {
            Dispose();
            PrilavelDebug.OutLogN(176, -1);
        }
        /// <summary>
        /// Releases the four value buffers once; the flag keeps a second call from freeing them
        /// again.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                free();

                GC.SuppressFinalize(this);
                this.disposed = true;

                PrilavelDebug.OutLogN(176, 0);
            }

        }
        

        public DshV() { new_up(); }
        public DshV(UInt32 vid) { init_info(vid); new_up(); }
        public DshV(int eqid) { this.eqid = eqid; new_up(); }
        public DshV(int eqid, UInt32 vid) { this.eqid = eqid; init_info(vid); new_up(); }

        void new_up()
        {
            PrilavelDebug.OutLogN(176, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(176);
        }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(176, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            free();
        }
        /// <summary>
        /// Loads the definition of vid and copies every native pointer into managed memory before
        /// DshFreeTV_INFO releases the native structure. valid records whether the API call
        /// succeeded, and the API's return code is passed back.
        /// </summary>
        int init_info(UInt32 vid)
        {
            list_vcount = 0;
            id = vid;

            int ret;
            TV_INFO info = new TV_INFO();
            ret = prilavel_api.GemGetVInfo(eqid, this.id, ref info);
            if (ret >= 0)
            {
                name = Marshal.PtrToStringAnsi(info.name);
                format = info.format;
                size = info.asize;
                max_size = info.max_asize;
                min_size = info.min_asize;
                // Each buffer is a fresh copy of the native data sized for size units of format,
                // so it survives the native structure being freed below.
                value = DshLib.PtrToFormatData(info.val, format, size); 
                nominal = DshLib.PtrToFormatData(info.nominal, format, size);
                max_value = DshLib.PtrToFormatData(info.max, format, size);
                min_value = DshLib.PtrToFormatData(info.min, format, size);


                // Non-list variables get a limit object only when the definition reports at least
                // one limit ID. List-format variables instead load their element IDs.
                if (format != PRILAVEL_FMT.MESSAGE)
                {
                    if (info.limitid_count > 0)
                    {
                        limit = new DshLimit(eqid, this.id);
                    }
                    else
                    {
                        limit = null;
                    }
                }
                else
                {
                    // The element IDs are fetched into a fixed 4096-entry buffer, and only the
                    // positive count the API returns is kept.
                    UInt32[] id_list = new UInt32[4096];
                    ret = prilavel_api.GemGetVListVid(eqid, this.id, id_list, 4096);
                    if (ret > 0)
                    {
                        list_vcount = ret;

                        list_vid_list = new UInt32[ret];
                        // The element name array is sized here but left with null entries.
                        list_vname_list = new string[ret];

                        for (int i = 0; i < ret; i++)
                        {
                            list_vid_list[i] = id_list[i];
                        }
                    }
                }
                ce_count = info.ce_count;
                if (ce_count > 0)
                {
                    this.ceid_list = new UInt32[ce_count];
                    this.cename_list = new string[ce_count];

                    int[] list = new int[ce_count];

                    // The CE IDs arrive as an int array and are cast to UInt32 with their bits
                    // unchanged. Names are read through an array of string pointers.
                    Marshal.Copy(info.ceid, list, 0, ce_count);

                    IntPtr[] list_name = new IntPtr[ce_count];
                    Marshal.Copy(info.ce_name, list_name, 0, ce_count);
                    for (int i = 0; i < ce_count; i++)
                    {
                        ceid_list[i] = (UInt32)list[i];
                        cename_list[i] = Marshal.PtrToStringAnsi(list_name[i]);
                    }
                }

                this.units = Marshal.PtrToStringAnsi(info.units);

                dsh_lib.DshFreeTV_INFO(ref info);

                valid = true;
            }
            else
            {
                valid = false;
            }

            return ret;
        }

        /// <summary>
        /// Frees the current buffers before loading the new definition, so the old pointers are not
        /// overwritten while still allocated.
        /// </summary>
        public int set_id(UInt32 vid)
        {
            free();
            return init_info(vid);
        }

        public void free()
        {
            value = free_value(value);
            nominal = free_value(nominal);
            max_value = free_value(max_value);
            min_value = free_value(min_value);
        }

        /// <summary>
        /// Returns IntPtr.Zero so that callers write `x = free_value(x)`; this keeps a stale
        /// pointer from being freed twice.
        /// </summary>
        IntPtr free_value(IntPtr data)
        {
            if (data == IntPtr.Zero) return data;
            Marshal.FreeCoTaskMem(data);
            return IntPtr.Zero;
        }

        /// <summary>
        /// Takes ownership of val. On success it becomes the cached value and the old buffer is
        /// freed; on failure or when the object is invalid it is freed here. Callers must pass a
        /// freshly allocated CoTaskMem buffer that they do not keep.
        /// </summary>
        int set_value(IntPtr val, int size)
        {
            int sysrc = 0;
            if (valid)
            {
                sysrc = prilavel_api.GemSetVVal(eqid, id, val, size);
                if (sysrc == 0)
                {
                    value = free_value(value);

                    value = val;
                    this.size = size;
                }
            }
            else
            {
                sysrc = -1;
            }
            if (sysrc < 0) if (val != IntPtr.Zero) Marshal.FreeCoTaskMem(val);
            return sysrc;
        }

        /// <summary>
        /// Copies the caller's buffer through PtrToFormatData, so the caller keeps ownership of
        /// val. The size is 0 for a null pointer, the string length for TEXT, and 1 otherwise.
        /// </summary>
        public int set_value(IntPtr val)
        {
            if (!valid) return -1;

            int size = 1;
            if (val == IntPtr.Zero)
            {
                size = 0;
            }
            else
            {
                if (this.format == PRILAVEL_FMT.TEXT)
                {
                    string v = Marshal.PtrToStringAnsi(val);
                    // For a TEXT variable holding "ABC" the size is 3; the terminator is not
                    // counted.
                    size = v.Length; ;
                }
            }

            return set_value(DshLib.PtrToFormatData(val, this.format, size), size);
        }

        /// <summary>
        /// Runs the library's format check for a 1-byte value before storing. The value is widened
        /// to Int16 before conversion, and the new buffer is handed to the private setter, which
        /// takes ownership of it.
        /// </summary>
        public int set_value(SByte val)
        {
            if (DshLib.num_format_check(this.format, 1) != 0) return -1;
            return set_value(DshLib.DataToPtr((Int16)val), 1);
        }


        public int set_value(Byte val)
        {
            if (DshLib.num_format_check(this.format, 1) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        /// <summary>
        /// Requires TF format, maps true and false to 1 and 0, and goes through the Byte overload,
        /// so the 1-byte format check also applies.
        /// </summary>
        public int set_value(bool val)
        {
            if (!valid || this.format != PRILAVEL_FMT.TF) return -1;
            byte v = 0;
            if (val == true) v = 1;
            return set_value(v);
        }

        /// <summary>
        /// The numeric setters pass the type's byte width to the format check and store one unit; a
        /// nonzero check result returns -1 without calling the API.
        /// </summary>
        public int set_value(Int16 val)
        {
            if (DshLib.num_format_check(this.format, 2) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(UInt16 val)
        {
            if (DshLib.num_format_check(this.format, 2) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(Int32 val)
        {
            if (DshLib.num_format_check(this.format, 4) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(UInt32 val)
        {
            if (DshLib.num_format_check(this.format, 4) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(Int64 val)
        {
            if (DshLib.num_format_check(this.format, 8) != 0) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        /// <summary>
        /// The unchecked cast keeps the bits: UInt64.MaxValue is stored as the Int64 value -1.
        /// </summary>
        public int set_value(UInt64 val)
        {
            if (DshLib.num_format_check(this.format, 8) != 0) return -1;
            return set_value(DshLib.DataToPtr(unchecked((Int64)val)), 1);
        }

        public int set_value(Single val)
        {
            if (!valid || this.format != PRILAVEL_FMT.F4) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        public int set_value(Double val)
        {
            if (!valid || this.format != PRILAVEL_FMT.F8) return -1;
            return set_value(DshLib.DataToPtr(val), 1);
        }

        /// <summary>
        /// Accepts TEXT or FILE variables and treats null as "". The ANSI copy is owned by the
        /// private setter from here on, and the size is the character count.
        /// </summary>
        public int set_value(string val)
        {
            if (!valid || (this.format != PRILAVEL_FMT.TEXT && this.format != PRILAVEL_FMT.FILE)) return -1;
            if (val == null) val = "";
            IntPtr intptr = Marshal.StringToCoTaskMemAnsi(val);
            return set_value(intptr, val.Length);
        }
        /// <summary>
        /// On success the definition is reloaded so that size and the buffers reflect the new array
        /// size. Failures return the API code unchanged.
        /// </summary>
        public int resize_array(int new_asize)
        {
            if (!valid)
            {
                return -1;
            }
            int sysrc = prilavel_api.GemResizeVArray(eqid, this.id, new_asize);
            if (sysrc == 0)
            {
                init_info(this.id);
            }
            return sysrc;
        }

        /// <summary>
        /// Unlike resize_array, this does not check valid before calling the API. On success it
        /// reloads the definition so that list_vcount and list_vid_list follow the new size.
        /// </summary>
        public int resize_L_VidList(int new_size)
        {
            int sysrc = prilavel_api.GemResizeVVidList(eqid, this.id, new_size);
            if (sysrc == 0)
            {
                init_info(this.id);
            }
            return sysrc;
        }

        /// <summary>
        /// These overloads change the element list through the API without touching list_vid_list;
        /// call refresh to see the new IDs.
        /// </summary>
        public int set_L_VidList(UInt32[] vid_list, int size)
        {
            return prilavel_api.GemSetVVidListAll(eqid, this.id, vid_list, size);
        }
        public int set_L_VidList(IntPtr vid_list, int size)
        {
            return prilavel_api.GemSetVVidListAll(eqid, this.id, vid_list, size);
        }
        public int set_L_VidList(UInt32 vid, int pos)
        {
            return prilavel_api.GemSetVVidList(eqid, this.id, vid, pos);
        }


        /// <summary>
        /// Frees the buffers only when the previous load succeeded, then loads the definition for
        /// the current id again.
        /// </summary>
        public int refresh()
        {
            if (valid)
            {
                free();
            }

            return init_info(this.id);
        }

        /// <summary>
        /// Allocates size units of the format's unit size, fills them from the API and makes that
        /// buffer the cached value. Returns the number of valid bytes; on any failure the buffer is
        /// freed and -1 is returned.
        /// </summary>
        int get_value(int size)
        {
            int sysrc;
            int ret_size = 0;
            int unit_size = DshLib.GetFormatUnitSize(this.format);

            if (valid)
            {
                if (this.format != PRILAVEL_FMT.TEXT)
                {
                    if (DshLib.num_format_check(this.format, unit_size, true) != 0) return -1;
                }

                IntPtr data = Marshal.AllocCoTaskMem(size * unit_size);
                sysrc = prilavel_api.GemGetVVal(eqid, this.id, data, ref ret_size);
                if (sysrc == 0)
                {
                    value = free_value(value);

                    value = data;
                    this.size = ret_size;

                    if (this.format == PRILAVEL_FMT.TEXT)
                    {
                        // Counts the terminator for text, so "HELLO" gives 6. For other formats
                        // the result is unit size times units, so three I4 units give 12.
                        sysrc = ret_size + 1;
                    }
                    else
                    {
                        sysrc = unit_size * ret_size;
                    }
                }
                else
                {
                    Marshal.FreeCoTaskMem(data);
                    sysrc = -1;
                }
            }
            else
            {
                sysrc = -1;
            }
            return sysrc;
        }

        /// <summary>
        /// Refetches the value and copies as many bytes as get_value(int) reports into val, so the
        /// caller's buffer must hold that many. Returns 0 without fetching when no value is cached.
        /// </summary>
        public int get_value(IntPtr val)
        {
            if (!valid) return -1;
            if (val == IntPtr.Zero) return -1;
            if (value == IntPtr.Zero) return 0;
            int size = this.size;
            if (this.format == PRILAVEL_FMT.TEXT) size = max_size + 1;
            int sysrc = get_value(size);
            if (sysrc <= 0) return sysrc;
            DshLib.CopyMemory(val, value, (uint)sysrc);
            return sysrc;
        }

        /// <summary>
        /// Each typed getter first sets its output to its zero value, fetches through
        /// get_value(int) with the requested unit count, then decodes the cached buffer by format.
        /// On failure the output stays zero or false.
        /// </summary>
        public int get_value(ref bool val)
        {
            val = false;
            int sysrc = get_value(1);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.b_bool;
            }

            return sysrc;
        }

        public int get_value(ref SByte val)
        {
            val = 0;
            int sysrc = get_value(1);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.int_8;
            }
            return sysrc;
        }

        public int get_value(ref Byte val)
        {
            val = 0;
            int sysrc = get_value(1);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.uint_8;
            }
            return sysrc;
        }

        public int get_value(ref Int16 val)
        {
            val = 0;
            int sysrc = get_value(2);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.int_16;
            }
            return sysrc;
        }

        public int get_value(ref UInt16 val)
        {
            val = 0;
            int sysrc = get_value(2);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.uint_16;
            }
            return sysrc;
        }

        public int get_value(ref Int32 val)
        {
            val = 0;
            int sysrc = get_value(4);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.int_32;
            }
            return sysrc;
        }

        public int get_value(ref UInt32 val)
        {
            val = 0;
            int sysrc = get_value(4);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.uint_32;
            }
            return sysrc;
        }

        public int get_value(ref Int64 val)
        {
            val = 0;
            int sysrc = get_value(8);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.int_64;
            }
            return sysrc;
        }

        public int get_value(ref UInt64 val)
        {
            val = 0;
            int sysrc = get_value(8);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.uint_64;
            }
            return sysrc;
        }

        public int get_value(ref Single val)
        {
            val = 0;
            int sysrc = get_value(4);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.f_32;
            }
            return sysrc;
        }

        public int get_value(ref Double val)
        {
            val = 0;
            int sysrc = get_value(8);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.f_64;
            }
            return sysrc;
        }

        /// <summary>
        /// Only TEXT variables are read. The buffer is sized for max_size characters plus a
        /// terminator, and val is left unchanged on failure.
        /// </summary>
        public int get_value(ref string val)
        {
            int sysrc = 0;
            if (this.format != PRILAVEL_FMT.TEXT) return -1;
            int size = max_size + 1;
            sysrc = get_value(size);
            if (sysrc >= 0)
            {
                PrilavelPtrToData ptr_to_data = new PrilavelPtrToData();
                ptr_to_data.ptr_to_value(this.value, this.format);
                val = ptr_to_data.s_str;
            }
            return sysrc;
        }


        /// <summary>
        /// Asks the API to check a candidate value without storing it, then frees the temporary
        /// buffer. The current cached size is passed as the length.
        /// </summary>
        int do_check_value(IntPtr val)
        {
            int sysrc = prilavel_api.GemCheckVVal(eqid, id, val, size);
            Marshal.FreeCoTaskMem(val);
            return sysrc;
        }

        /// <summary>
        /// The caller keeps ownership of val here; unlike the typed overloads, nothing is freed.
        /// </summary>
        public int check_value(IntPtr val)
        {
            if (!valid) return -1;
            return prilavel_api.GemCheckVVal(eqid, id, val, size);
        }

        public int check_value(SByte val)
        {
            if (!valid || this.format != PRILAVEL_FMT.I1) return -1;
            return do_check_value(DshLib.DataToPtr((Int16)val));
        }

        public int check_value(Byte val)
        {
            if (!valid || this.format != PRILAVEL_FMT.U1) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(bool val)
        {
            if (!valid || this.format != PRILAVEL_FMT.TF) return -1;
            byte v = 0;
            if (val == true) v = 1;
            return do_check_value(DshLib.DataToPtr(v));
        }

        public int check_value(Int16 val)
        {
            if (!valid || this.format != PRILAVEL_FMT.I2) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(UInt16 val)
        {
            // Accepts both U2 and I2 variables.
            if (!valid || (this.format != PRILAVEL_FMT.U2 && this.format !=PRILAVEL_FMT.I2)) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(Int32 val)
        {
            if (!valid || this.format != PRILAVEL_FMT.I4) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(UInt32 val)
        {
            if (!valid || this.format != PRILAVEL_FMT.U4) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(Int64 val)
        {
            if (!valid || this.format != PRILAVEL_FMT.I8) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(UInt64 val)
        {
            if (!valid || this.format != PRILAVEL_FMT.U8) return -1;
            return do_check_value(DshLib.DataToPtr(unchecked((Int64)val)));
        }

        public int check_value(Single val)
        {
            if (!valid || this.format != PRILAVEL_FMT.F4) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        public int check_value(Double val)
        {
            if (!valid || this.format != PRILAVEL_FMT.F8) return -1;
            return do_check_value(DshLib.DataToPtr(val));
        }

        /// <summary>
        /// Checks a string against TEXT or FILE variables. The ANSI copy is freed after the check,
        /// and the character count serves as the length.
        /// </summary>
        public int check_value(string val)
        {
            if (!valid || (this.format != PRILAVEL_FMT.TEXT && this.format != PRILAVEL_FMT.FILE)) return -1;
            int sysrc;
            if (val == null) val = "";
            IntPtr intp = Marshal.StringToCoTaskMemAnsi(val);
            sysrc = prilavel_api.GemCheckVVal(eqid, id, intp, val.Length);
            Marshal.FreeCoTaskMem(intp);
            return sysrc;
        }

        public int get_id_count(int eqid)
        {
            this.eqid = eqid;
            return get_id_count();
        }
        /// <summary>
        /// Maps a negative API result to 0, so a caller cannot tell an error apart from an empty
        /// variable table.
        /// </summary>
        public int get_id_count()
        {
            int num = prilavel_api.GemGetVCount(eqid);
            if (num < 0) num = 0;
            return num;
        }

        /// <summary>
        /// GemGetVList hands back a native list pointer; only a 0 result passes it to
        /// StoreBIN_DLIST, whose result is returned.
        /// </summary>
        public int get_id_list(UInt32[] id_list, string[] name_list, int list_size)
        {
            IntPtr sbintPtr = new IntPtr();
            int ret = prilavel_api.GemGetVList(eqid, ref sbintPtr);
            if (ret == 0)
            {
                ret = PrilavelIdList.StoreBIN_DLIST(sbintPtr, id_list, name_list, list_size);
            }
            return ret;
        }
    }

    /// <summary>
    /// One decoded or constructed value: an ID, a format, a unit count and a COM task-allocator
    /// buffer owned by this node. List-format values keep their elements in v_L_list, and count
    /// holds the element count.
    /// </summary>
    public class PrilavelV_Value : IDisposable
    {
        public UInt32 vid;    /* Value ID */
        public int format;  /* Value Format */
        public int size;    /* Unit Count */
        public IntPtr value;  /* Real Value */
        /// <summary>
        /// Element count for list-format values; decode_trace_L_data sets it to the number of
        /// elements actually filled.
        /// </summary>
        public int count;
        public PrilavelV_ValueList v_L_list;

        public bool dbg = false;

        private bool disposed = false;

        ~PrilavelV_Value()
        {
            Dispose();
            PrilavelDebug.OutLogN(177, -1);
        }
        /// <summary>
        /// Disposes the child list before freeing this node's buffer, so a nested value tree is
        /// released from the top down.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                if (v_L_list != null) v_L_list.Dispose();
                v_L_list = null;

                free();

                GC.SuppressFinalize(this);
                this.disposed = true;

                PrilavelDebug.OutLogN(177, 0);
            }

        }

        /// <summary>
        /// Every constructor creates an empty child list, so v_L_list is not null unless it has
        /// been disposed.
        /// </summary>
        public PrilavelV_Value() { v_L_list = new PrilavelV_ValueList(); new_up(); }
        public PrilavelV_Value(UInt32 vid, int format, int size, IntPtr value) { v_L_list = new PrilavelV_ValueList(); set_v_info(vid, format, size, value); new_up(); }
        public PrilavelV_Value(UInt32 vid, string value) { v_L_list = new PrilavelV_ValueList(); if (value == null) value = ""; set_v_info(vid, value); new_up(); }

        void new_up()
        {
            PrilavelDebug.OutLogN(177, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(177);
        }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(177, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Replaces the child list with a new one whose slots are all null, and records asize in
        /// this node's count. The new list's own count stays 0.
        /// </summary>
        public void resize_v_L_list(int asize)
        {
            v_L_list = new PrilavelV_ValueList();
            v_L_list.list = new PrilavelV_Value[asize];
            count = asize;
        }
        /// <summary>
        /// Frees any previous buffer before storing a copy of value, so reusing a node does not
        /// leak the old buffer.
        /// </summary>
        void set_v_info(UInt32 vid, int format, int size, IntPtr value)
        {
            free();
            this.vid = vid;
            this.format = format;
            this.size = size;
            this.value = DshLib.PtrToFormatData(value, format, size);   /* Create Buffer and Copy */
        }
        /// <summary>
        /// Stores the buffer from DshLib.m_alostr directly as value. free later releases it with
        /// FreeCoTaskMem.
        /// </summary>
        void set_v_info(UInt32 vid, string value)
        {
            if (value == null) value = "";
            IntPtr data = DshLib.m_alostr(value);
            this.vid = vid;
            this.format = PRILAVEL_FMT.TEXT;
            this.size = value.Length;
            this.value = data;
        }

        /// <summary>
        /// Resets value to IntPtr.Zero after freeing, so free and Dispose may both run without
        /// freeing the buffer twice.
        /// </summary>
        public void free()
        {
            if (this.value != IntPtr.Zero)
            {
                Marshal.FreeCoTaskMem(this.value);
                this.value = IntPtr.Zero;
            }
        }
    }

    /// <summary>
    /// An owning array of value nodes, used as the children of a list-format PrilavelV_Value. Only
    /// the first count slots are treated as live.
    /// </summary>
    public class PrilavelV_ValueList : IDisposable
    {
        public int eqid;
        public int count;
        public PrilavelV_Value[] list;

        private bool disposed = false;

        ~PrilavelV_ValueList()
        {
            Dispose();
            PrilavelDebug.OutLogN(178, -1);
        }
        /// <summary>
        /// Disposes each live entry. Each entry's own disposed flag keeps its child list from being
        /// released twice.
        /// </summary>
        public void Dispose()
        {
            if (!this.disposed)
            {
                for (int i = 0; i < count; i++)
                {
                    // Slots left null by an interrupted nested decode are skipped.
                    if (list[i] == null) continue;
                    if (list[i].format == PRILAVEL_FMT.MESSAGE)
                    {
                        list[i].v_L_list?.Dispose();
                    }
                    list[i].Dispose();
                }
                count = 0;
                Array.Resize<PrilavelV_Value>(ref list, 0);

                GC.SuppressFinalize(this);
                this.disposed = true;

                PrilavelDebug.OutLogN(178, 0);
            }

        }

        public PrilavelV_ValueList() { new_up(); }
        public PrilavelV_ValueList(int eqid) { this.eqid = eqid; new_up(); }

        void new_up()
        {
            PrilavelDebug.OutLogN(178, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(178);
        }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(178, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Frees each entry's value buffer and empties the array without disposing the entries
        /// themselves.
        /// </summary>
        public void clear()
        {
            for (int i = 0; i < count; i++) list[i].free();
            count = 0;
            Array.Resize<PrilavelV_Value>(ref list, 0);
        }
        /// <summary>
        /// Appends a node built from a copy of value and returns its index, so the first call
        /// returns 0.
        /// </summary>
        public int add_v_info(UInt32 vid, int format, int size, IntPtr value)
        {
            Array.Resize<PrilavelV_Value>(ref list, count + 1);
            list[count++] = new PrilavelV_Value(vid, format, size, value);
            return count - 1;
        }


    }
}
