/*
 * Holds one carrier's attributes and slots in managed fields and moves them to and from the
 * equipment library chosen by eqid. get and get_info read a native TCAR_INFO from prilavel_api,
 * copy its strings and slot pointers into fields and slot_list, and free the native struct. set
 * goes the other way: it builds a TCAR_INFO through dsh_lib from the fields and the used slots,
 * sends it, then frees it. The single-field setters change a field only after the library call
 * returns a non-negative result. Construction, Dispose and the finalizer each log under this
 * class's trace id through PrilavelDebug, and reset_count and get_trace_count work on those
 * counters.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
//--------------------------------------------------------------------
//  CAR : Carrier
//--------------------------------------------------------------------

    public class DshCar : IDisposable
    {
        public string   carid;
        public int      state;
        public string   name;
        public int      capacity;
        public string   usage;
        public int      map_status;
        public int      id_status;
        public int      acc_status;
        public string   location;
        public int      slot_count;
        /// <summary>
        /// Its length is at least capacity after setup_slot, clear and init_set, but only the first
        /// slot_count entries are read by set, copy and Dispose.
        /// </summary>
        public PrilavelCarSlot []slot_list;
        public int      eqid;
        /// <summary>
        /// Set true only by a successful alloc_id or get_info, and reset to false by init.
        /// </summary>
        public bool     valid;
        
        private bool disposed = false;

        public DshCar() {
            eqid = 0;
            valid = false;
            // setup_slot runs while eqid is still 0, so capacity is the library default for
            // equipment 0.
            setup_slot();
            new_up ();
        }

        public DshCar(string carid) {
            eqid = 0;
            valid = false;
            setup_slot();
            this.carid = carid;
            new_up ();
        }

        public DshCar(int eqid) {
            // eqid is assigned before setup_slot, so the default capacity is read for this
            // equipment.
            this.eqid = eqid;
            valid = false;
            setup_slot();
            new_up ();
        }

        public DshCar(int eqid, string carid) {
            this.eqid = eqid;
            valid = false;
            setup_slot();
            this.carid = carid;
            new_up ();
        }

        ~DshCar() {
            Dispose();
            PrilavelDebug.OutLogN(4, -1);
        }

        public void Dispose() {
            if (!disposed) {
                // Only the used slots are disposed; slot_count is then zeroed so later slot loops
                // see nothing, and the disposed flag makes a second call do nothing.
                for (int i = 0; i < slot_count; i++) {
                    slot_list[i].Dispose();
                }
                slot_count = 0;
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(4, 0);
            }
        }

        private void new_up() {
            PrilavelDebug.OutLogN(4, 1);
        }

        public static void reset_count() {
            PrilavelDebug.reset_trace_count(4);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc) {
            return PrilavelDebug.get_trace_count(4, ref nc, ref dc, ref fc);
        }


        private void setup_slot() {
            capacity = prilavel_api.GemGetDefaultCarCapacity(eqid);
            // Array.Resize keeps existing entries up to the new length and creates the array when
            // slot_list is still null, as on first construction.
            Array.Resize<PrilavelCarSlot> (ref slot_list, capacity);
        }
        
        public void init_set(string carid, int capacity, string usage, int map_status, 
                            int id_status, int acc_status, string location) {
            // init already calls clear and setup_slot, so capacity is back at the library default
            // before the caller's value is weighed.
            clear();
            init();
            this.carid = carid;
            // A positive capacity can only grow the array; e.g. with a default of 25, a capacity
            // of 13 keeps 25, 50 gives 50, and 0 or a negative value keeps the default.
            if (capacity > 0) {
                if (this.capacity < capacity) {
                    Array.Resize<PrilavelCarSlot> (ref slot_list, capacity);
                    this.capacity = capacity;
                }
            }
            this.usage     = usage;
            this.map_status= map_status;
            this.id_status = id_status;
            this.acc_status= acc_status;
            this.location  = location;
        }

        public void clear() {
            // Drops the count without disposing the slots; the array keeps capacity entries.
            slot_count = 0;
            Array.Resize<PrilavelCarSlot> (ref slot_list, capacity);
        }

        public int alloc_id() {
            return alloc_id(carid);
        }

        /// <summary>
        /// On a non-negative result both carid and name take the given id and valid becomes true;
        /// on failure the fields stay as they were and the result is returned unchanged.
        /// </summary>
        public int alloc_id(string carid) {
            int rack = 0;
            int ret = prilavel_api.GemAllocCarInfo(eqid, carid, ref rack);
            if (ret >= 0) {
                this.carid = this.name = carid;
                this.valid = true;
            }
            return ret;
        }

        public void set_id(string carid) {
            init();
            this.carid = carid;
        }

        private void init() {
            clear();
            // The order matters: clear first, then blank the id and name, then setup_slot re-reads
            // the default capacity for eqid, which may shrink or grow the array.
            this.carid = this.name = "";
            this.valid = false;
            setup_slot();
        }

        /// <summary>
        /// Stores a copy of the slot, not the caller's object, and grows the array to at least
        /// slot_count+1, never below capacity.
        /// </summary>
        public void add(PrilavelCarSlot sinfo) {
            Array.Resize<PrilavelCarSlot>(ref slot_list, Math.Max(capacity, slot_count+1));
            // The post-increment stores at index slot_count and then advances it; e.g. with
            // capacity 25 and 25 slots held, the array grows to 26 before the 26th slot is stored.
            slot_list[slot_count++] = new PrilavelCarSlot(sinfo.id, sinfo.substid,
                                                        sinfo.mid, sinfo.location);
        }


        public int set() {
            // A null or empty carid returns -1 before any native struct is made.
            if (carid == null || carid == "") return(-1);
            TCAR_INFO cinfo = new TCAR_INFO();
            // The native info is sized from slot_count, and each slot is built in a temporary
            // TSLOT_INFO, put into cinfo and freed right after.
            dsh_lib.DshInitCarInfo(ref cinfo, carid, usage, map_status, id_status, 
                acc_status, location, slot_count);
            if (slot_count > 0) {
                for (int i = 0; i < slot_count; i++) {
                    TSLOT_INFO sinfo = new TSLOT_INFO();
                    dsh_lib.DshInitCarSlotInfo(ref sinfo, slot_list[i].id, 
                        slot_list[i].mid, slot_list[i].substid, slot_list[i].location);
                    dsh_lib.DshPutCarSlotInfo(ref cinfo, ref sinfo);
                    dsh_lib.DshFreeTSLOT_INFO(ref sinfo);
                }
            }
            // Capacity goes in a separate call whose result does not change ret, and cinfo is
            // freed whether or not the send succeeded.
            int ret = prilavel_api.GemSetCarInfo(eqid, ref cinfo);
            prilavel_api.GemSetCarCapacity(eqid, carid, capacity);
            dsh_lib.DshFreeTCAR_INFO(ref cinfo);
            return(ret);
        }

        public int get() {
            return get_info(carid);
        }

        public int get(string carid) {
            // init runs before carid is assigned because init blanks carid.
            init();
            this.carid = carid;
            return get();
        }

        private int get_info(string carid) {
            // Only an empty string is rejected here; clear empties the slots before the query, so
            // a failed query leaves slot_count at 0 and valid as it was.
            if (carid == "") return(-1);
            clear();
            TCAR_INFO cinfo = new TCAR_INFO();
            int ret = prilavel_api.GemGetCarInfo(eqid, carid, ref cinfo);
            if (ret < 0) return(-1);

            state = cinfo.state;
            // capacity comes from the library, but slot_list is not resized here; add grows it as
            // slots arrive.
            capacity = cinfo.capacity;
            usage = Marshal.PtrToStringAnsi (cinfo.usage);
            map_status = cinfo.map_status;
            id_status = cinfo.id_status;
            acc_status = cinfo.acc_status;
            location = Marshal.PtrToStringAnsi (cinfo.location);

            // The native slot_list is an array of n pointers; they are copied out first, then each
            // is marshalled to a TSLOT_INFO and its strings to managed strings.
            int n = cinfo.slot_count;
            if (n > 0) {
                IntPtr[] ptr = new IntPtr [n];
                Marshal.Copy (cinfo.slot_list, ptr, 0, n);
                for (int i = 0; i < n; i++) {
                    TSLOT_INFO sinfo = new TSLOT_INFO();
                    sinfo = (TSLOT_INFO)Marshal.PtrToStructure (ptr[i], typeof(TSLOT_INFO));
                    PrilavelCarSlot sdata = new PrilavelCarSlot(sinfo.slotid, 
                            Marshal.PtrToStringAnsi (sinfo.substid), 
                            Marshal.PtrToStringAnsi (sinfo.mid), 
                            Marshal.PtrToStringAnsi (sinfo.substloc));
                    // add copies the slot again, so sdata itself is not kept.
                    this.add(sdata);
                }
            }

            // The native struct is freed only after every string has been copied out of it.
            dsh_lib.DshFreeTCAR_INFO(ref cinfo);
            this.valid = true;
            return(0);
        }

        public int set_id_status(int st) {
            // Each setter turns the library result into 0 or -1 and changes the local field only
            // on success.
            if (prilavel_api.GemSetCarIdStatus(eqid, carid, st) >= 0) {
                id_status = st;
                return(0);
            } else return(-1);
        }

        public int set_map_status(int st) {
            if (prilavel_api.GemSetCarMapStatus(eqid, carid, st) >= 0) {
                map_status = st;
                return(0);
            } else return(-1);
        }

        public int set_acc_status(int st) {
            if (prilavel_api.GemSetCarAccessStatus(eqid, carid, st) >= 0) {
                acc_status = st;
                return(0);
            } else return(-1);
        }

        public int set_state(int st) {
            if (prilavel_api.GemSetCarState(eqid, carid, st) >= 0) {
                state = st;
                return(0);
            } else return(-1);
        }

        public int set_location(string location) {
            if (prilavel_api.GemSetCarLocation(eqid, carid, location) >= 0) {
                this.location = location;
                return(0);
            } else return(-1);
        }

        public int set_usage(string usage) {
            if (prilavel_api.GemSetCarUsage(eqid, carid, usage) >= 0) {
                this.usage = usage;
                return(0);
            } else return(-1);
        }

        public int delete() {
            return delete(carid);
        }

        public int delete(string carid) {
            // Deletes the given id in the library and leaves this object's fields untouched.
            if (carid == "") return(-1);
            return(prilavel_api.GemDelCarInfo(eqid, carid));
        }




        public int get_id_count(int eqid) {
            // This overload also changes eqid for every later call on this object.
            this.eqid = eqid;
            return get_id_count();
        }

        public int get_id_count() {
            int count = prilavel_api.GemGetCarCount(eqid);
            // A negative library count is reported as 0.
            if (count < 0) count = 0;
            return(count);
        }

        public int get_id_list(string []id_list, string[] name_list, 
            int list_size) {
            IntPtr dlist = new IntPtr();
            // The caller's arrays are filled only when GemGetCarList returns exactly 0; any other
            // result is passed back as it is.
            int ret = prilavel_api.GemGetCarList(eqid, ref dlist);
            if (ret == 0) {
                ret = PrilavelIdList.StoreText_DLIST(dlist, id_list, name_list, 
                list_size);
            }
            return(ret);
        }

        public void copy(ref DshCar dst) {
            // dst is reset through init, the scalar fields are copied, and each slot is appended
            // with add, which stores new slot objects in dst.
            dst.init();
            dst.eqid = this.eqid;
            dst.carid = dst.name = this.carid;
            dst.capacity = this.capacity;
            dst.id_status = this.id_status;
            dst.location = this.location;
            dst.usage = this.usage;
            dst.state = this.state;
            dst.acc_status = this.acc_status;
            for (int i = 0; i < this.slot_count; i++) {
                dst.add (this.slot_list[i]);
            }
        }

        public int set_car_slot(int slotid, string substid, string mid, string loc) {
            // Appends at slot_count and refuses only once slot_count has reached capacity.
            if (this.slot_count >= this.capacity) return(-1);
            this.slot_list[this.slot_count++] = new PrilavelCarSlot(slotid,
                                        substid, mid, loc);
            return(0);
        }

        public int set_car_slot(int index, int slotid, string substid, string mid, 
                                 string loc) {
            // The index is checked only against capacity, and slot_count goes up by one on every
            // success, whatever the index.
            if (index >= this.capacity) return(-1);
            this.slot_list[index] = new PrilavelCarSlot(slotid, substid, mid, loc);
            this.slot_count = this.slot_count + 1;
            return(0);
        }
        
    }

}
