using System;

namespace ObdeLia
{
    /// <summary>
    /// One control job attribute. attr_index (DshCjAttr) says which of the data fields is set.
    /// </summary>
    public class DshCjAttrInfo : IDisposable
    {
        public string attrid = "";
        public int attr_index = 0;
        public string str_data = "";
        public int num_data = 0;
        public DshTextList text_list;
        public int status_count = 0;
        public DshMaterialOutStatus[] mtrl_out_status;
        public int spec_count = 0;
        public DshMaterialOutSpec[] mtrl_out_spec;
        public DshPauseEvent pause_event;
        public int proc_count = 0;
        public DshProcControlSpec[] proc_control_spec;
        public DshPrjStateList prj_state_list;

        private bool disposed = false;

        public DshCjAttrInfo() { new_up(); }
        ~DshCjAttrInfo() { Dispose(); PrilavelDebug.OutLogN(13, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                if (text_list != null) text_list.Dispose();
                for (int i = 0; i < status_count; i++) mtrl_out_status[i].Dispose();
                for (int i = 0; i < spec_count; i++) mtrl_out_spec[i].Dispose();
                if (pause_event != null) pause_event.Dispose();
                for (int i = 0; i < proc_count; i++) proc_control_spec[i].Dispose();
                if (prj_state_list != null) prj_state_list.Dispose();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(13, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(13, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(13); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(13, ref nc, ref dc, ref fc); }
    }
}
