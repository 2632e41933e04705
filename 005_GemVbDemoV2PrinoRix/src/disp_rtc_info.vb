' Logs one reticle record; its id, location and type are unmanaged ANSI C-string pointers
' converted with Marshal.PtrToStringAnsi, while counts and statuses print directly, and no blank
' line follows.
Imports ObdeLia
Imports System.Runtime.InteropServices

Friend Class disp_rtc_info

Private Shared Sub OutLog(ByVal str As String)
  DshLog.log(str & vbLf)

End Sub


Public Shared Sub disp_TRTC_INFO(ByRef info As ObdeLia.TRTC_INFO)
  OutLog(" ----- Reticle Information --------")
  OutLog(" rtcid = " & Marshal.PtrToStringAnsi(info.rtcid))
  OutLog(" exposure count = " & info.expo_count.ToString())
  OutLog(" quaification times = " & info.q_time.ToString())
  OutLog(" Id status = " & info.id_status.ToString())
  OutLog(" allocation status = " & info.alloc_status.ToString())
  OutLog(" location id = " & Marshal.PtrToStringAnsi(info.location))
  OutLog(" reticle type = " & Marshal.PtrToStringAnsi(info.rtc_type))

End Sub

End Class
