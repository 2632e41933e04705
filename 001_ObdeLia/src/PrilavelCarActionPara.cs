/*
 * Stores one carrier action attribute: its name, its index, and a value that set_info places in
 * one of several typed fields chosen by the index, with content_map and slot_map holding the
 * list-valued attributes. The public set_info overloads supply whichever of name or index is
 * missing (names come from dsh_lib.DshGetCaAttrName) and funnel into one private set_info. The two
 * maps are created in the constructor, emptied by clear and disposed and nulled by Dispose, and
 * copy writes the fields into an existing destination. Lifecycle events are logged to
 * PrilavelDebug under id 6.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    public class PrilavelCarActionPara : IDisposable
    {
        public string attrid;
        public int attr_index;
        public PrilavelContentMap content_map; 
        public PrilavelSlotMap slot_map;
        public string objtype;
        public string objid;
        public int capacity;
        public int access_status;
        public int id_status;  //content verification flag
        public string location;
        public int map_status; //content map verification flag
        public int subst_count;
        public string usage;

        private bool disposed = false;

        public PrilavelCarActionPara()
        {
            content_map = new PrilavelContentMap();
            slot_map = new PrilavelSlotMap();
            this.new_up();
        }

        ~PrilavelCarActionPara()
        {
            this.Dispose();
            PrilavelDebug.OutLogN(6, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                // After the maps are disposed they are set to null, so later clear,
                // add_content_map and add_slot_map calls skip them.
                if (content_map != null)
                {
                    content_map.Dispose();
                    content_map = null;
                }
                if (slot_map != null)
                {
                    slot_map.Dispose();
                    slot_map = null;
                }

                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(6, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(6, 1);
        }

        public static void reset_count()
        {
            PrilavelDebug.reset_trace_count(6);
        }

        public static int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(6, ref nc, ref dc, ref fc);
        }

        public void clear()
        {
            if (content_map != null)
                content_map.clear();
            if (slot_map != null)
                slot_map.clear();
        }

        /// <summary>
        /// The string-id overloads trust the caller to pass an index that matches attrid; only the
        /// index-only overloads look the name up.
        /// </summary>
        public void set_info(string attrid, int attr_index, string attrdata)
        {
            this.set_info(attrid, attr_index, attrdata, 0);
        }

        public void set_info(string attrid, int attr_index, int attrdata)
        {
            this.set_info(attrid, attr_index, "", attrdata);
        }
        public void set_info(int attr_index, int int_attr)
        {
            IntPtr pAttr = dsh_lib.DshGetCaAttrName(attr_index);
            string attrid = Marshal.PtrToStringAnsi(pAttr);
            this.set_info(attrid, attr_index, "", int_attr);
        }

        public void set_info(int attr_index, string attr_data)
        {
            IntPtr pAttr = dsh_lib.DshGetCaAttrName(attr_index);
            string attrid = Marshal.PtrToStringAnsi(pAttr);
            this.set_info(attrid, attr_index, attr_data, 0);
        }

        /// <summary>
        /// Only the field for attr_index changes and the others keep earlier values; the string
        /// argument is used for 0, 1, 6 and 10 and the int for 2, 3, 4, 8 and 9, so set_info(3, 1)
        /// stores 1 in access_status. Other indexes only record attrid and attr_index.
        /// </summary>
        private void set_info(string attrid, int attr_index, string str_attr, int int_attr)
        {
            this.attrid = attrid;
            this.attr_index = attr_index;

            //attr_index:0~10
            switch (attr_index)
            {
                case 0:
                    this.objtype = str_attr;
                    break;
                case 1:
                    this.objid = str_attr;
                    break;
                case 2:
                    this.capacity = int_attr;
                    break;
                case 3:
                    this.access_status = int_attr;
                    break;
                case 4:
                    this.id_status = int_attr;
                    break;
                case 5:
                    // The current map is replaced by a new empty one, so its entries are gone;
                    // callers such as decode add entries afterwards.
                    this.content_map = new PrilavelContentMap();
                    break;
                case 6:
                    this.location = str_attr;
                    break;
                case 7:
                    this.slot_map = new PrilavelSlotMap();
                    break;
                case 8:
                    this.map_status = int_attr;
                    break;
                case 9:
                    this.subst_count = int_attr;
                    break;
                case 10:
                    this.usage = str_attr;
                    break;
            }
        }

        public void add_content_map(string lotid, string substid)
        {
            // Returns without adding when the map is null, as it is after Dispose.
            if (content_map == null) return;
            this.content_map.add_info(lotid, substid);
        }

        public void add_slot_map(int slotid)
        {
            if (slot_map == null) return;
            this.slot_map.add_info(slotid);
        }

        public void copy(ref PrilavelCarActionPara dst)
        {
            dst.clear();
            dst.attrid = this.attrid;
            dst.attr_index = this.attr_index;
            dst.objtype = this.objtype;
            dst.objid = this.objid;
            dst.capacity = this.capacity;
            dst.access_status = this.access_status;
            dst.id_status = this.id_status;
            dst.location = this.location;
            dst.map_status = this.map_status;
            dst.subst_count = this.subst_count;
            dst.usage = this.usage;

            // Map entries are copied one by one into dst's own maps, so the two objects do not
            // share a map.
            this.content_map.copy(ref dst.content_map);
            this.slot_map.copy(ref dst.slot_map);
        }
    }
}
