/*
 * Holds process-wide static state shared by the load, process and unload workers and a monitor
 * form, and delivers messages to those workers. send_wp_msg packs a DSH_WP_MSG into unmanaged
 * memory, queues the pointer on the chosen worker's msg_queue and signals its trigEvent. On the
 * receiving side, wp_func.wait_msg copies the message back out and frees the memory. The get_/set_
 * pairs give every part of the program one copy of the ids, modes and per-worker step codes.
 * setup_job_info fetches the job count once and returns the cached value on later calls.
 */
using System;
using System.Windows.Forms;

namespace PrinoRix
{
    public class DshWpInfo
    {
        /// <summary>
        /// The inactive and 100-series idle values lie outside the 0 to 19 step range, so they can
        /// never be mistaken for a step code.
        /// </summary>
        public const int SOPE_INACTIVE = -1;
        public const int SOPE_LOAD_IDLE = 100;
        public const int SOPE_PROC_IDLE = 101;
        public const int SOPE_UNLOAD_IDLE = 102;

        public const int SOPE_IDLE = 0;

        public const int SOPE_LOAD_START = 1;
        public const int SOPE_LOAD_END = 2;
        public const int SOPE_READ_CARID = 3;
        public const int SOPE_PORT_ASSOCIATED = 4;
        public const int SOPE_ID_VERIFY_END = 5;
        public const int SOPE_OPEN_FOUP = 6;
        public const int SOPE_READ_SLOTMAP = 7;
        public const int SOPE_SLOTMAP_VERIFY_END = 8;

        /// <summary>
        /// Several names share a value: SOPE_WAIT_FOR_RCP is 101, and SOPE_WAIT_FOR_PRJ,
        /// SOPE_WAIT_FOR_CJ and SOPE_PRJ_COMPLETE equal SOPE_PPID_READY, SOPE_PRJ_READY and
        /// SOPE_PROC_END. A state stored under one name reads as the other, and two such names
        /// cannot both be case labels in one switch.
        /// </summary>
        public const int SOPE_WAIT_FOR_RCP = SOPE_PROC_IDLE;
        public const int SOPE_PPID_READY = 9;

        public const int SOPE_WAIT_FOR_PRJ = 9;
        public const int SOPE_PRJ_READY = 10;

        public const int SOPE_WAIT_FOR_CJ = 10;
        public const int SOPE_CJ_READY = 11;

        public const int SOPE_WAIT_FOR_PROC_START = 12;
        public const int SOPE_WAIT_FOR_PROC_END = 13;
        public const int SOPE_PROC_END = 14;

        public const int SOPE_PRJ_COMPLETE = 14;
        public const int SOPE_CJ_COMPLETE = 15;

        public const int SOPE_WAIT_FOR_CJ_DELETE = 16;
        public const int SOPE_CLOSE_FOUP = 17;

        public const int SOPE_UNLOAD_START = 18;
        public const int SOPE_UNLOAD_END = 19;

        /// <summary>
        /// These values choose the target queue in send_wp_msg.
        /// </summary>
        public const int ATTR_LOAD = 1;
        public const int ATTR_PROC = 2;
        public const int ATTR_UNLOAD = 3;

        public const int REQ_MSG_START = 1;
        /// <summary>
        /// Each code packs the stream number times 256 plus the function number, as the hex shows.
        /// For example, S3F17 is 3*256+17 = 785 (0x311). RSP_MSG_S6F12 is one above its request
        /// REQ_MSG_S6F11.
        /// </summary>
        public const int REQ_MSG_S1F15 = 271; // 0x10F
        public const int REQ_MSG_S1F17 = 273; // 0x111
        public const int REQ_MSG_S3F17 = 785; // 0x311
        public const int REQ_MSG_S3F23 = 791; // 0x317
        public const int REQ_MSG_S15F13 = 3853; // 0xF0D
        public const int REQ_MSG_S16F11 = 4107; // 0x100B
        public const int REQ_MSG_S14F9 = 3593; // 0xE09
        public const int REQ_MSG_S14F11 = 3595; // 0xE0B
        public const int REQ_MSG_S6F11 = 1547; // 0x60B
        public const int RSP_MSG_S6F12 = 1548; // 0x60C

        /// <summary>
        /// Starting at 0x8000 keeps these command codes above every packed message code listed
        /// here, the highest of which is 0x100B. The stop codes take the top of the 16-bit range.
        /// </summary>
        public const int REQ_LOAD = 32768; // 0x8000
        public const int REQ_PROC = 32769; // 0x8001
        public const int REQ_UNLOAD = 32770; // 0x8002
        public const int REQ_STOP = 65534; // 0xFFFE
        public const int REQ_ERR_STOP = 65535; // 0xFFFF

        /// <summary>
        /// send_wp_msg dereferences these workers without a null check, so each must be assigned
        /// before a message is sent to it.
        /// </summary>
        public static WpLoad wp_load;
        public static WpProc wp_proc;
        public static WpUnload wp_unload;
        public static formMonitor wp_monitor;

        /// <summary>
        /// wp_complete_count only changes through bump_wp_count. wp_end_reservation is set to 1 and
        /// reset to 0 through its own accessors.
        /// </summary>
        public static int wp_complete_count;
        public static int wp_end_reservation;
        private static int control_mode;
        private static int access_mode;

        public static int v_transfer_status;
        public static int v_portid;
        public static String v_carid;
        public static int v_load_carid_status;
        public static int v_slotmap_status;
        public static int v_slot_count;
        public static int v_subst_count;
        public static String v_location;
        public static String v_usage;
        public static int v_association_status;
        public static int v_access_status;
        public static String v_rcpid;
        public static String v_prjid;
        public static String v_cjid;


        /// <summary>
        /// These are reached only through the set_/get_ pairs below, one value per worker plus the
        /// monitor.
        /// </summary>
        private static int load_state;
        private static int proc_state;
        private static int unload_state;
        private static int monitor_state;

        public static String carid = "";
        public static String rcpid = "";
        public static String prjid = "";
        public static String cjid = "";
        public static String usage = "";
        public static String location = "";

        /// <summary>
        /// Defaults are port 1 and equipment 1 until set_port is called.
        /// </summary>
        public static int active_port = 1;
        public static int eqid = 1;

        public static int job_count = 0;
        public static int job_index = 0;
        /// <summary>
        /// Becomes 1 only after a positive job count is read, which turns setup_job_info into a
        /// cached lookup.
        /// </summary>
        private static int job_setup_flag = 0;


        /// <summary>
        /// This is the value type marshalled field by field into unmanaged memory. para2 and para3
        /// travel as raw pointer values, and nothing here copies or frees what they point to.
        /// </summary>
        public struct DSH_WP_MSG
        {
            public int code;
            public int end_status;
            public int para1;
            public IntPtr para2;
            public IntPtr para3;
        }

        public static IntPtr get_monitor_handle()
        {
            return wp_monitor.Handle;
        }

        public static void bump_wp_count()
        {
            wp_complete_count++;
        }

        public static int get_wp_count()
        {
            return wp_complete_count;
        }

        public static void set_carid(String cid)
        {
            carid = cid;
        }

        public static String get_carid()
        {
            return carid;
        }

        public static void set_rcpid(String rid)
        {
            rcpid = rid;
        }

        public static String get_rcpid()
        {
            return rcpid;
        }

        public static void set_prjid(String pid)
        {
            prjid = pid;
        }

        public static String get_prjid()
        {
            return prjid;
        }

        public static void set_cjid(String cid)
        {
            cjid = cid;
        }

        public static String get_cjid()
        {
            return cjid;
        }

        public static void set_usage(String usg)
        {
            usage = usg;
        }

        public static String get_usage()
        {
            return usage;
        }

        public static void set_location(String loc)
        {
            location = loc;
        }

        public static String get_location()
        {
            return location;
        }

        public static void set_port(int ptn)
        {
            active_port = ptn;
        }

        public static int get_port()
        {
            return active_port;
        }

        public static void reset_end_reservation()
        {
            wp_end_reservation = 0;
        }

        public static void set_end_reservation()
        {
            wp_end_reservation = 1;
        }

        public static int get_end_reservation()
        {
            return wp_end_reservation;
        }

        public static void set_control_mode(int mode)
        {
            control_mode = mode;
        }

        public static int get_control_mode()
        {
            return control_mode;
        }

        public static void set_access_mode(int mode)
        {
            access_mode = mode;
        }

        public static int get_access_mode()
        {
            return access_mode;
        }

        public static void set_load_state(int st)
        {
            load_state = st;
        }

        public static void set_proc_state(int st)
        {
            proc_state = st;
        }

        public static void set_unload_state(int st)
        {
            unload_state = st;
        }

        public static void set_monitor_state(int st)
        {
            monitor_state = st;
        }

        public static int get_load_state()
        {
            return load_state;
        }

        public static int get_proc_state()
        {
            return proc_state;
        }

        public static int get_unload_state()
        {
            return unload_state;
        }

        public static int get_monitor_state()
        {
            return monitor_state;
        }

        public static void send_wp_msg(int attr, int code, int end_status, 
                                       int para1, IntPtr para2, IntPtr para3)
        {            
            DSH_WP_MSG msg_buff = new DSH_WP_MSG();
            msg_buff.code = code;
            msg_buff.end_status = end_status;
            msg_buff.para1 = para1;
            msg_buff.para2 = para2;
            msg_buff.para3 = para3;

            // The allocation is sized to the struct. Ownership passes with the pointer to the
            // receiver, which must call FreeCoTaskMem after reading it, as wait_msg does.
            IntPtr msg = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(
                         System.Runtime.InteropServices.Marshal.SizeOf(msg_buff));

            // fDeleteOld is false because freshly allocated memory holds no earlier structure to
            // release.
            System.Runtime.InteropServices.Marshal.StructureToPtr(msg_buff, msg, false);           
            
            switch (attr)
            {
                case ATTR_LOAD:
                    // The message is queued before the event is set, so a woken worker finds it. A
                    // worker with no event still sees it when wait_msg polls the queue every 10
                    // ms.
                    wp_load.msg_queue.put(msg);
                    if (wp_load.trigEvent != null)
                    {
                        wp_load.trigEvent.Set();
                    }
                    break;
                case ATTR_PROC:
                    wp_proc.msg_queue.put(msg);
                    if (wp_proc.trigEvent != null)
                    {
                        wp_proc.trigEvent.Set();
                    }
                    break;
                case ATTR_UNLOAD:
                    wp_unload.msg_queue.put(msg);
                    if (wp_unload.trigEvent != null)
                    {
                        wp_unload.trigEvent.Set();
                    }
                    break;
                default:
                    break;
            }
            return;
        }

        public static int setup_job_info()
        {
            if (job_setup_flag == 0)
            {
                job_count = job_list.JOB_set_info_on_engine(1);
                
                // A count of zero or less is logged and shown in a modal box that blocks the
                // calling thread. The flag stays 0, so the next call queries the engine again.
                if (job_count <= 0)
                {
                    formMain.fm.OutLog(" !! job_count = " + job_count.ToString());

                    System.Windows.Forms.MessageBox.Show("  !! Host WP Simulation - ** No Job available **");
                }
                else
                {                                       
                    // Once set, later calls skip the engine and return the stored job_count.
                    job_setup_flag = 1;                  
                }
            }   
         
            // This returns the fresh result on a first or failed attempt, otherwise the cached
            // count.
            return (job_count);
        }        
    }
}
