/*
 * A test window for one equipment's data variables, driven through a single DshDV object bound to
 * eqid. On load it fetches the id and name lists, fills the combo box with the names and shows the
 * selected variable's value. Each button first calls get_id, which points dv_class at the selected
 * id. The button then reads or writes one attribute (value, nominal, min, max, units, format,
 * size, linked id list) and writes the outcome through OutLog. The array and list buttons send
 * generated test sequences and a fixed set of ids. A grid form can be opened from here, with its
 * button kept disabled until message 3009 arrives.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ObdeLia;

namespace PrinoRix {
    public class formDV : Form {
        /// <summary>
        /// Filled together by get_id_list. Index i of id_list, name_list and cbId's items all refer
        /// to the same variable, so the combo's SelectedIndex is used directly as an index into
        /// these arrays.
        /// </summary>
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private const int MAX_ID = 4096;
        /// <summary>
        /// Equals uint.MaxValue. get_id returns it to mean that no usable id is selected, and
        /// refresh_val tests for it.
        /// </summary>
        public const uint UNDEFID = 4294967295;    //#define UNDEFID  0xffffffff

        private const int MAX_ARRAY_SIZE = 256;
        /// <summary>
        /// Starts at 256, but btnChangeSize overwrites it with 100 before each resize, so that is
        /// the size actually requested.
        /// </summary>
        private int new_asize = MAX_ARRAY_SIZE;
        

        /// <summary>
        /// Must be set before the form loads. Load passes it to the DshDV constructor, and closing
        /// uses it to index formid.fDV and reset_form_info.
        /// </summary>
        public int eqid;
        private formMain fm;
        private formDgv f_dgv = null;
        
        private int id_count;
        /// <summary>
        /// Shared by every handler. Its properties describe whichever id was last passed to set_id,
        /// so handlers call get_id before reading them.
        /// </summary>
        private DshDV dv_class;

        private IContainer components = null;
        
        internal Button btnGetAll;
        internal Button btnQuit;
        internal Button btnGetUnits;
        internal Button btnCheckVal;
        internal Button btnGetArraySize;
        internal Button btnGetMax;
        internal Button btnGetFormat;
        internal Button btnGetMin;
        internal Button btnGetName;
        internal Button btnGetNominal;
        internal Button btnGetVal;
        internal Button btnSetVal;
        internal Button btnGetList;
        internal TextBox txtVal;
        internal Label label2;
        internal ComboBox cbId;
        internal Label label1;
        internal Button btnShowDgv;
        private Label label4;
        private TextBox txtListSize;
        private Label label3;
        private TextBox txtVidCount;
        internal Button btnVidListSizeZero;
        internal Button btnSetListOne;
        internal Button btnSetListAll;
        internal Button btnVidListSize;
        internal Button btnChangeSizeZero;
        internal Button btnChangeSize;
        internal Button btnSetArrayVal;
        internal Button btnGetArrayVal;
        
        public formDV() {
            InitializeComponent();
        }

        private void formDV_Load(object sender, EventArgs e) {
            // The form is placed at the top of the screen, just to the right of the main form.
            fm = formMain.fm;
            this.Top = 0;
            this.Left = fm.Left + fm.Width;

            dv_class = new DshDV(eqid);
            // Returns how many entries were written, capped at MAX_ID. Only the first id_count
            // slots of each array are meaningful.
            id_count = dv_class.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0) {
                for (int i = 0; i < id_count; i ++) {
                    cbId.Items.Add(name_list[i]);
                }
                // Setting the index raises SelectedIndexChanged, which already runs refresh_val
                // once. The call below repeats it, and on an empty list it returns early because
                // SelectedIndex stays at -1.
                cbId.SelectedIndex = 0;
            }
            refresh_val();

        }

        private void formDV_FormClosing(object sender, FormClosingEventArgs e) {
		    // Releases this form's slot and re-enables the main form's opener button, so the main
		    // form can open a new instance for the same eqid.
		    formid.fDV[eqid] = null;
            fm.btnDv.Enabled = true;
            post_closing();
            class_form_info.reset_form_info(eqid, 2);
        }

        private void btnQuit_Click(object sender, EventArgs e) {
            this.Close();
        }


        private void OutLog(string str) {
            DshLog.log(str + "\n");
        }

        /// <summary>
        /// Returns UNDEFID with no selection, without calling set_id, so dv_class.valid still
        /// reflects the previously set id. Otherwise it binds dv_class to the selected id and logs
        /// either the id and name or an invalid marker. Handlers test dv_class.valid rather than
        /// the returned value.
        /// </summary>
        private uint get_id() {
            if (cbId.SelectedIndex < 0) return UNDEFID;
            uint id = id_list[cbId.SelectedIndex];
            dv_class.set_id(id);
            if (!dv_class.valid) {
                OutLog("!! dvid invalid");
                return UNDEFID;
            }
            OutLog("** dvid = " + id + " " + name_list[cbId.SelectedIndex]);
            return id;
        }

        private void btnGetList_Click(object sender, EventArgs e) {
            OutLog("----- DVID List -----");
            uint dvid = get_id();

            // Refills id_list and name_list in place and logs every entry, but cbId's items are
            // not rebuilt. Later selections still index into the refreshed arrays.
            int iCount = dv_class.get_id_list(id_list, name_list, MAX_ID);
            for (int i = 0; i < iCount; i++) {
                // LeftPad widths 3 and 5 keep the columns aligned. For example, entry 2 with id 42
                // is logged as the index padded to 3 characters, then ". = ", then the id padded
                // to 5, then the name.
                OutLog("   " + DshLib.LeftPad(i.ToString(),3) + ". = " + 
                    DshLib.LeftPad(id_list[i].ToString(), 5) + " " + name_list[i] + "\n");
            }
        }

        private void btnGetAll_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            disp_v_info.disp_DshDV(ref dv_class);
        }

        private void btnGetName_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            OutLog("    vname = " + dv_class.name);
        }

        private void btnSetVal_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            string value_str = txtVal.Text;
            // The text is converted to a buffer in the variable's own format. That buffer is
            // released with FreeCoTaskMem below on both the success and error paths, so this
            // handler owns it.
            IntPtr pv = DshLib.StringToFormatData(value_str, dv_class.format);
            if (dv_class.set_value(pv) < 0) OutLog("  !! set error");
            else OutLog("  set OK");
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pv);
        }

        private void btnGetVal_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            // Shows the value twice: first as a generic pointer-to-string conversion here, then
            // through the typed get_value overload in get_value_by_format. The linked id list is
            // printed in between when list_vcount is positive.
            string ptr_to_str = DshLib.ptr_to_string(dv_class.value, dv_class.format);
            OutLog("    value   = " + ptr_to_str);
            if (dv_class.list_vcount > 0) {
                OutLog("      - LIST items - v count = " + dv_class.list_vcount.ToString());
                disp_v_info.disp_linked_var(eqid, dv_class.list_vcount,
                    dv_class.list_vid_list, 0);
            }
            get_value_by_format();
        }
        
        /// <summary>
        /// Picks the get_value overload whose ref type matches the variable's format. F_B and F_U1
        /// both read a byte, F_L and F_I4 both read an int, and F_A fills the string directly. A
        /// format outside these cases leaves res at 0, so "value not set" is logged.
        /// </summary>
        private void get_value_by_format() {
            string out_str = "";

            byte b_pv = 0;
            sbyte i1 = 0;
            ushort uint2 = 0;
            Int16 int2 = 0;
            uint uint4 = 0;
            Int32 int4 = 0;
            ulong uint8 = 0;
            Int64 int8 = 0;
            Single f4 = 0;
            Double f8 = 0;
            bool bool0 = false;

            string fmt_name = "";
            string fmt_str = "";
            int res = 0;

            OutLog("==== get_value() method ====");
            switch (dv_class.format) {

                case HSMS.F_L:
                    fmt_name = "L";
                    res = dv_class.get_value(ref int4);
                    fmt_str = int4.ToString();
                    break;
                case HSMS.F_B:
                    fmt_name = "B";
                    res = dv_class.get_value(ref b_pv);
                    fmt_str = b_pv.ToString();
                    break;
                case HSMS.F_BOOLEAN:
                    fmt_name = "BOOLEAN";
                    res = dv_class.get_value(ref bool0);
                    fmt_str = bool0.ToString();
                    break;
                case HSMS.F_A:
                    fmt_name = "A";
                    res = dv_class.get_value(ref fmt_str);
                    break;
                case HSMS.F_U1:
                    fmt_name = "U1";
                    res = dv_class.get_value(ref b_pv);
                    fmt_str = b_pv.ToString();
                    break;
                case HSMS.F_I1:
                    fmt_name = "I1";
                    res = dv_class.get_value(ref i1);
                    fmt_str = i1.ToString();
                    break;
                case HSMS.F_U2:
                    fmt_name = "U2";
                    res = dv_class.get_value(ref uint2);
                    fmt_str = uint2.ToString();
                    break;
                case HSMS.F_I2:
                    fmt_name = "I2";
                    res = dv_class.get_value(ref int2);
                    fmt_str = int2.ToString();
                    break;
                case HSMS.F_U4:
                    fmt_name = "U4";
                    res = dv_class.get_value(ref uint4);
                    fmt_str = uint4.ToString();
                    break;
                case HSMS.F_I4:
                    fmt_name = "I4";
                    res = dv_class.get_value(ref int4);
                    fmt_str = int4.ToString();
                    break;
                case HSMS.F_U8:
                    fmt_name = "U8";
                    res = dv_class.get_value(ref uint8);
                    fmt_str = uint8.ToString();
                    break;
                case HSMS.F_I8:
                    fmt_name = "I8";
                    res = dv_class.get_value(ref int8);
                    fmt_str = int8.ToString();
                    break;
                case HSMS.F_F4:
                    fmt_name = "F4";
                    res = dv_class.get_value(ref f4);
                    fmt_str = f4.ToString();
                    break;
                case HSMS.F_F8:
                    fmt_name = "F8";
                    res = dv_class.get_value(ref f8);
                    fmt_str = f8.ToString();
                    break;
            }
            // A negative result means an id or format error. Zero means the variable holds no
            // value. Only a positive result prints the value.
            if (res < 0) {
                OutLog(" !! ID or format error ");
                return;
            }
            else if (res == 0) {
                OutLog(" >> value not set");
                return;
            }
            // PadRight(10) aligns the value column. A U4 holding 42 becomes "    U4" followed by 8
            // spaces and then "value = 42".
            out_str = "    " + fmt_name.PadRight(10) + "value = " + fmt_str;
            OutLog(out_str); 
        }

        private void btnGetNominal_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            dv_class.set_id(dvid);
            if (!dv_class.valid) return;
            // Unlike min and max, which use their own min_size and max_size, the nominal is
            // formatted with the variable's current size.
            string ptr_to_str = DshLib.DshPtrToFmtDataString(dv_class.nominal, dv_class.format, dv_class.size);
            OutLog("    nominal = " + ptr_to_str);
        }

        private void btnGetMin_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            string ptr_to_str = DshLib.DshPtrToFmtDataString(
                dv_class.min_value, dv_class.format, dv_class.min_size);
            OutLog("    min     = " + ptr_to_str);
        }

        private void btnGetMax_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            string ptr_to_str = DshLib.DshPtrToFmtDataString(
                dv_class.max_value, dv_class.format, dv_class.max_size);
            OutLog("    max     = " + ptr_to_str);
        }

        private void btnGetFormat_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            dv_class.set_id(dvid);
            if (!dv_class.valid) return;
            OutLog("    vname = " + dv_class.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(dv_class.format));
        }

        private void btnGetArraySize_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            OutLog("    size    = " + dv_class.size.ToString());
        }

        private void btnCheckVal_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            string value_str = txtVal.Text;
            IntPtr pv = DshLib.StringToFormatData(value_str, dv_class.format);
            // A return of 0 means the value is within range, -2 means it is below min, and -3
            // means it is above max. Any other code is reported as an id error.
            int irc = dv_class.check_value(pv);
            if (irc == 0) OutLog("        min >= val <= max");
            else if (irc == -2) OutLog("        min < val");
            else if (irc == -3) OutLog("        val > max");
            else OutLog("  !! id error");
            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pv);
        }

        private void btnGetUnits_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            OutLog("    units = " + dv_class.units);
        }

        private void cbId_SelectedIndexChanged(object sender, EventArgs e) {
            refresh_val();
        }

        private void refresh_val() {
            uint id = get_id();
            if (id == UNDEFID) return;
            // Fills the input box with the current value, so the text can be edited and sent back
            // through btnSetVal in the same format.
            txtVal.Text = DshLib.ptr_to_string(dv_class.value, dv_class.format);
        }

        [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
        protected override void WndProc(ref Message m) {
            int wparam = m.Msg;
            // Message number 3009 is the only shown path that re-enables btnShowDgv and drops the
            // grid reference. The base call still runs for every message, including this one.
            if (wparam == 3009) {
                btnShowDgv.Enabled = true;
                f_dgv = null;
            }

            base.WndProc(ref m);
        }

        private void btnShowDgv_Click(object sender, EventArgs e) {
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            // The button stays disabled after this, so only one grid form is opened from here
            // until message 3009 re-enables it.
            f_dgv.set_XDGV(2);
            btnShowDgv.Enabled = false;
            f_dgv.Show();
        }

        // post closing
        private void post_closing() {
            // Only flags an open grid form; the form is not closed from here.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }

        private void btnGetArrayVal_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            if (!dv_class.valid) return;
            get_array_value_by_format();
        }

        int[] int4_list = new int[MAX_ARRAY_SIZE];
        short[] int2_list = new short[MAX_ARRAY_SIZE];
        byte[] int1_list = new byte[MAX_ARRAY_SIZE];

       /// <summary>
       /// Builds test data where each element equals its index plus 5, giving 5, 6, 7, and so on.
       /// </summary>
       private void setup_int4_list() {
           for (int i = 0; i < MAX_ARRAY_SIZE; i ++) {
               int4_list[i] = i + 5;
           }
       }
       private void setup_int2_list() {
           for(int i =0 ;i< MAX_ARRAY_SIZE ;i++) {
               int2_list[i] = (Int16)(i + 7);
           }
       }

       /// <summary>
       /// The byte cast keeps only the low 8 bits. Element 246 is 255, element 247 wraps to 0 and
       /// element 255 becomes 8.
       /// </summary>
       private void setup_int1_list() {
           for (int i = 0; i < MAX_ARRAY_SIZE; i++) {
               int1_list[i] = (byte)(i + 9);
           }
       }

        private void btnSetArrayVal_Click(object sender, EventArgs e) {
            setup_int1_list();
            setup_int2_list();
            setup_int4_list();

            uint dvid = get_id();
            if (!dv_class.valid) return;
            // The element width in bytes selects which test array is copied. With size 10 and a
            // 2-byte format, 20 bytes are allocated and filled with 7 through 16.
            int size = HSMS.D_GetItemCodeSize(dv_class.format);
            IntPtr pp  = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(dv_class.size * size);

            // The 1, 2 and 4 byte sources hold MAX_ARRAY_SIZE entries, so the copy count
            // dv_class.size must stay within 256. A width outside 1, 2, 4 and 8 leaves the buffer
            // uncopied.
            switch(size) {
                case 1:
                    System.Runtime.InteropServices.Marshal.Copy(int1_list,0,pp,dv_class.size);
                    break;
                case 2:
                    System.Runtime.InteropServices.Marshal.Copy(int2_list,0,pp,dv_class.size);
                    break;
                case 4:
                    System.Runtime.InteropServices.Marshal.Copy(int4_list,0,pp,dv_class.size);
                    break;
                case 8:
                    // For 8-byte formats the 4-byte sequence is widened, so the elements are 5, 6,
                    // 7, and so on, stored as longs.
                    long[] int8_list = new long[dv_class.size];
                    for (int i = 0; i < dv_class.size; i++) int8_list[i] = int4_list[i];
                    System.Runtime.InteropServices.Marshal.Copy(int8_list,0,pp,dv_class.size);
                    break;
            }

            // Dumps exactly the bytes that set_value will receive: size times the element width.
            ObdeLia.dsh_lib.hex_dump("*Eng4Class* -- DVVAL btnSetArrayVal()", pp, dv_class.size * size);

            if (dv_class.set_value(pp) < 0) OutLog("  !! set error");
            else OutLog("  set OK");

            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pp);
        }

        /// <summary>
        /// List and ASCII variables are rejected before any allocation. For size 5000, the buffer
        /// is Math.Max(32768, 40000), which is 40000 bytes.
        /// </summary>
        private void get_array_value_by_format() {
            int irc = 0;
            int cur_list_size = dv_class.size;

            if((dv_class.format == HSMS.F_L ) || (dv_class.format == HSMS.F_A)) {
                 OutLog("!! this variable : L or A , no operation");
                 return;
            }
            // A buffer of at least 32768 bytes, enlarged to fit the array's elements of up to 8
            // bytes each, receives the array. It is freed after display on both the error and
            // success paths.
            IntPtr pp = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(Math.Max(1024 * 32, dv_class.size * 8));

            irc = dv_class.get_value(pp);

            if (irc < 0) 
                OutLog("!! dv_class.get_value() error");
            else {
                // A non-negative result is displayed using the variable's size, read after the
                // get_value call.
                disp_data_item.disp_item_data(pp,dv_class.format,dv_class.size);
            }

            System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pp);
        }

        private void btnChangeSize_Click(object sender, EventArgs e) {
            new_asize = 100;

            uint dvid = get_id();

            // No validity check precedes this call, so the resize applies to whichever id dv_class
            // currently holds. Only failure is logged.
            int irc = dv_class.resize_array(new_asize);
            if (irc < 0) {
                OutLog("!! dv_class.resize_array() error");
                return;
            }

        }

        private void btnChangeSizeZero_Click(object sender, EventArgs e) {
            uint dvid = get_id();
            int irc = dv_class.resize_array(0);
            if (irc < 0) {
                OutLog("!! dv_class.resize_array_ZERO() error");
                return;
            }
        }

        uint[] list_vid = new uint[8];
        int max_list_size = 8;

        // setup array 0..7 set each vid to LSEQ
        void setup_vid_list() {
            // Index 0 holds the highest id, so list position i refers to the ids in descending
            // order.
            list_vid[0] = 8608;
            list_vid[1] = 8607;
            list_vid[2] = 8606;
            list_vid[3] = 8605;
            list_vid[4] = 8604;
            list_vid[5] = 8603;
            list_vid[6] = 8602;
            list_vid[7] = 8601;

            // A separate DshDV instance writes these values, leaving dv_class bound to the id
            // chosen in the combo box.
            DshDV vclass = new DshDV();

            vclass.set_id(8601);
            vclass.set_value(201u);
            vclass.set_id(8602);
            vclass.set_value(200u);
            vclass.set_id(8603);
            vclass.set_value(3111u);
            vclass.set_id(8604);
            vclass.set_value(15829u);
            vclass.set_id(8605);
            vclass.set_value(15859u);
            vclass.set_id(8606);
            vclass.set_value(15812u);
            vclass.set_id(8607);
            vclass.set_value(15826u);
            vclass.set_id(8608);
            vclass.set_value(15808u);
        }

        private void btnVidListSize_Click(object sender, EventArgs e) {
            int irc = 0;

            // int.Parse throws FormatException on text that is not a number. The parsed size is
            // stored in max_list_size and passed to resize_L_VidList unchecked.
            int size = int.Parse(txtListSize.Text.Trim());
            max_list_size = size;

            setup_vid_list();
            uint dvid = get_id();

            irc = dv_class.resize_L_VidList(max_list_size);
            if (irc < 0) {
                OutLog("resize_L_VidList() error");
                return;
            }
            OutLog("resize_L_VidList() OK");
        }

        private void btnVidListSizeZero_Click(object sender, EventArgs e) {
            int irc = 0;

            // Resizes the selected variable's linked id list to zero entries through the same call
            // the size button uses.
            max_list_size = 0;

            uint dvid = get_id();

            irc = dv_class.resize_L_VidList(max_list_size);
            if (irc < 0) {
                OutLog("resize_L_VidListZero() error");
                return;
            }
            OutLog("resize_L_VidListero() OK");
        }

        private void btnSetListOne_Click(object sender, EventArgs e) {
            // Because irc starts at 1, "OK" is logged only when the loop ran and its last
            // set_L_VidList call returned exactly 0. A count of 0 therefore logs nothing.
            int irc = 1;

            setup_vid_list();
            uint dvid = get_id();
            int max_list = int.Parse(txtVidCount.Text.Trim());
            // list_vid holds 8 ids, so a larger count sets nothing.
            if (max_list > list_vid.Length) {
                OutLog("set_L_VidList() error  count=" + max_list);
                return;
            }
            for (int i = 0; i < max_list; i++) {
                // Each id is written at its own position i, one call per entry. A negative result
                // stops the loop at that position.
                irc = dv_class.set_L_VidList(list_vid[i], i);
                if (irc < 0) {
                    OutLog("set_L_VidList() error  i=" + i);
                    break;
                }
            }

            if (irc == 0)
                OutLog("set_L_VidList() OK");
        }

        private void btnSetListAll_Click(object sender, EventArgs e) {
            int irc = 0;

            int size = int.Parse(txtVidCount.Text.Trim());

            setup_vid_list();
            uint dvid = get_id();
            if (size > list_vid.Length) {
                OutLog("set_L_VidList() error  count=" + size);
                return;
            }
            
            // Sends the first size entries of list_vid in one call, in contrast to the
            // per-position calls of btnSetListOne.
            irc = dv_class.set_L_VidList(list_vid, size);
            if (irc < 0) {
                OutLog("set_L_VidList() error");
                return;
            }
            OutLog("set_L_VidList() OK");
        }

        /// <summary>
        /// Disposes the designer container only when called from Dispose, not from the finalizer,
        /// then lets the base form release its own resources.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and places every control, attaches each button's Click handler, and wires Load
        /// and FormClosing. This wiring is what makes formDV_Load and formDV_FormClosing run.
        /// </summary>
        private void InitializeComponent() {
            this.btnGetAll = new Button();
            this.btnQuit = new Button();
            this.btnGetUnits = new Button();
            this.btnCheckVal = new Button();
            this.btnGetArraySize = new Button();
            this.btnGetMax = new Button();
            this.btnGetFormat = new Button();
            this.btnGetMin = new Button();
            this.btnGetName = new Button();
            this.btnGetNominal = new Button();
            this.btnGetVal = new Button();
            this.btnSetVal = new Button();
            this.btnGetList = new Button();
            this.txtVal = new TextBox();
            this.label2 = new Label();
            this.cbId = new ComboBox();
            this.label1 = new Label();
            this.btnShowDgv = new Button();
            this.label4 = new Label();
            this.txtListSize = new TextBox();
            this.label3 = new Label();
            this.txtVidCount = new TextBox();
            this.btnVidListSizeZero = new Button();
            this.btnSetListOne = new Button();
            this.btnSetListAll = new Button();
            this.btnVidListSize = new Button();
            this.btnChangeSizeZero = new Button();
            this.btnChangeSize = new Button();
            this.btnSetArrayVal = new Button();
            this.btnGetArrayVal = new Button();
            this.SuspendLayout();
            // 
            // btnGetAll
            // 
            this.btnGetAll.Location = new Point(128, 71);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new Size(104, 24);
            this.btnGetAll.TabIndex = 67;
            this.btnGetAll.Text = "ID全情報取得";
            this.btnGetAll.Click += new EventHandler(this.btnGetAll_Click);
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new Point(179, 460);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new Size(53, 23);
            this.btnQuit.TabIndex = 66;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new EventHandler(this.btnQuit_Click);
            // 
            // btnGetUnits
            // 
            this.btnGetUnits.Location = new Point(128, 239);
            this.btnGetUnits.Name = "btnGetUnits";
            this.btnGetUnits.Size = new Size(104, 23);
            this.btnGetUnits.TabIndex = 65;
            this.btnGetUnits.Text = "物理単位名取得";
            this.btnGetUnits.Click += new EventHandler(this.btnGetUnits_Click);
            // 
            // btnCheckVal
            // 
            this.btnCheckVal.Location = new Point(8, 239);
            this.btnCheckVal.Name = "btnCheckVal";
            this.btnCheckVal.Size = new Size(104, 23);
            this.btnCheckVal.TabIndex = 64;
            this.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ";
            this.btnCheckVal.Click += new EventHandler(this.btnCheckVal_Click);
            // 
            // btnGetArraySize
            // 
            this.btnGetArraySize.Location = new Point(128, 207);
            this.btnGetArraySize.Name = "btnGetArraySize";
            this.btnGetArraySize.Size = new Size(104, 23);
            this.btnGetArraySize.TabIndex = 63;
            this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
            this.btnGetArraySize.Click += new EventHandler(this.btnGetArraySize_Click);
            // 
            // btnGetMax
            // 
            this.btnGetMax.Location = new Point(8, 207);
            this.btnGetMax.Name = "btnGetMax";
            this.btnGetMax.Size = new Size(104, 23);
            this.btnGetMax.TabIndex = 62;
            this.btnGetMax.Text = "最大値取得";
            this.btnGetMax.Click += new EventHandler(this.btnGetMax_Click);
            // 
            // btnGetFormat
            // 
            this.btnGetFormat.Location = new Point(128, 175);
            this.btnGetFormat.Name = "btnGetFormat";
            this.btnGetFormat.Size = new Size(104, 23);
            this.btnGetFormat.TabIndex = 61;
            this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
            this.btnGetFormat.Click += new EventHandler(this.btnGetFormat_Click);
            // 
            // btnGetMin
            // 
            this.btnGetMin.Location = new Point(8, 175);
            this.btnGetMin.Name = "btnGetMin";
            this.btnGetMin.Size = new Size(104, 23);
            this.btnGetMin.TabIndex = 60;
            this.btnGetMin.Text = "最小値取得";
            this.btnGetMin.Click += new EventHandler(this.btnGetMin_Click);
            // 
            // btnGetName
            // 
            this.btnGetName.Location = new Point(128, 143);
            this.btnGetName.Name = "btnGetName";
            this.btnGetName.Size = new Size(104, 23);
            this.btnGetName.TabIndex = 59;
            this.btnGetName.Text = "変数名取得";
            this.btnGetName.Click += new EventHandler(this.btnGetName_Click);
            // 
            // btnGetNominal
            // 
            this.btnGetNominal.Location = new Point(8, 143);
            this.btnGetNominal.Name = "btnGetNominal";
            this.btnGetNominal.Size = new Size(104, 23);
            this.btnGetNominal.TabIndex = 58;
            this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
            this.btnGetNominal.Click += new EventHandler(this.btnGetNominal_Click);
            // 
            // btnGetVal
            // 
            this.btnGetVal.Location = new Point(128, 111);
            this.btnGetVal.Name = "btnGetVal";
            this.btnGetVal.Size = new Size(104, 23);
            this.btnGetVal.TabIndex = 57;
            this.btnGetVal.Text = "変数値取得";
            this.btnGetVal.Click += new EventHandler(this.btnGetVal_Click);
            // 
            // btnSetVal
            // 
            this.btnSetVal.Location = new Point(8, 111);
            this.btnSetVal.Name = "btnSetVal";
            this.btnSetVal.Size = new Size(104, 23);
            this.btnSetVal.TabIndex = 56;
            this.btnSetVal.Text = "変数値設定";
            this.btnSetVal.Click += new EventHandler(this.btnSetVal_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new Point(8, 71);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new Size(104, 23);
            this.btnGetList.TabIndex = 55;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new EventHandler(this.btnGetList_Click);
            // 
            // txtVal
            // 
            this.txtVal.Location = new Point(64, 39);
            this.txtVal.Name = "txtVal";
            this.txtVal.Size = new Size(168, 19);
            this.txtVal.TabIndex = 54;
            // 
            // label2
            // 
            this.label2.Location = new Point(8, 39);
            this.label2.Name = "label2";
            this.label2.Size = new Size(48, 16);
            this.label2.TabIndex = 53;
            this.label2.Text = "値入力";
            // 
            // cbId
            // 
            this.cbId.Location = new Point(64, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new Size(168, 20);
            this.cbId.TabIndex = 52;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new EventHandler(this.cbId_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new Size(56, 16);
            this.label1.TabIndex = 51;
            this.label1.Text = "DVID選択";
            // 
            // btnShowDgv
            // 
            this.btnShowDgv.BackColor = Color.FromArgb(192, 255, 192);
            this.btnShowDgv.Location = new Point(8, 435);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new Size(104, 23);
            this.btnShowDgv.TabIndex = 104;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new EventHandler(this.btnShowDgv_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new Font("MS UI Gothic", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.label4.Location = new Point(66, 342);
            this.label4.Name = "label4";
            this.label4.Size = new Size(46, 11);
            this.label4.TabIndex = 116;
            this.label4.Text = "ﾘｽﾄｻｲｽﾞ";
            // 
            // txtListSize
            // 
            this.txtListSize.Location = new Point(69, 356);
            this.txtListSize.Name = "txtListSize";
            this.txtListSize.Size = new Size(28, 19);
            this.txtListSize.TabIndex = 115;
            this.txtListSize.Text = "8";
            this.txtListSize.TextAlign = HorizontalAlignment.Right;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new Font("MS UI Gothic", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.label3.Location = new Point(125, 342);
            this.label3.Name = "label3";
            this.label3.Size = new Size(33, 11);
            this.label3.TabIndex = 114;
            this.label3.Text = "VID数";
            // 
            // txtVidCount
            // 
            this.txtVidCount.Location = new Point(128, 356);
            this.txtVidCount.Name = "txtVidCount";
            this.txtVidCount.Size = new Size(28, 19);
            this.txtVidCount.TabIndex = 113;
            this.txtVidCount.Text = "8";
            this.txtVidCount.TextAlign = HorizontalAlignment.Right;
            // 
            // btnVidListSizeZero
            // 
            this.btnVidListSizeZero.Location = new Point(128, 375);
            this.btnVidListSizeZero.Name = "btnVidListSizeZero";
            this.btnVidListSizeZero.Size = new Size(104, 23);
            this.btnVidListSizeZero.TabIndex = 112;
            this.btnVidListSizeZero.Text = "Listｻｲｽﾞ 0";
            this.btnVidListSizeZero.Click += new EventHandler(this.btnVidListSizeZero_Click);
            // 
            // btnSetListOne
            // 
            this.btnSetListOne.Location = new Point(8, 404);
            this.btnSetListOne.Name = "btnSetListOne";
            this.btnSetListOne.Size = new Size(104, 23);
            this.btnSetListOne.TabIndex = 111;
            this.btnSetListOne.Text = "List vid1個設定";
            this.btnSetListOne.Click += new EventHandler(this.btnSetListOne_Click);
            // 
            // btnSetListAll
            // 
            this.btnSetListAll.Location = new Point(128, 404);
            this.btnSetListAll.Name = "btnSetListAll";
            this.btnSetListAll.Size = new Size(104, 23);
            this.btnSetListAll.TabIndex = 110;
            this.btnSetListAll.Text = "List 全vid設定";
            this.btnSetListAll.Click += new EventHandler(this.btnSetListAll_Click);
            // 
            // btnVidListSize
            // 
            this.btnVidListSize.Location = new Point(8, 375);
            this.btnVidListSize.Name = "btnVidListSize";
            this.btnVidListSize.Size = new Size(104, 23);
            this.btnVidListSize.TabIndex = 109;
            this.btnVidListSize.Text = "Listｻｲｽﾞ変更";
            this.btnVidListSize.Click += new EventHandler(this.btnVidListSize_Click);
            // 
            // btnChangeSizeZero
            // 
            this.btnChangeSizeZero.Location = new Point(128, 307);
            this.btnChangeSizeZero.Name = "btnChangeSizeZero";
            this.btnChangeSizeZero.Size = new Size(104, 23);
            this.btnChangeSizeZero.TabIndex = 108;
            this.btnChangeSizeZero.Text = "配列ｻｲｽﾞ=0";
            this.btnChangeSizeZero.Click += new EventHandler(this.btnChangeSizeZero_Click);
            // 
            // btnChangeSize
            // 
            this.btnChangeSize.Location = new Point(8, 307);
            this.btnChangeSize.Name = "btnChangeSize";
            this.btnChangeSize.Size = new Size(104, 23);
            this.btnChangeSize.TabIndex = 107;
            this.btnChangeSize.Text = "配列ｻｲｽﾞ変更";
            this.btnChangeSize.Click += new EventHandler(this.btnChangeSize_Click);
            // 
            // btnSetArrayVal
            // 
            this.btnSetArrayVal.Location = new Point(128, 278);
            this.btnSetArrayVal.Name = "btnSetArrayVal";
            this.btnSetArrayVal.Size = new Size(104, 23);
            this.btnSetArrayVal.TabIndex = 106;
            this.btnSetArrayVal.Text = "配列ﾃﾞｰﾀ設定";
            this.btnSetArrayVal.Click += new EventHandler(this.btnSetArrayVal_Click);
            // 
            // btnGetArrayVal
            // 
            this.btnGetArrayVal.Location = new Point(8, 278);
            this.btnGetArrayVal.Name = "btnGetArrayVal";
            this.btnGetArrayVal.Size = new Size(104, 23);
            this.btnGetArrayVal.TabIndex = 105;
            this.btnGetArrayVal.Text = "配列ﾃﾞｰﾀ取得";
            this.btnGetArrayVal.Click += new EventHandler(this.btnGetArrayVal_Click);
            // 
            // formDV
            // 
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(240, 488);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.txtListSize);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txtVidCount);
            this.Controls.Add(this.btnVidListSizeZero);
            this.Controls.Add(this.btnSetListOne);
            this.Controls.Add(this.btnSetListAll);
            this.Controls.Add(this.btnVidListSize);
            this.Controls.Add(this.btnChangeSizeZero);
            this.Controls.Add(this.btnChangeSize);
            this.Controls.Add(this.btnSetArrayVal);
            this.Controls.Add(this.btnGetArrayVal);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnGetAll);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetUnits);
            this.Controls.Add(this.btnCheckVal);
            this.Controls.Add(this.btnGetArraySize);
            this.Controls.Add(this.btnGetMax);
            this.Controls.Add(this.btnGetFormat);
            this.Controls.Add(this.btnGetMin);
            this.Controls.Add(this.btnGetName);
            this.Controls.Add(this.btnGetNominal);
            this.Controls.Add(this.btnGetVal);
            this.Controls.Add(this.btnSetVal);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.txtVal);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formDV";
            this.Text = "formDV";
            this.Load += new EventHandler(this.formDV_Load);
            this.FormClosing += new FormClosingEventHandler(this.formDV_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
