' Answers an S3F17 carrier action request with S3F18. s3f17 reads which object the request targets
' and routes it to the carrier path or the pod path. The carrier path decodes the request and
' takes its acknowledge code from formAckSet. For action 11 it writes each received attribute into
' the stored carrier record through DoS3F17Proc and DoProceedWithCarrier, then records substrates
' and status variables from the content map. After a positive reply it either forwards the request
' through DshWpInfo or displays the decoded action. The pod path decodes into TPACT_INFO and
' replies the same way.
Imports ObdeLia

Class s3f17_proc


    ''' <summary>
    ''' Appends a line feed so each call logs a line of its own.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        DshLog.log(str & vbLf)
    End Sub

    Public Shared Sub s3f17(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As ObdeLia.DshMessage)
        Dim action_obj As Integer
        action_obj = dsh_lib.DshGetS3F17ActionObjectIndex(smsg)
        OutLog("  action_obj=" & action_obj.ToString)

        ' An object index of 0 selects the carrier handler; every other value, including
        ' negatives, goes to the pod handler.
        If action_obj = 0 Then   '	VELVILIN_CARRIER
            s3f17_CarrierAction(eqid, trid, smsg)
        Else   'VELVILIN_PORT
            s3f17_PodAction(eqid, trid, smsg)
        End If
    End Sub

    '----------------------------------------------------

    Public Shared Sub s3f17_CarrierAction(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)

        OutLog("  S3F17 : Carrier Action Control")

        Dim acka3 As Integer = 0
        Dim ei As Integer
        Dim et As Integer = 0
        Dim rsp As New ObdeLia.DshCarActionRsp(eqid)
        Dim action_info As New PrilavelCarAction(eqid)

        ' A nonzero decode result skips all action handling and forces acka3 = 1 with one error
        ' entry.
        ei = action_info.decode(smsg)
        If (ei = 0) Then

            ' The acknowledge starts from the value configured in formAckSet entry 7, so the reply
            ' can be driven from the settings form.
            acka3 = formAckSet.get_ack_data(7)

            '------------------------------------------------------------
            ' Action Process  core.
            '------------------------------------------------------------
            Select Case (action_info.caction_index)
                ' Action indexes 0 through 10 are accepted with no processing, so acka3 keeps its
                ' configured value; only index 11 changes stored data.
                Case 0
                ' "PLACE_JOB"
                Case 1
                ' "NEW_ATTRIBUTES"
                Case 2
                ' "UPDATE_JOB_LOT_ID"
                Case 3
                ' "FOUP_CONTENT_MAP_CHANGE"
                Case 4
                ' "FOUP_ACCESS_STATE_CHANGE"
                Case 5
                ' "FOUP_CID_VERIFICATION"
                Case 6
                ' "UPDATE_FOUP_SLOT_MAP_STATE"
                Case 7
                ' "UPDATE_FOUP_ORIENTED"
                Case 8
                ' "UPDATE_FOUP_NOTCHED"
                Case 9
                ' "ASSUME_SUBSTRATE_LIST"
                Case 10
                ' "FOUP_SLOT_MAP_CHANGE"
                Case 11
                ' "PROCEED_WITH_CARRIER"
                    OutLog("  CA_ProcessWithCarrier()")
                    S3F17_ProceedWithCarrier(eqid, action_info)

                ' An unknown action index gives acka3 = 1, and the check below then asks for three
                ' error entries.
                Case Else
                    OutLog("  ??? action 不明")
                    rsp.caack = 1
                    acka3 = 1
            End Select
            '-----------------------------------
            If (acka3 <> 0) Then
                et = 3
            End If

        Else
            acka3 = 1
            et = 1
        End If

        ' The reply is built from the final acka3, and et error entries are appended with odd
        ' codes. For example, et = 3 adds codes 1, 3 and 5 with texts "err_text0" to "err_text2".
        rsp = New ObdeLia.DshCarActionRsp(acka3)
        Dim i As Integer

        For i = 0 To et - 1
            rsp.add_error(2 * i + 1, "err_text" & i.ToString)
        Next

        Dim rmsg As New PrilavelS3F18Response(eqid)
        ei = rmsg.response(trid, rsp)

        ' Only an accepted request is passed on. With a loaded DshWpInfo it is forwarded only in
        ' load states 4 and 8; otherwise the decoded action is shown on screen.
        If acka3 = 0 Then
            'call to WaferPro
            If DshWpInfo.wp_load IsNot Nothing Then

                Dim load_sts As Integer = DshWpInfo.get_load_state

                If load_sts = 4 OrElse _
           load_sts = 8 Then

                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_MSG_S3F17, 0, 0, IntPtr.Zero, IntPtr.Zero)

                End If
            Else
                'simulator mode
                disp_car_act_info.disp_DshCardAction(action_info)

            End If

        End If

        ' The decoded request, the reply and the responder are released only after the reply has
        ' been sent.
        action_info.Dispose()
        rsp.Dispose()
        rmsg.Dispose()
    End Sub

    ''' <summary>
    ''' Looks up the carrier by its ID and resets its capacity to the request's default. It then
    ''' applies every attribute and copies the content map into substrate records, the carrier's
    ''' slots and status variables.
    ''' </summary>
    Public Shared Sub S3F17_ProceedWithCarrier(ByVal eqid As Integer, ByRef info As PrilavelCarAction)
        Dim load_agv As Integer = 0
        Dim slotcount As Integer
        Dim index As Integer
        Dim i As Integer
        Dim ret As Integer = 0
        Dim carid As String
        carid = info.carid
        load_agv = 0
        Dim access_mode_manual As Integer = 0

        Dim eobj As New DshCar(eqid, carid) 'get cass location
        Dim sobj As New DshSubst(eqid)
        Dim slotinfo As Integer

        eobj.get(carid)

        eobj.capacity = info.default_capacity

        OutLog("  s3f17 carid=" + carid)
        ' Applies and stores the attributes first, so eobj.slot_count already reflects any content
        ' map received.
        ret = DoS3F17Proc(eqid, info, eobj)
        slotcount = eobj.slot_count

        If DshWpInfo.wp_load IsNot Nothing Then
            Dim load_sts As Integer = DshWpInfo.get_load_state

            ' Load state 4 marks the load for DshWpInfo and state 7 marks manual access; the flags
            ' decide the bookkeeping below.
            If (load_sts = 4) Then
                load_agv = 1
            End If

            If (load_sts = 7) Then
                access_mode_manual = 1
            End If

            If (load_agv = 1) Then
                load_agv = 1
                DshWpInfo.v_slot_count = slotcount

                ' used for change load port to inservice
                DshWpInfo.v_location = eobj.location
                DshWpInfo.v_usage = eobj.usage

            End If
        End If
        ' content map
        slotinfo = info.get_attr_pos(5)
        OutLog("  info.get_attr_pos(dsh_const.CA_ContentMap)=" + slotinfo.ToString)

        ' With no content map attribute the method returns here. The carrier then keeps what
        ' DoS3F17Proc stored, and the status variables below are not written.
        If (slotinfo < 0) Then
            Exit Sub
        End If

        ' ListCount turns a missing list into 0, so a map lacking either list processes no slots.
        Dim map_count As Integer = Math.Min(ListCount(info.list(slotinfo).content_map.subst_list), ListCount(info.list(slotinfo).content_map.lotid_list))

        DshWpInfo.v_subst_count = 0
        ' The loop covers the shorter of the carrier's slots and the map. For example, 25 slots
        ' with 13 map entries handles indexes 0 to 12.
        For index = 0 To Math.Min(slotcount, map_count) - 1


            Dim substid As String

            substid = info.list(slotinfo).content_map.subst_list(index)


            sobj = New DshSubst(eqid, substid)
            ret = sobj.get(substid)

            ' When get reports the substrate as unknown, alloc_id creates it before its lot ID is
            ' set.
            If (ret <> 0) Then
                sobj.alloc_id(substid)
            End If
            sobj.lot_id = info.list(slotinfo).content_map.lotid_list(index)

            If (load_agv = 1) Then
                DshWpInfo.v_subst_count += 1
            End If
            sobj.set()
            eobj.slot_list(index).mid = substid
        Next

        Dim vobj As DshSV

        ' Status variables 8207 and 8208 get the first entry's lot ID and substrate ID, and only
        ' when the map has at least one entry.
        If (map_count > 0) Then
            vobj = New DshSV(eqid, 8207UI)
            vobj.set_value(info.list(slotinfo).content_map.lotid_list(0))
            vobj = New DshSV(eqid, 8208UI)
            vobj.set_value(info.list(slotinfo).content_map.subst_list(0))
        End If

        ' usage
        i = info.get_attr_pos(10)

        ' Usage (attribute 10) and location (attribute 6) go to their status variables only when
        ' the request carries them.
        If (i >= 0) Then
            vobj = New DshSV(eqid, 8211UI)
            vobj.set_value(info.list(i).usage)
        End If

        ' location
        i = info.get_attr_pos(6)

        If (i >= 0) Then
            vobj = New DshSV(eqid, 8212UI)
            vobj.set_value(info.list(i).location)
        End If

        ' Stores the carrier again so the substrate IDs written into slot_list are kept.
        eobj.set()

        OutLog("  check_sim_state-1 ")
        If (load_agv = 1) Then
            DshWpInfo.v_slot_count = slotcount
        End If

        If (access_mode_manual = 1) Then
            OutLog("  check_sim_state-VELVILIN_READ_SLOTMAP ")
        End If
    End Sub

    ''' <summary>
    ''' Applies the attributes in the order received and stops at the first nonzero result. The
    ''' carrier is stored only when all of them succeed. DoProceedWithCarrier as shown returns 0 in
    ''' every case, so each attribute is applied.
    ''' </summary>
    Public Shared Function DoS3F17Proc(ByVal eqid As Integer, ByRef info As PrilavelCarAction, ByRef car_class As DshCar) As Integer
        Dim ret As Integer = 0
        Dim index As Integer = 0

        While (ret = 0 AndAlso index < info.count)
            ret = ret Or DoProceedWithCarrier(eqid, info, info.list(index), car_class)
            index = index + 1
        End While

        If (ret = 0) Then
            car_class.set()
        End If

        Return ret

    End Function

    Public Shared Function DoProceedWithCarrier(ByVal eqid As Integer, ByRef info As PrilavelCarAction, ByRef pinfo As PrilavelCarActionPara, ByRef car_class As DshCar) As Integer
        Dim ret As Integer = 0
        Dim i As Integer
        Dim slot_class As PrilavelCarSlot

        ' Each attribute index writes one carrier field. Indexes 1, 7 and 9 and any unlisted index
        ' change nothing.
        Select Case (pinfo.attr_index)
            Case 1
                Return 0

                ' cass capacity
            Case 2
                car_class.capacity = pinfo.capacity

                ' carrier access state
            Case 3
                car_class.acc_status = pinfo.access_status

                ' carrier id check state
            Case 4
                car_class.id_status = pinfo.id_status

                ' content map
            Case 5

                car_class.capacity = pinfo.capacity
                OutLog("  Do_ProceedWithCarrier capacity=" + car_class.capacity.ToString)

                ' The slot count is the smallest of the slot map, lot ID and substrate ID list
                ' lengths, further capped by capacity. For example, capacity 25 with lists of 25,
                ' 25 and 20 adds 20 slots.
                Dim map_count As Integer = Math.Min(ListCount(pinfo.slot_map.slotid_list), Math.Min(ListCount(pinfo.content_map.lotid_list), ListCount(pinfo.content_map.subst_list)))

                For i = 0 To Math.Min(CInt(pinfo.capacity), map_count) - 1
                    slot_class = New PrilavelCarSlot(pinfo.slot_map.slotid_list(i), pinfo.content_map.lotid_list(i), pinfo.content_map.subst_list(i), pinfo.location)
                    slot_class.state = pinfo.slot_map.slotid_list(i)
                    car_class.add(slot_class)
                Next

                ' carrier location
            Case 6
                car_class.location = pinfo.location

                ' partial-in and partial-out not support
            Case 7
                Return 0

                ' carrier slot map status
            Case 8
                car_class.map_status = pinfo.map_status

                ' slot map verfication
            Case 9
                'No process for OW

                ' carrier usage
            Case 10
                car_class.usage = pinfo.usage

        End Select

        Return ret
    End Function

    ''' <summary>
    ''' Decodes the pod request and, when the configured acknowledge is 0, lets PodActionProc set
    ''' it. It then replies with S3F18 and no error entries.
    ''' </summary>
    Public Shared Sub s3f17_PodAction(ByVal eqid As Integer, ByVal trid As UInt32, ByRef smsg As DshMessage)

        OutLog("  S3F17 : Pod Action Control")

        Dim acka3 As Integer
        Dim info As New TPACT_INFO
        If dsh_lib.DshDecodeS3F17_Pod(smsg, info) = 0 Then
            OutLog("    action_index = " & info.action_index.ToString & " podid = " & _
                   System.Runtime.InteropServices.Marshal.PtrToStringAnsi(info.podid) & _
                   " ptn = " & info.ptn.ToString & " attr_count = " & info.attr_count.ToString)
            acka3 = formAckSet.get_ack_data(formAckSet.ACK_S3F17)
            If acka3 = 0 Then
                acka3 = PodActionProc(eqid, info)
            End If
            ' The unmanaged parts of info are freed only after a successful decode; a failed
            ' decode skips the free and replies with acka3 = 1.
            dsh_lib.DshFreeTPACT_INFO(info)
        Else
            acka3 = 1
        End If

        Dim rsp As New ObdeLia.DshCarActionRsp(acka3)
        Dim rmsg As New PrilavelS3F18Response(eqid)
        rmsg.response(trid, rsp)
        rsp.Dispose()
        rmsg.Dispose()
    End Sub

    Private Shared Function PodActionProc(ByVal eqid As Integer, ByRef info As TPACT_INFO) As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 both for Nothing and for any object that is not an ICollection, so callers can
    ''' size loops without null checks.
    ''' </summary>
    Private Shared Function ListCount(ByVal list As Object) As Integer
        Dim items As System.Collections.ICollection = TryCast(list, System.Collections.ICollection)
        If items Is Nothing Then
            Return 0
        End If
        Return items.Count
    End Function

    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function


End Class
