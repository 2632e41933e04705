Option Explicit On
Option Strict On

Imports ObdeLia

''' <summary>
''' Handles S6F11 event reports: finds the trigger command for the CEID, then copies the report's
''' values into the library variables and PrilavelWpInfo.
''' </summary>
Class CE_proc
  '-----------------------------------------------------------------------------
  ' ＣＥ処理　（Ｓ６Ｆ１１受信時の処理）
  '-----------------------------------------------------------------------------

  ' ロードポートのプロパティ
  Private Const PT_1 = 1
  Private Const PT_2 = 2

  ''' <summary>
  ''' Shared by all calls. S6F11_Process resets it at the start, so only the current report sets it.
  ''' </summary>
  Private Shared trig_request As Integer = 0

  Private Shared Sub OutLog(ByVal str As String)
    DshLog.log(str + vbLf)
  End Sub

  ''' <summary>
  ''' Returns the trigger kind: 0 none, 1 load, 2 proc, 3 unload. The checks run in that order, so a
  ''' CEID matching several gets the first.
  ''' </summary>
  Public Shared Function S6F11_Process(ByVal eqid As Integer, _
                                       ByRef info As PrilavelCeContent) As Integer

    trig_request = 0

    ' ---- トリガー要求コマンドの判定 -----------
    If WP_MSG.scan_ce_for_load(info.ceid) = 1 Then
      trig_request = DshWpInfo.ATTR_LOAD
    ElseIf WP_MSG.scan_ce_for_proc(info.ceid) = 1 Then
      trig_request = DshWpInfo.ATTR_PROC
    ElseIf WP_MSG.scan_ce_for_unload(info.ceid) = 1 Then
      trig_request = DshWpInfo.ATTR_UNLOAD
    End If

    Dim ce As New DshCE(eqid, info.ceid)

    Dim vid As UInt32
    ' A CEID with no case here, or an empty case, changes nothing, but its trigger kind is still
    ' returned.
    Select Case info.ceid

      Case 2 ' LinkTest

      Case 999

      Case 100
        vid = 8194
        ' scan_ce_link returns 0 once a value with this VID has been found and passed to
        ' set_value.
        Dim ret_int As Integer = scan_ce_link(eqid, info, vid)
        If ret_int = 0 Then
        End If

      Case 200
      Case 201

      Case 2200 ' Equipment_MultiEnd.. イベント
        vid = 256
        Dim ret_int As Integer = scan_ce_link(eqid, info, vid)
        If ret_int = 0 Then
        End If

      Case 2201, 2202 ' MaterialEvent / ProcessLotEvent
      Case 15600 ' InspectionResult_MultiStart...イベント

      Case 15792 ' LoadPortA.Transfer - TransferBlocked
        Dim ret_int As Integer = RP_LoadPortProc(eqid, info)
        If ret_int <> 0 Then OutLog("  ????????????? RpPortProc() ei=" + ret_int.ToString)

      Case 15793 ' LoadPortA.Transfer - N2AtoReadyToLoad
        Dim ret_int As Integer = RP_LoadPortProc(eqid, info)

      Case 15794 ' LoadPortA.Transfer -AccessMode&ReadyToLoad(Manual)
        Dim ret_int As Integer = RP_LoadPortProc(eqid, info)
        If ret_int <> 0 Then OutLog("**** CE_LoadWaitingForHost Rp_LoadPortProc() error ei=" + ret_int.ToString)

        ' トリガー要求コマンド有りの場合
        If trig_request <> 0 Then
          ' Read after RP_LoadPortProc, so any 8201 value carried in this report has already been
          ' passed to set_value.
          Dim v As New DshV(eqid, 8201)
          ' PtrToStringAnsi returns Nothing when the pointer is IntPtr.Zero.
          Dim str As String = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(v.value)
          DshWpInfo.carid = str
        End If
      Case 15795 ' LoadPortA.Transfer - LoadRequest

        Dim ret_int As Integer = RP_LoadPortProc(eqid, info)
        ' トリガー要求コマンド有りの場合
        If trig_request <> 0 Then
          Dim v As New DshV(eqid, 8201)
          Dim str As String = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(v.value)
          DshWpInfo.carid = str

          If trig_request <> 0 Then
            Dim cir As New DshCar(str)
            If cir.valid = False Then
              ' Leaves the Select; the caller still gets trig_request.
              Exit Select
            End If
            cir.Dispose()

          End If
        End If

      Case 15796 ' LoadPortA.Transfer - Mapping
        Dim ret_int As Integer = RP_LoadPortProc(eqid, info)
        ' トリガー要求コマンド有りの場合
        If trig_request <> 0 Then
          If ret_int = 0 Then
          End If
        End If

      Case 15799 ' LoadPortA.Transfer - Unloading
      Case 15800 ' LoadPortA.Transfer - Complete
      Case 15797 ' LoadPortA.Transfer - AccessModeChange(Auto)
      Case 15798 ' LoadPortA.Transfer - None

      Case 15801 ' LoadPortA.Transfer - NeedProcessCarrier
      Case 15808 ' LoadPortA.Transfer - ReadyToUnload
      Case 15809 ' LoadPortA.Transfer - UnloadRequest
      Case 15810 ' LoadPortA.Transfer - N2Purge
      Case 15811 ' LoadPortA.Transfer - CarrierDocked

      Case 15812, 15813, 15814, 15815 ' LoadPortA.Transfer - CarrierOpen / CarrierRemoved / CarrierClamp / CarrierUnClamp

      Case 15816 ' LoadPortA.Transfer - CarrierWaitingForHost
      Case 15817 ' LoadPortA.Transfer - BeginMapping
      Case 15824 ' LoadPortA.Transfer - MappingInProcess
      Case 15825 ' LoadPortA.Transfer - MappingComplete
      Case 15826 ' LoadPortA.Transfer - ClampReleasing
      Case 15827 ' LoadPortA.Transfer - Clamping
      Case 15828 ' LoadPortA.Transfer - ClampingHold
      Case 15829 ' LoadPortA.Transfer - UnClampingHold

      Case 15856 ' LoadPortA.Transfer - LoadPortReserve
      Case 15857 ' LoadPortA.Transfer - LoadPortUnreserve

      Case 15858, 15859 ' LoadPortA.Transfer - VacuuityReady / ManualLoad

      Case 15861 ' LoadPortA.Transfer - EFEMBuffterLoad

    End Select

    Return trig_request

  End Function

  ''' <summary>
  ''' Searches the reports in order and stops at the first match. Returns 0 if found, and -1 if
  ''' there are no reports or none holds the VID.
  ''' </summary>
  Private Shared Function scan_ce_link(ByVal eqid As Integer, _
                                       ByRef info As PrilavelCeContent, _
                                       ByVal vid As UInt32) As Integer
    Dim i, r_ren As Integer

    If info.count = 0 Then Return -1
    For i = 0 To info.count - 1
      r_ren = scan_rp_link(eqid, info.rp_list(i), vid)
      If r_ren = 0 Then Return 0
    Next i
    Return -1
  End Function
  Private Shared Function scan_rp_link(ByVal eqid As Integer, _
                                        ByRef rinfo As PrilavelRpContent, _
                                        ByVal vid As UInt32) As Integer
    Dim i, r_ren As Integer

    If rinfo.count = 0 Then Return -1
    For i = 0 To rinfo.count - 1
      r_ren = scan_set_v(eqid, rinfo.v_list(i), vid)
      If r_ren = 0 Then Return 0
    Next i
    Return -1

  End Function
  ''' <summary>
  ''' Recursive. Format 0 is a list: value points to an array of size pointers, and each pointer
  ''' leads to a PrilavelV_Value that is searched in turn. A list of size 0 returns 0, which callers
  ''' treat as found and stop searching.
  ''' </summary>
  Private Shared Function scan_set_v(ByVal eqid As Integer, _
                                       ByRef vinfo As PrilavelV_Value, _
                                       ByVal vid As UInt32) As Integer

    Dim v As DshV
    Dim i, j, size, ret_int As Integer
    Dim result() As System.IntPtr
    Dim sts As PrilavelV_Value

    If vinfo.vid = vid Then
      v = New DshV(eqid, vid)
      ' Returns 0 whatever set_value returns.
      ret_int = v.set_value(vinfo.value)
      Return 0

    Else
      If vinfo.format = 0 Then ' list
        size = vinfo.size
        If size = 0 Then Return -1
        ReDim result(size - 1)
        ' Copies the size element pointers out of the list before each one is read.
        System.Runtime.InteropServices.Marshal.Copy(vinfo.value, result, 0, size)
        For i = 0 To size - 1
          sts = New PrilavelV_Value
          System.Runtime.InteropServices.Marshal.PtrToStructure(result(i), sts)
          j = scan_set_v(eqid, sts, vid)
          If j = 0 Then Return 0
        Next i
      End If
      Return -1
    End If
  End Function

  ''' <summary>
  ''' Looks up VIDs 8199 to 8205 in the report and stores each into PrilavelWpInfo. A missing VID
  ''' sets the result to -1 but does not stop the rest, so the values that were found are still
  ''' stored.
  ''' </summary>
  Private Shared Function RP_LoadPortProc(ByVal eqid As Integer, _
                                          ByRef info As PrilavelCeContent) As Integer
    Dim ret_int, ret As Integer

    ret_int = 0

    ' One variable is reused: set_id switches it to each VID before format and value are read.
    Dim v As New DshV(eqid)
    Dim vid As UInt32

    vid = 8199
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      DshWpInfo.v_transfer_status = DshLib.DshPtrFmtDataInt(v.format, v.value)
    Else
      ret_int = -1
    End If

    vid = 8200
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      Dim int_port As Integer
      int_port = DshLib.DshPtrFmtDataInt(v.format, v.value)
      DshWpInfo.set_port(int_port)

    Else
      ret_int = -1
    End If

    vid = 8201 'LoadCarrierid
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      OutLog("  S6F11 SV_LoadCarId = " + System.Runtime.InteropServices.Marshal.PtrToStringAnsi(v.value))
      DshWpInfo.v_carid = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(v.value)

    Else
      ret_int = -1
    End If

    vid = 8202
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      DshWpInfo.v_load_carid_status = DshLib.DshPtrFmtDataInt(v.format, v.value)
    Else
      ret_int = -1
    End If

    vid = 8203
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      DshWpInfo.v_slotmap_status = DshLib.DshPtrFmtDataInt(v.format, v.value)
    Else
      ret_int = -1
    End If

    vid = 8204
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      DshWpInfo.v_association_status = DshLib.DshPtrFmtDataInt(v.format, v.value)
    Else
      ret_int = -1
    End If

    vid = 8205
    ret = scan_ce_link(eqid, info, vid)
    If ret = 0 Then
      v.set_id(vid)
      DshWpInfo.v_access_status = DshLib.DshPtrFmtDataInt(v.format, v.value)
    Else
      ret_int = -1
    End If

    Return ret_int

  End Function

End Class
