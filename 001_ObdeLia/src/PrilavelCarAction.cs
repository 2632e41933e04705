/*
 * Holds a carrier action request: an action name and its index, a carrier id, a port, an equipment
 * id and a growable list of PrilavelCarActionPara attributes. It is filled either by init_set plus
 * add_para, or by decode, which clears the object, unpacks a message through
 * dsh_lib.DshDecodeS3F17 into a TCACT_INFO and converts each attribute according to its index.
 * Names and indexes are translated by dsh_lib lookups, and default_capacity comes from
 * prilavel_api for the current eqid. Construction, Dispose and finalization are reported to
 * PrilavelDebug under id 5, and copy rebuilds a destination with fresh parameter objects.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelCarAction : IDisposable
    {
        /// <summary>
        /// Equipment id passed to GemGetDefaultCarCapacity; constructors without an eqid argument
        /// leave it 0, so their capacity lookup is made for equipment 0.
        /// </summary>
        public int eqid = 0;
        public string carid;
        public int default_capacity;
        public string caction;
        public int caction_index;
        public int port;
        /// <summary>
        /// Number of used entries in list; each add_para grows list by exactly one, and the loops
        /// in Dispose, clear, copy and get_attr_pos go by count rather than list.Length.
        /// </summary>
        public int count;
        public PrilavelCarActionPara[] list;

        private bool disposed = false;

        public PrilavelCarAction()
        {
            // eqid is still 0 at this point, so the capacity looked up is the one for equipment 0.
            default_capacity = prilavel_api.GemGetDefaultCarCapacity(eqid);
            this.new_up();
        }

        public PrilavelCarAction(string caction, string carid, int port)
        {
            // init_set also fills default_capacity, so these constructors need no separate lookup.
            this.init_set(caction, carid, port);
            this.new_up();
        }

        public PrilavelCarAction(int caction_index, string carid, int port)
        {
            this.init_set(caction_index, carid, port);
            this.new_up();
        }

        public PrilavelCarAction(int eqid)
        {
            this.eqid = eqid;
            default_capacity = prilavel_api.GemGetDefaultCarCapacity(eqid);
            this.new_up();
        }

        public PrilavelCarAction(int eqid, string caction, string carid, int port)
        {
            // eqid is set before init_set so that the capacity lookup inside it uses this
            // equipment rather than 0.
            this.eqid = eqid;
            this.init_set(caction, carid, port);
            this.new_up();
        }

        public PrilavelCarAction(int eqid, int caction_index, string carid, int port)
        {
            this.eqid = eqid;
            this.init_set(caction_index, carid, port);
            this.new_up();
        }

        ~PrilavelCarAction()
        {
            // Dispose calls GC.SuppressFinalize, so this normally runs only for objects never
            // disposed, and the disposed flag stops a second cleanup.
            this.Dispose();
            PrilavelDebug.OutLogN(5, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                // Each parameter is disposed, which releases its content and slot maps; the array
                // itself is kept, but count becomes 0 so later loops treat it as empty.
                for (int i = 0; i < count; ++i)
                {
                    list[i].Dispose();
                }
                count = 0;

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(5, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(5, 1);
        }

        public static void reset_count()
        {
            // The static helpers forward to PrilavelDebug with this class's id 5, so their
            // counters cover every PrilavelCarAction rather than one instance.
            PrilavelDebug.reset_trace_count(5);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(5, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            // Parameters are only cleared, which empties their maps, and the array is then shrunk
            // to length 0.
            for (int i = 0; i < count; ++i)
            {
                list[i].clear();
            }
            count = 0;
            Array.Resize<PrilavelCarActionPara>(ref list, 0);
        }

        public void init_set(string caction, string carid, int port)
        {
            this.caction = caction;
            // The name is turned into an index by dsh_lib and the index overload does the rest;
            // that overload never sets caction, so constructing by index leaves caction null.
            this.caction_index = dsh_lib.DshGetCaActionIndex(caction);
            this.init_set(this.caction_index, carid, port);
        }

        public void init_set(int caction_index, string carid, int port)
        {
            this.carid = carid;
            this.port = port;
            this.caction_index = caction_index;
            this.default_capacity = prilavel_api.GemGetDefaultCarCapacity(this.eqid);
        }

        /// <summary>
        /// Linear search that returns the first position whose attr_index matches, or -1 when none
        /// does or the list is empty; with indexes [2, 7] and attr_index 7 it returns 1.
        /// </summary>
        public int get_attr_pos(int attr_index)
        {
            for (int i = 0; i < count; ++i)
            {
                if (list[i].attr_index == attr_index) return i;
            }

            return -1;
        }

        /// <summary>
        /// Every add_para overload grows list by one, creates a new parameter and lets set_info
        /// store the value in the field chosen by the attribute index; the string-id overloads look
        /// up the index with DshGetCaAttrIdIndex, while the index overloads let set_info look up
        /// the name.
        /// </summary>
        public void add_para(string cattrid, int attrdata)
        {
            Array.Resize<PrilavelCarActionPara>(ref list, count + 1);
            int attr_index = dsh_lib.DshGetCaAttrIdIndex(cattrid);
            list[count] = new PrilavelCarActionPara();
            list[count++].set_info(cattrid, attr_index, attrdata);
        }
        public void add_para(string cattrid, string attrdata)
        {
            Array.Resize<PrilavelCarActionPara>(ref list, count + 1);
            int attr_index = dsh_lib.DshGetCaAttrIdIndex(cattrid);

            list[count] = new PrilavelCarActionPara();
            list[count++].set_info(cattrid, attr_index, attrdata);
        }

        public void add_para(int cattr_index, string attrdata)
        {
            Array.Resize<PrilavelCarActionPara>(ref list, count + 1);

            list[count] = new PrilavelCarActionPara();
            list[count++].set_info(cattr_index, attrdata);
        }

        public void add_para(int cattr_index, int attrdata)
        {
            Array.Resize<PrilavelCarActionPara>(ref list, count + 1);

            list[count] = new PrilavelCarActionPara();
            list[count++].set_info(cattr_index, attrdata);
        }

        /// <summary>
        /// Returns -1 when decoding fails and 0 otherwise; clearing first means earlier parameters
        /// never mix with the decoded ones.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            this.clear();
            TCACT_INFO tcact = new TCACT_INFO();
            int ret = dsh_lib.DshDecodeS3F17(ref smsg, ref tcact);
            // On a negative result the object is left already cleared.
            if (ret < 0) return -1;

            // A zero carspec becomes an empty string, so carid is never null after a successful
            // decode.
            if (tcact.carspec == IntPtr.Zero)
                this.carid = "";
            else
                this.carid = Marshal.PtrToStringAnsi(tcact.carspec);
            this.port = tcact.ptn;
            this.caction = Marshal.PtrToStringAnsi(tcact.caction);
            this.caction_index = tcact.action_index;
            int cp_count = tcact.cp_count;
            if (cp_count > 0)
            {
                // cp_list points to a native array of cp_count pointers, each to a TCACT_PARA; the
                // pointers are copied out first and then each one is marshalled into a struct.
                IntPtr[] pList = new IntPtr[cp_count];
                Marshal.Copy(tcact.cp_list, pList, 0, cp_count);

                for (int i = 0; i < cp_count; ++i)
                {
                    TCACT_PARA para = (TCACT_PARA)Marshal.PtrToStructure(pList[i], typeof(TCACT_PARA));
                    // Indexes 0, 1, 6 and 10 carry a pointer to an ANSI string; 2, 3, 4, 8 and 9
                    // carry the integer in the pointer value itself, hence the cast; any other
                    // index adds nothing.
                    switch (para.attr_index)
                    {
                        case 0:
                            this.add_para(para.attr_index, Marshal.PtrToStringAnsi(para.cattrdata));
                            break;
                        case 1:
                            this.add_para(para.attr_index, Marshal.PtrToStringAnsi(para.cattrdata));
                            break;
                        case 2:
                            this.add_para(para.attr_index, (int)para.cattrdata);
                            break;
                        case 3:
                            this.add_para(para.attr_index, (int)para.cattrdata);
                            break;
                        case 4:
                            this.add_para(para.attr_index, (int)para.cattrdata);
                            break;
                        case 5: //CONTENTSMAP,
                            // A zero pointer skips the attribute. Otherwise add_para(int, int)
                            // reaches set_info case 5, which ignores the number and gives the new
                            // parameter an empty content map, and the loop fills that map through
                            // list[count - 1], the entry just added. With count 2, pairs
                            // (lotid[0], substid[0]) and (lotid[1], substid[1]) are added.
                            if (para.cattrdata == IntPtr.Zero) break;
                            TCACT_CONTENT contents = (TCACT_CONTENT)Marshal.PtrToStructure(para.cattrdata, typeof(TCACT_CONTENT));
                            this.add_para(para.attr_index, contents.count);
                            if (contents.count > 0)
                            {
                                IntPtr[] lotid_list = new IntPtr[contents.count];
                                Marshal.Copy(contents.lotid, lotid_list, 0, contents.count);
                                IntPtr[] substid_list = new IntPtr[contents.count];
                                Marshal.Copy(contents.substid, substid_list, 0, contents.count);

                                for (int j = 0; j < contents.count; ++j)
                                {
                                    list[count - 1].content_map.add_info(Marshal.PtrToStringAnsi(lotid_list[j]), Marshal.PtrToStringAnsi(substid_list[j]));
                                }
                            }
                            break;
                        case 6:
                            this.add_para(para.attr_index, Marshal.PtrToStringAnsi(para.cattrdata));
                            break;
                        case 7: //SLOTMAP,
                            if (para.cattrdata == IntPtr.Zero) break;
                            // Handled like the content map, except that slot_list points to count
                            // native ints, which are copied directly and added one by one to the
                            // new slot map.
                            TCACT_SLOT_INFO slots = (TCACT_SLOT_INFO)Marshal.PtrToStructure(para.cattrdata, typeof(TCACT_SLOT_INFO));
                            this.add_para(para.attr_index, slots.count);

                            if (slots.count > 0)
                            {
                                int[] slot_list = new int[slots.count];
                                Marshal.Copy(slots.slot_list, slot_list, 0, slots.count);
                                for (int j = 0; j < slots.count; ++j)
                                    list[count - 1].slot_map.add_info(slot_list[j]);
                            }
                            break;
                        case 8:
                            this.add_para(para.attr_index, (int)para.cattrdata);
                            break;
                        case 9:
                            this.add_para(para.attr_index, (int)para.cattrdata);
                            break;
                        case 10:
                            this.add_para(para.attr_index, Marshal.PtrToStringAnsi(para.cattrdata));
                            break;
                    }

                }
            }

            // The native buffers in tcact are released only after every string and struct has been
            // copied into managed objects, so this call has to stay after the loop.
            dsh_lib.DshFreeTCACT_INFO(ref tcact);
            return 0;
        }

        /// <summary>
        /// Scalars and count are copied, dst.list is resized to the same length, and each slot gets
        /// a new parameter filled by PrilavelCarActionPara.copy, so dst shares no parameter objects
        /// with this one.
        /// </summary>
        public void copy(ref PrilavelCarAction dst)
        {
            dst.clear();
            dst.eqid = this.eqid;
            dst.carid = this.carid;
            dst.default_capacity = this.default_capacity;
            dst.caction = this.caction;
            dst.caction_index = this.caction_index;
            dst.port = this.port;
            dst.count = this.count;
            Array.Resize<PrilavelCarActionPara>(ref dst.list, count);

            for (int i = 0; i < count; ++i)
            {
                dst.list[i] = new PrilavelCarActionPara();
                list[i].copy(ref dst.list[i]);
            }
        }

        public static string get_action_name(int index)
        {
            // Maps an index back to its text through dsh_lib; the native string is copied into a
            // managed one, and a zero pointer gives null.
            IntPtr act_name = dsh_lib.DshGetCaActionName(index);

            return Marshal.PtrToStringAnsi(act_name);
        }

        public static string get_attr_name(int index)
        {
            IntPtr attr_name = dsh_lib.DshGetCaAttrName(index);

            return Marshal.PtrToStringAnsi(attr_name);
        }
    }
}
