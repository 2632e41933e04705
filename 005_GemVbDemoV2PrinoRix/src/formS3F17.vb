Public Class formS3F17
    Const MAX_ID As Integer = 256
    Const WM_s3f17count As Integer = 3000
    Public Shared h_this As System.IntPtr = CType(0, System.IntPtr)
    Dim carid_count As Integer
    Dim carid_list(MAX_ID - 1) As String
    Dim carname_list(MAX_ID - 1) As String
    Dim cact_info_flag As Integer = 0
    Dim rsp_info As ObdeLia.DshCarActionRsp
    Public eqid As Integer = 0

    Dim obj_info As New ObdeLia.PrilavelCarAction()

    Dim next_attr As Integer = 0
    Dim attr_count As Integer = 0

    Shared Sub OutLog(ByVal str As String)
        DshLog.log(str)
        formid.fm.CrLf()
    End Sub

    '' ロード時: カーリア情報読込、Actionリスト設定、Attrリスト設定、MIDリスト表示、SUBSTIDリスト表示
    Private Sub formS3F17_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = 0
        Me.Left = formid.fm.Left + formid.fm.Width
        h_this = Me.Handle

        setup_list()            ' DshCar setup
        setup_action()          ' action list setting
        setup_attr()            ' attr list setting
        lstAttr.Items.Clear()   ' attr list clear
        setup_mid()             ' mid no list
        setup_subst()           ' substrate id list

        cbAttrCount.SelectedIndex = 2
        cbPort.SelectedIndex = 0
        cbInterval.SelectedIndex = 4    ' 1000msec
    End Sub

    Private Sub formS3F17_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        obj_info.Dispose()

        formid.fS3F17(eqid) = Nothing
        formid.fm.btnS3F17.Enabled = True
        class_form_info.reset_form_info(eqid, class_form_info.FX_S3F17)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub setup_list()
        Dim car_info As New ObdeLia.DshCar(eqid)
        carid_count = car_info.get_id_list(carid_list, carname_list, MAX_ID)

        cbCarId.Items.Clear()
        cbCarId.Text = "----"
        If carid_count > 0 Then
            For i As Integer = 0 To carid_count - 1
                cbCarId.Items.Add(carid_list(i))
            Next
            cbCarId.SelectedIndex = 0
        End If
    End Sub

    Private Sub setup_action()
        cbAction.Items.Clear()
        cbAction.Items.AddRange(New Object() {"Bind", "CancelBind", "CancelCarrier", "CancelCarrierAtPort", _
            "CancelCarrierNotification", "CancelCarrierOut", "CarrierIn", "CarrierNotification", _
            "CarrierOut", "CarrierReCreate", "CarrierRelease", "ProceedWithCarrier"})
        cbAction.SelectedIndex = 0      ' Bind selected
    End Sub

    Private Sub setup_attr()
        cbAttrId.Items.Clear()
        cbAttrId.Items.AddRange(New Object() {"ObjType", "ObjId", "Capacity", "CarrierAccessingStatus", _
            "CarrierIDStatus", "ContentMap", "LocationID", "SlotMap", _
            "SlotMapStatus", "SubStrateCount", "Usage"})
        cbAttrId.SelectedIndex = 0      ' ObjType select
    End Sub

    Private Sub setup_mid()
        cbMid.Items.Clear()
        For i As Integer = 1 To 25
            cbMid.Items.Add("MID-" + i.ToString("0000"))
        Next
        cbMid.SelectedIndex = 0
    End Sub

    ' substrate ID
    Private Sub setup_subst()
        cbSubstId.Items.Clear()
        For i As Integer = 1 To 25
            cbSubstId.Items.Add("SUBST-" + i.ToString("0000"))
        Next
        cbSubstId.SelectedIndex = 0
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        setup_list()
    End Sub

    Private Sub btnInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInit.Click
        Dim act_idx As Integer = cbAction.SelectedIndex
        Dim port_no As Integer = cbPort.SelectedIndex + 1  ' 引数はPort-1から始まるので+1
        Dim id As String = cbCarId.Text

        attr_count = cbAttrCount.SelectedIndex + 1
        next_attr = 0

        obj_info = New ObdeLia.PrilavelCarAction(eqid, cbAction.Text, id, port_no)
        lstAttr.Items.Clear()
        cact_info_flag = 1
        OutLog("BtnInit - next_attr=" + next_attr.ToString _
                            + " attr_count=" + attr_count.ToString)
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        OutLog("BtnAdd - next_attr=" + next_attr.ToString _
                            + " attr_count=" + attr_count.ToString)
        If next_attr >= attr_count Then
            OutLog("  !! all attr set already")
            Return
        End If
        Dim attr_idx As Integer = cbAttrId.SelectedIndex
        Dim attr_str As String = "Objtype"              ' all_select=objecttype
        Dim name As String = cbAttrId.Text
        Dim id As String = cbCarId.Text

        Dim lot_size As Integer = Convert.ToInt32(txtSlotCount.Text)

        Select Case attr_idx
            Case 0                          ' ObjectType
                obj_info.add_para(name, attr_str)
            Case 1                          ' ObjectID
                obj_info.add_para(name, id)
            Case 2                          ' Capacity
                obj_info.add_para(name, lot_size)
            Case 3                          ' CarrierAccessingStatus
                obj_info.add_para(name, Convert.ToInt32(txtAccStatus.Text))
            Case 4                          ' CarrierIDStatus
                obj_info.add_para(name, Convert.ToInt32(txtIdStatus.Text))
            Case 5                          ' ContentMap
                obj_info.add_para(name, lot_size)
                For i As Integer = 0 To lot_size - 1
                    Dim mid_no As String = cbMid.Items(i).ToString
                    Dim substid_id As String = cbSubstId.Items(i).ToString
                    obj_info.list(next_attr).content_map.add_info(mid_no, substid_id)
                Next
            Case 6                          ' LocationID
                obj_info.add_para(name, txtLocation.Text)
            Case 7                          ' SlotMap
                obj_info.add_para(name, lot_size)
                For i As Integer = 0 To lot_size - 1
                    obj_info.list(next_attr).slot_map.add_info(i + 1)      ' "123"
                Next
            Case 8                          ' SlotMapStatus
                obj_info.add_para(name, Convert.ToInt32(txtMapStatus.Text))
            Case 9                          ' SubstrateCount
                obj_info.add_para(name, Convert.ToInt32(txtSubstCount.Text))
            Case 10                         ' Usage
                obj_info.add_para(name, txtUsage.Text)
            Case Else
                OutLog(" !! attr error ")
                Return
        End Select
        lstAttr.Items.Add(cbAttrId.Text)    ' 追加されたAttrIDをリストボックスへ表示する。
        next_attr += 1
    End Sub

    Private Sub btnSetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetAll.Click
        cbAttrCount.SelectedIndex = 10
        btnInit_Click(sender, e)

        For i As Integer = 0 To 10
            cbAttrId.SelectedIndex = i
            btnAdd_Click(sender, e)
        Next
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If cact_info_flag <> 1 Then
            OutLog(" !! no data setting")
            Return
        End If
        rsp_info = New ObdeLia.DshCarActionRsp()

        disp_car_act_info.disp_DshCardAction(obj_info)

        Dim ss3f17 As New ObdeLia.DshS3F17Send(eqid, obj_info)

        Dim ei As Integer
        If formid.fm.get_send_mode() = 0 Then       ' callback mode
            ei = ss3f17.send_s3f17(rsp_info, cback_s3f17, CUInt(317))
            OutLog("  s3f17_info.send_s3f17() ei = " + ei.ToString)
        Else                                        ' block mode
            ei = ss3f17.send_wait(rsp_info)
            OutLog("  S3F17 send_wait() ei = " + ei.ToString)
            If ei = 0 Then
                disp_port.disp_DshCarActionRsp(rsp_info)
                rsp_info.Dispose()
                ' Continuous sending counts the reply and lets the next tick send, as the callback does.
                If t1_enabled Then
                    send_count += 1
                    txtCount.Text = send_count.ToString
                    ready_flag = 1
                End If
            End If
        End If

        lstAttr.Items.Clear()      ' AttrList clear
    End Sub

    '' callback
    '' 呼び出し後にDshCarActionRespのObjectを開放している
    Shared cback_s3f17 As New ObdeLia.PrilavelCallback.callback_s3f17(AddressOf callback_s3f17)
    Shared ready_flag As Integer = 0
    Shared cont_flag As Integer = 0
    Shared send_count As Integer = 0
    Shared t1_enabled As Boolean = False

    Shared Function callback_s3f17(ByVal eqid As Integer, ByVal end_status As Integer, ByRef rsp_info As ObdeLia.DshCarActionRsp, ByVal upara As UInteger) As Integer
        DshLog.log("  ! DshS3F17Send Callback() end_status = " + end_status.ToString + vbCrLf)
        If end_status = 0 Then
            disp_port.disp_DshCarActionRsp(rsp_info)
            ' 連続送信時のM/S
            If t1_enabled Then
                send_count += 1
                ObdeLia.dsh_lib.SendMessage(h_this, WM_s3f17count, 0, 0)
                ready_flag = 1
            End If
        End If
        ' Objectを開放する
        rsp_info.Dispose()
        Return 0
    End Function

    '' 連続送信開始ボタンイベント
    Private Sub btnCont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCont.Click
        If cont_flag = 0 Then
            send_count = 0
            txtCount.Text = send_count.ToString
            cont_flag = 1          ' cont_flag ON !
            timer1.Interval = System.Convert.ToInt32(cbInterval.Text.Trim())
            timer1.Enabled = True
            t1_enabled = True

            btnCont.Text = "S3F17送信停止"
            ready_flag = 1
        Else
            cont_flag = 0
            ready_flag = 0
            timer1.Enabled = False

            btnCont.Text = "S3F17連続送信"
        End If
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        If cont_flag = 1 AndAlso ready_flag = 1 Then
            ready_flag = 0
            btnSend_Click(sender, e)
        End If
    End Sub

    '' 送信回数表示, 次の送信を許可
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_s3f17count
                txtCount.Text = send_count.ToString
                ready_flag = 1
        End Select
        MyBase.WndProc(m)
    End Sub
End Class
