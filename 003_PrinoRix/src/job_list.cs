/*
 * Declares P/Invoke bindings to dsh_joblist.dll for loading a job list and reading its entries by
 * index. JOB_setup_job_list takes an equipment id and a file and reports errors through a buffer.
 * The JOB_get_* functions read fields of the entry at a given index, JOB_get_rcp_para and
 * JOB_get_slot_info read nested items of an entry, and JOB_src_job_index looks up an index from a
 * carid. Most entry points are bound twice, once with byte[] buffers and once with IntPtr or
 * string, so callers can pass either managed arrays or unmanaged memory.
 */
using System;
using System.Runtime.InteropServices;

namespace PrinoRix
{
	class job_list
	{
        /// <summary>
        /// The byte[] form passes a pointer to the array's data, so the native side writes into the
        /// caller's array; no length is passed, so the array must be large enough for what is
        /// written.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_setup_job_list", CharSet = CharSet.Ansi)]
        public static extern int JOB_setup_job_list(int eqid, byte[] file, byte[] errstr);
        
        /// <summary>
        /// Because of CharSet.Ansi, file is converted to a null-terminated ANSI copy for the call,
        /// while errstr must point to memory the caller has allocated.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_setup_job_list", CharSet = CharSet.Ansi)]
        public static extern int JOB_setup_job_list(int eqid, string file, IntPtr errstr);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_carid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_carid(int index, byte[] carid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_carid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_carid(int index, IntPtr carid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_rcpid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_rcpid(int index, byte[] rcpid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_rcpid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_rcpid(int index, IntPtr rcpid);

        /// <summary>
        /// Only an IntPtr form exists for rcpbody, so callers must supply unmanaged memory for it.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_rcpbody", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_rcpbody(int index, IntPtr rcpbody);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_prjid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_prjid(int index, byte[] id);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_prjid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_prjid(int index, IntPtr prjid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_cjid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_cjid(int index, byte[] id);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_cjid", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_cjid(int index, IntPtr cjid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_usage", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_usage(int index, byte[] usage);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_usage", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_usage(int index, IntPtr usge);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_location", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_location(int index, byte[] location);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_location", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_location(int index, IntPtr location);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_rcp_para_count", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_rcp_para_count(int index);

        /// <summary>
        /// Both name and value are output pointers the caller allocates; para_index picks one
        /// parameter within the entry at index.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_rcp_para", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_rcp_para(int index, int para_index, IntPtr name, IntPtr value);

        /// <summary>
        /// slotid is passed by ref so the native side can write an integer back into the caller's
        /// variable, while mid, substid and location are caller-allocated buffers.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_get_slot_info", CharSet = CharSet.Ansi)]
        public static extern int JOB_get_slot_info(int index, int slot_index, ref int slotid, IntPtr mid, IntPtr substid, IntPtr location);

        /// <summary>
        /// The byte[] form passes the caller's bytes unchanged, whereas the string form below
        /// converts to ANSI first.
        /// </summary>
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_src_job_index", CharSet = CharSet.Ansi)]
        public static extern int JOB_src_job_index(byte[] carid);
        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_src_job_index", CharSet = CharSet.Ansi)]
        public static extern int JOB_src_job_index(string carid);

        [DllImport("dsh_joblist.dll", EntryPoint = "JOB_set_info_on_engine", CharSet = CharSet.Ansi)]
        public static extern int JOB_set_info_on_engine(int flag);

   	}
}
