''' <summary>
''' The job schedule library (dsh_joblist.dll). Output buffers are filled by the native side and must
''' be sized by the caller.
''' </summary>
Module job_list
    Declare Function JOB_setup_job_list Lib "dsh_joblist.dll" (ByVal eqid As Integer, ByVal file As String, ByVal errstr As IntPtr) As Integer
    Declare Function JOB_get_carid Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal carid As IntPtr) As Integer
    Declare Function JOB_get_rcpid Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal rcpid As IntPtr) As Integer
    Declare Function JOB_get_rcpbody Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal rcpbody As IntPtr) As Integer
    Declare Function JOB_get_prjid Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal prjid As IntPtr) As Integer
    Declare Function JOB_get_cjid Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal cjid As IntPtr) As Integer
    Declare Function JOB_get_usage Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal usage As IntPtr) As Integer
    Declare Function JOB_get_location Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal location As IntPtr) As Integer
    Declare Function JOB_get_rcp_para_count Lib "dsh_joblist.dll" (ByVal index As Integer) As Integer
    Declare Function JOB_get_rcp_para Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal para_index As Integer, ByVal name As IntPtr, ByVal value As IntPtr) As Integer
    Declare Function JOB_get_slot_info Lib "dsh_joblist.dll" (ByVal index As Integer, ByVal slot_index As Integer, ByRef slotid As Integer, ByVal mid As IntPtr, ByVal substid As IntPtr, ByVal location As IntPtr) As Integer
    Declare Function JOB_src_job_index Lib "dsh_joblist.dll" (ByVal carid As String) As Integer
    Declare Function JOB_set_info_on_engine Lib "dsh_joblist.dll" (ByVal flag As Integer) As Integer
End Module
