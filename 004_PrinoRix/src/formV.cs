/*
 * A Windows Forms test panel that exercises one DshV variable accessor for the equipment number
 * eqid. On load it fetches the variable ids and names into parallel arrays and lists the names in
 * the combo box. Most buttons first resolve the selected entry through get_id, which points
 * v_class at that id, then call one DshV operation and write the outcome to DshLog through OutLog.
 * Native buffers for setting, checking and array reads come from the COM task allocator and are
 * freed in the same handler. The form also opens a formDgv window, tracks it through f_dgv and a
 * window message, and on closing clears its slot in formid.fV and re-enables the main form's
 * button.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;   // Marshal
using ObdeLia;
using DshDgvLib;		// formDsgv_var
using PrinoRix;

namespace PrinoRix
{

    public partial class formV : Form
    {
        /// <summary>
        /// Capacity of id_list and name_list, and the limit passed to get_id_list, so at most 700
        /// ids are listed.
        /// </summary>
        private const int MAX_ID = 700;
        /// <summary>
        /// Sentinel that get_id returns when no entry is selected or the selected id is not valid;
        /// refresh_val checks for it.
        /// </summary>
        public const uint UNDEFID = 0xffffffff;
        /// <summary>
        /// Length of int4_list and the starting element count for btnSetArrayVal.
        /// </summary>
        private const int MAX_ARRAY_SIZE = 5000;

        /// <summary>
        /// Equipment number: passed to the DshV constructor and disp_linked_var, and used as the
        /// index into formid.fV when the form closes.
        /// </summary>
        public int eqid;
        private formMain fm;
        private DshV v_class = new DshV();

        /// <summary>
        /// id_list and name_list are parallel: entry i of each describes the same variable, and
        /// combo box index i maps to entry i.
        /// </summary>
        private uint[] id_list = new uint[MAX_ID];
        private string[] name_list = new string[MAX_ID];
        private int id_count;
        /// <summary>
        /// Element count that btnSetArrayVal copies and sends; btnChangeSize sets it to 100, so
        /// later array writes send 100 ints (400 bytes) instead of 5000.
        /// </summary>
        private int new_asize = MAX_ARRAY_SIZE;
        private formDgv f_dgv = null;
        int[] int4_list = new int[MAX_ARRAY_SIZE];

        int max_list_size = 8;
        /// <summary>
        /// Eight fixed ids filled by setup_vid_list; its length caps the counts used by the list
        /// buttons.
        /// </summary>
        uint[] list_vid = new uint[8];

        uint id1;
        uint id2;
        uint id3;
        uint id4;

        /// <summary>
        /// Counters kept across clicks of btnVset, so each press continues from where the previous
        /// one stopped.
        /// </summary>
        int t1 = 1000;
        int t2 = 2000;
        int t3 = 30000;
        int t4 = 40000;

        public formV()
        {
            InitializeComponent();
        }

        private void formV_Load(object sender, EventArgs e)
        {
            // formMain.fm is used both for placement and, on closing, to re-enable its btnV
            // button.
            fm = formMain.fm;

            Top = 0;
            // Places this form at the top of the screen, just to the right of the main form.
            Left = fm.Left + fm.Width;

            v_class = new DshV(eqid, 0);

            // The count returned bounds how many names go into the combo box; with zero, no item
            // is selected and refresh_val below only logs an invalid id.
            id_count = v_class.get_id_list(id_list, name_list, MAX_ID);
            cbId.Items.Clear();
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(name_list[i]);
                }
                // Selecting index 0 raises SelectedIndexChanged, which already runs refresh_val
                // once before the explicit call below.
                cbId.SelectedIndex = 0;
            }

            refresh_val();
        }

        private void formV_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Frees this equipment's slot so a new formV can be opened for it, then lets the main
            // form's button open one.
            formid.fV[eqid] = null;
            fm.btnV.Enabled = true;
            post_closing();
        }

        /// <summary>
        /// Maps the combo selection to an id, points v_class at it, and logs it. Callers check
        /// v_class.valid or the UNDEFID return before using v_class; the combo index must still
        /// line up with id_list for the mapping to be right.
        /// </summary>
        private uint get_id()
        {
            uint get_vid;

            if (cbId.SelectedIndex < 0)
            {
                OutLog("!! vid invalid");
                return UNDEFID;
            }

            get_vid = id_list[cbId.SelectedIndex];
            // set_id switches the shared v_class to this variable; every later property read
            // (name, format, value, size) reflects the id set here.
            v_class.set_id(get_vid);
            if (!v_class.valid)
            {
                OutLog("!! vid invalid");
                return UNDEFID;
            }

            OutLog("** vid = " + get_vid.ToString() + " " + name_list[cbId.SelectedIndex]);
            return get_vid;
        }

        private void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
   
        #region EventHandler
        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            int count;
            uint my_id;

            OutLog("----- VID List -----");

            my_id = get_id();

            // Refills the same arrays the combo box indexes into, then logs each entry as index,
            // id and name.
            count = v_class.get_id_list(id_list, name_list, MAX_ID);

            for (int i = 0; i < count; i++)
            {
                OutLog( "   " 
                + DshLib.LeftPad(i.ToString(),3) 
                + ". = "
                + DshLib.LeftPad(id_list[i].ToString(), 5)
                + " "
                + name_list[i]
                + "\n");
            }
        }

        private void btnGetAll_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();

            // Dumps every property of v_class for the current id through disp_v_info.
            disp_v_info.disp_DshV(ref v_class);
        }

        private void btnGetName_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            OutLog("    vname = " + v_class.name);
        }

        private void btnSetVal_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            string str_val = txtVal.Text;
            // Converts the typed text into a native buffer in the variable's own format; it is
            // freed with FreeCoTaskMem below, so the buffer must come from the COM task allocator.
            IntPtr sv = DshLib.StringToFormatData(str_val, v_class.format);

            // A negative result from set_value means failure; zero or more is reported as success.
            if (v_class.set_value(sv) < 0) OutLog("  !! set error");
            else OutLog("  set OK");

            Marshal.FreeCoTaskMem(sv);
        }

        private void btnGetVal_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            // Shows the stored value as text, then lists linked variables when the value holds a
            // list, then reads the same value again through the typed getters.
            string val_str = DshLib.ptr_to_string(v_class.value, v_class.format);

            OutLog("    value   = " + val_str);
            if (v_class.list_vcount > 0)
            {
                OutLog("      - LIST items - v count = " + System.Convert.ToString(v_class.list_vcount));
                disp_v_info.disp_linked_var(eqid, v_class.list_vcount, v_class.list_vid_list,0);
            }

            get_value_by_format();
        }

        /// <summary>
        /// Reads the current value through the get_value overload matching v_class.format and logs
        /// it. The result code decides the message: negative for an id or format error, zero for no
        /// value set, positive for a value read. A format not in the switch leaves stat at 0, so it
        /// is logged as not set.
        /// </summary>
        private void get_value_by_format()
        {
            string msg = "";

            byte b_val = 0;
            sbyte sb_val = 0;
            ushort us_val = 0;
            short s_val = 0;
            uint ui_val = 0;
            int i_val = 0;
            ulong ul_val = 0;
            long l_val = 0;
            float f_val = 0.0f;
            double d_val = 0.0;
            bool bool_val = false;


            string fmt_name = "";
            string val_str = "";
            int stat = 0;

            OutLog("==== get_value() method ====");

            switch (v_class.format)
            {
                case ObdeLia.HSMS.ICODE_L:
                    // Format L is read through the int overload.
                    fmt_name = "L";
                    // get value by ptr
                    stat = v_class.get_value(ref i_val);
                    val_str = i_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_A:
                    fmt_name = "A";
                    // get value by ptr
                    stat = v_class.get_value(ref val_str);
                    break;
                case ObdeLia.HSMS.ICODE_B:
                    fmt_name = "B";
                    // get value by ptr
                    stat = v_class.get_value(ref b_val);
                    val_str = b_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_U1:
                    fmt_name = "U1";
                    // get value by ptr
                    stat = v_class.get_value(ref b_val);
                    val_str = b_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_I1:
                    fmt_name = "I1";
                    // get value by ptr
                    stat = v_class.get_value(ref sb_val);
                    val_str = sb_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_U2:
                    fmt_name = "U2";
                    // get value by ptr
                    stat = v_class.get_value(ref us_val);
                    val_str = us_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_I2:
                    fmt_name = "I2";
                    // get value by ptr
                    stat = v_class.get_value(ref s_val);
                    val_str = s_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_U4:
                    fmt_name = "U4";
                    // get value by ptr
                    stat = v_class.get_value(ref ui_val);
                    val_str = ui_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_I4:
                    fmt_name = "I4";
                    // get value by ptr
                    stat = v_class.get_value(ref i_val);
                    val_str = i_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_U8:
                    fmt_name = "U8";
                    // get value by ptr
                    stat = v_class.get_value(ref ul_val);
                    val_str = ul_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_I8:
                    fmt_name = "I8";
                    // get value by ptr
                    stat = v_class.get_value(ref l_val);
                    val_str = l_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_F4:
                    fmt_name = "F4";
                    stat = v_class.get_value(ref f_val);
                    val_str = f_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_F8:
                    fmt_name = "F8";
                    stat = v_class.get_value(ref d_val);
                    val_str = d_val.ToString();
                    break;
                case ObdeLia.HSMS.ICODE_BOOLEAN:
                    fmt_name = "BOOLEAN";
                    stat = v_class.get_value(ref bool_val);
                    val_str = bool_val.ToString();
                    break;
                default:
                    break;

            }
            if (stat < 0)
            {
                OutLog(" !! ID or format error ");
            }
            else if (stat == 0)
            {
                OutLog(" >> value not set");
            }
            else
            {
                // For example an U2 value of 300 is logged as "    U2        value = 300", the
                // name padded to 10 characters.
                msg = "    " + fmt_name.PadRight(10) + "value = " + val_str;
                OutLog(msg);
            }

        }

        private void btnGetNominal_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            // set_id runs again with the id returned by get_id before valid is checked.
            v_class.set_id(my_id);
            if (!v_class.valid) return;

            // The nominal buffer is rendered using the variable's format and its size as the
            // element count; min and max below use their own sizes.
            string str = 
				DshLib.DshPtrToFmtDataString(v_class.nominal, v_class.format, v_class.size);

            OutLog("    nominal = " + str);
        }

        private void btnGetMin_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            string str =
				DshLib.DshPtrToFmtDataString(v_class.min_value, v_class.format, v_class.min_size);

            OutLog("    min     = " + str);
        }

        private void btnGetMax_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            string str = 
				DshLib.DshPtrToFmtDataString(v_class.max_value, v_class.format, v_class.max_size);

            OutLog("    max     = " + str);
        }

        private void btnGetFormat_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            v_class.set_id(my_id);
            if (!v_class.valid) return;

            OutLog("    vname = " + v_class.name);
            OutLog("    fmt   = " + ObdeLia.HSMS.get_ic_name(v_class.format));
        }

        private void btnGetArraySize_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            OutLog("    size    = " + v_class.size);
        }

        private void btnCheckVal_Click(object sender, EventArgs e)
        {
            uint my_id;
            // check_value compares the typed value against the variable's limits: 0 inside the
            // range, -2 below the minimum, -3 above the maximum, any other result is logged as an
            // id error.
            my_id = get_id();
            if (!v_class.valid) return;

            string str_val = txtVal.Text;

            IntPtr sv = DshLib.StringToFormatData(str_val, v_class.format);

            int ckr = v_class.check_value(sv);

            if (ckr == 0) OutLog("        min >= val <= max");
            else if (ckr == -2) OutLog("        min < val");
            else if (ckr == -3) OutLog("        val > max");
            else OutLog("  !! id error");

            Marshal.FreeCoTaskMem(sv);
        }

        private void btnGetUnits_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            OutLog("    units = " + v_class.units);
        }
        #endregion

        private void cbId_SelectedIndexChanged(object sender, EventArgs e)
        {
            refresh_val();
        }

        /// <summary>
        /// Copies the selected variable's current value into txtVal as text, so the value box
        /// always starts from the stored value after the selection changes; it returns early on
        /// UNDEFID.
        /// </summary>
        private void refresh_val()
        {
            uint my_id;
            my_id = get_id();
            if (my_id == UNDEFID) return;

            string val_str = DshLib.ptr_to_string(v_class.value, v_class.format);

            txtVal.Text = val_str;
        }

        [System.Security.Permissions.PermissionSet
            (System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            int msg = m.Msg;

            switch (msg)
            {
                // Message 3009 is handled as the grid window closing: the button is re-enabled and
                // the reference dropped so the next click creates a new formDgv.
                case 3009:        // formDgv closing
                    btnShowDgv.Enabled = true;
                    f_dgv = null;
                    break;
            }
            // Every message, handled or not, still goes to the base procedure.
            base.WndProc(ref m);
        }

        private void btnShowDgv_Click(object sender, EventArgs e)
        {
            // f_caller lets the grid window reach this form; the button stays disabled while the
            // grid window is open.
            f_dgv = new formDgv();
            f_dgv.f_caller = this;
            f_dgv.set_XDGV(3);
            btnShowDgv.Enabled = false;

            f_dgv.Show();
        }

        private void post_closing()
        {
            // The grid window is only flagged through close_flag here, not closed directly.
            if (f_dgv != null) f_dgv.close_flag = 1;
        }

        #region array-btn
        private void btnGetArrayVal_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            get_array_value_by_format();
        }

        private void setup_int4_list()
        {
            // Fills element i with i + 5, so the array holds 5, 6, 7 and onward up to 5004.
            for (int i = 0; i < MAX_ARRAY_SIZE; i++)
            {
                int4_list[i] = (i + 5);
            }
        }

        private void btnSetArrayVal_Click(object sender, EventArgs e)
        {
            setup_int4_list();

            uint my_id;
            my_id = get_id();
            if (!v_class.valid) return;

            // Four bytes per int element: with new_asize at 5000 this is 20000 bytes, at 100 it is
            // 400 bytes.
            IntPtr set_ptr = Marshal.AllocCoTaskMem(new_asize * 4);
            dsh_lib.hex_dump("*Eng4Class* -- V btnSetArrayVal() ?? Alloc",set_ptr, new_asize * 4);

            // Copies the first new_asize ints of int4_list into the native buffer before it is
            // handed to set_value; the hex dumps log the buffer before and after the copy.
            Marshal.Copy(int4_list, 0, set_ptr, new_asize);
            dsh_lib.hex_dump("*Eng4Class* -- V btnSetArrayVal()",set_ptr, new_asize * 4);
            if (v_class.set_value(set_ptr) < 0) OutLog("  !! set error");
            else OutLog("  set OK");

            Marshal.FreeCoTaskMem(set_ptr);
        }
        /// <summary>
        /// Reads a whole array value into a native buffer and prints it as new_asize-independent
        /// data using the variable's own size. Formats B and A are skipped with a log message.
        /// </summary>
        private void get_array_value_by_format()
        {
            int s;
            int var_size = v_class.size;
            if ((v_class.format == ObdeLia.HSMS.ICODE_B)
             || (v_class.format == ObdeLia.HSMS.ICODE_A))
            {
                OutLog("!! this variable : L or A , no operation");
            }
            else
            {
                // A buffer of at least 32 KB (32768 bytes), enlarged to fit var_size elements of up
                // to 8 bytes each, holds the value that get_value writes.
                IntPtr value_ptr = Marshal.AllocCoTaskMem(Math.Max(1024*32, var_size * 8));

                // A negative result skips printing; the buffer is freed either way.
                s = v_class.get_value(value_ptr);
                if (s < 0)
                {
                    OutLog("!! v_class.get_value() error");
                }
                else
                {
                    disp_data_item.disp_item_data(value_ptr, v_class.format, v_class.size);
                }

                Marshal.FreeCoTaskMem(value_ptr);
            }
        }

        private void btnChangeSize_Click(object sender, EventArgs e)
        {
            // Sets both the variable's array size and the element count later used by
            // btnSetArrayVal to 100.
            new_asize = 100;
            uint my_id;
            my_id = get_id();
            int stat = v_class.resize_array(new_asize);
            if (stat < 0)
            {
                OutLog("!! v_class.resize_array() error");
            }
        }
        
        private void btnChangeSizeZero_Click(object sender, EventArgs e)
        {
            uint my_id;
            my_id = get_id();
            int stat = v_class.resize_array(0);
            if (stat < 0)
            {
                OutLog("!! v_class.resize_array() error");
            }
        }
        
        /// <summary>
        /// Fills list_vid with ids 20007 down to 20000, then stores a uint value under each of
        /// those ids through a separate DshV instance, so the shared v_class keeps its current id.
        /// </summary>
        private void setup_vid_list()
        {
            list_vid[0] = 20007;
            list_vid[1] = 20006;
            list_vid[2] = 20005;
            list_vid[3] = 20004;
            list_vid[4] = 20003;
            list_vid[5] = 20002;
            list_vid[6] = 20001;
            list_vid[7] = 20000;

            DshV vt = new DshV();

            vt.set_id(20000);  vt.set_value(201u);
            vt.set_id(20001);  vt.set_value(200u);
            vt.set_id(20002);  vt.set_value(3111u);
            vt.set_id(20003);  vt.set_value(15829u);
            vt.set_id(20004);  vt.set_value(15859u);
            vt.set_id(20005);  vt.set_value(15812u);
            vt.set_id(20006);  vt.set_value(15826u);
            vt.set_id(20007);  vt.set_value(15808u);
        }

        private void btnVidListSize_Click(object sender, EventArgs e)
        {
            // int.Parse throws on text that is not a whole number; the parsed size becomes the
            // list capacity passed to resize_L_VidList.
            int my_max_list_size = int.Parse(txtListSize.Text.Trim());
            max_list_size = my_max_list_size;
            setup_vid_list();

            uint my_id;
            my_id = get_id();
            
            int stat = v_class.resize_L_VidList(max_list_size);
            if (stat < 0)
            {
                OutLog("resize_L_VidList() error");
            }
            else
            {
                OutLog("resize_L_VidList() OK");
            }
        }
        
        private void btnVidListSizeZero_Click(object sender, EventArgs e)
        {
            // Resizing to 0 empties the variable's list of linked ids.
            max_list_size = 0;
            uint my_id;
            my_id = get_id();

            int stat = v_class.resize_L_VidList(max_list_size);
            if (stat < 0)
            {
                OutLog("resize_L_VidListZero() error");
            }
            else
            {
                OutLog("resize_L_VidListero() OK");
            }
        }
        
        private void btnSetListOne_Click(object sender, EventArgs e)
        {
            int stat = 1;
            
            setup_vid_list();

            uint my_id;
            my_id = get_id();

            // The count is capped at 8, the length of list_vid. Entry i goes into list position
            // i.
            int my_loop = Math.Min(int.Parse(txtVidCount.Text.Trim()), list_vid.Length);
            for (int i = 0; i < my_loop; i++)
            {
                // Places one id at a time, entry i at list position i, and stops at the first
                // negative result.
                stat = v_class.set_L_VidList(list_vid[i], i);

                if (stat < 0)
                {
                    OutLog("set_L_VidList() error" + "  i=" + i.ToString());
                    break;
                }
            }
            // Success is logged only when the last call returned exactly 0; with a count of 0 the
            // loop does not run and stat stays 1, so nothing is logged.
            if(stat == 0) {
                OutLog("set_L_VidList() OK");
            }
        }
        
        private void btnSetListAll_Click(object sender, EventArgs e)
        {
            // Example: "10" in txtVidCount is capped to 8, "3" sends the first three ids 20007,
            // 20006, 20005 in one call.
            int my_loop = Math.Min(int.Parse(txtVidCount.Text.Trim()), list_vid.Length);
            setup_vid_list();

            uint my_id;
            my_id = get_id();
            
            int stat = v_class.set_L_VidList(list_vid, my_loop);
            if (stat < 0)
            {
                OutLog("set_L_VidList() error");
            }
            else {
                OutLog("set_L_VidList() OK");
            }
        }
        #endregion

        /// <summary>
        /// Writes four ids 100 times each, passing the values as strings. On a first press id1
        /// receives 1000 up to 10900 and id4 40000 up to 89500; the counters then stand at 11000,
        /// 21000, 60000 and 90000 for the next press.
        /// </summary>
        private void btnVset_Click(object sender, EventArgs e)
        {
            id1 = 1;
            id2 = 2;
            id3 = 8207;
            id4 = 8300;

            String set_value;

            for(int i=0; i < 100 ; i++)
            {
                set_value = t1.ToString();
                // Each set_id switches the shared v_class, so after this loop it points at id4
                // until another handler calls get_id.
                v_class.set_id(id1);
                v_class.set_value(set_value);

                set_value = t2.ToString();
                v_class.set_id(id2);
                v_class.set_value(set_value);

                set_value = t3.ToString();
                v_class.set_id(id3);
                v_class.set_value(set_value);

                set_value = t4.ToString();
                v_class.set_id(id4);
                v_class.set_value(set_value);

                OutLog("i=" + i.ToString());

                t1 += 100;
                t2 += 200;
                t3 += 300;
                t4 += 500;

            }
        }

    }
}
