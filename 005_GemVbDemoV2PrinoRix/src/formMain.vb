Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Public Class formMain

    Dim gem_class As ObdeLia.DshEngine
    Dim eq_class(7) As ObdeLia.DshEquipment
    Public eqid As Integer

    Private Shared sys_err As Integer = 0

    Dim eq_cnf_file_list(7) As String
    Dim host_cnf_file_list(7) As String

    Dim xtag As Integer = 0

    Dim HSMS_state(7) As Integer

    Public fhsms As formHsmsState = Nothing

    Public Shared fm As formMain
    Public Shared h_main As IntPtr
    Public Shared disp_ce_mode As Integer
    Public poll_class As New poll

    Public BASE_DIR As String

    Private f_SendReq As formSendReq

    Dim strmW As IO.StreamWriter = Nothing
    Dim strmR As IO.StreamReader = Nothing

    Private Const side_file As String = "side.txt"
    Private Const backup_file As String = "backup.txt"

    Private Const ERROR_ALREADY_EXISTS As Integer = 183

    Private Shared app_mutex As IntPtr = IntPtr.Zero

    Dim s1f13_send As Integer = 0

    '' +++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Message ID define for process multiple ACK
    '' +++++++++++++++++++++++++++++++++++++++++++++++++
    Const WM_btn As Integer = 3000
    Const WM_comm_state As Integer = 3001
    Const WM_s6f11_count As Integer = 3002
    Const WM_s5f1_count As Integer = 3003

    Const BTN_ENABLE As Integer = 0
    Const BTN_CANCEL As Integer = 1
    Const BTN_DISABLE As Integer = 2

    Public f_debug As formDebug = Nothing
    Public block_mode As Integer = 1

    Private ce_disp_mode As Integer = 1

    Private Const LogMonEXE As String = "..\logmon2\logmon2.exe"

    ''' <summary>
    ''' The callbacks are held in Shared fields so the delegates passed to enable and disable stay
    ''' referenced for the whole run, not only during the call.
    ''' </summary>
    Private Shared cback_enable As New ObdeLia.PrilavelCallback.callback_enable(AddressOf callback_enable)
    Private Shared cback_disable As New ObdeLia.PrilavelCallback.callback_disable(AddressOf callback_disable)

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' xtag stops this handler from running twice while the form is open; FormClosing sets it
        ' back to 0.
        If (xtag <> 0) Then Return
        xtag += 1
        fm = Me
        formMain.fm = Me

        formid.fm = Me
        ' Kept in a Shared field because the Shared callbacks have no form instance and reach the
        ' form only through this handle.
        h_main = Me.Handle

        Me.Left = 0
        Me.Top = 0

        BASE_DIR = System.Environment.CurrentDirectory

        btnStart.Focus()

        If (xtag = 1) Then
            Dim fintro As New formIntro
            fintro.ShowDialog()
        End If

        xtag = 2

        ''' init
        cbSide.SelectedIndex = read_side()

        ' Setting SelectedIndex raises SelectedIndexChanged, so block_mode becomes 1 (blocking,
        ' wait) through the handler. Index 0 is non-blocking with callback.
        cbBlock.SelectedIndex = 1
        btn_control(False)

        ' The named mutex is shared by every process that asks for the same name. If error 183
        ' comes back, another instance made it first. Then sys_err blocks btnStart and the log
        ' form is never created, which is why FormClosing checks sys_err before touching it.
        If (check_multiple_app_start()) Then
            MessageBox.Show("DshEngine APP二重起動です。" + vbLf + _
            "ｴﾝｼﾞﾝを起動できません。終了させてください。")
            sys_err = 1
            Return
        End If

        formid.fLog = New formLog
        formid.fLog.fm = Me
        formid.fLog.Tag = 0
        formid.fLog.Show()

        ' From here log output goes to the log form's handle, so OutLog calls need this to have
        ' run.
        DshLog.init_log(formid.fLog.Handle)

        lampGEMconnection.BackColor = Color.Black
        lampHSMS.BackColor = Color.Black
        lampLoad.BackColor = Color.Black
        lampProc.BackColor = Color.Black
        lampUnload.BackColor = Color.Black

        ' Places the main form to the right of the log window.
        Me.Left = formid.fLog.Width

        f_debug = New formDebug
        f_debug.Show()
        f_debug.Visible = False

        ''' DshEngine class では log が Enable , データ保存がconfigure
        ObdeLia.DshEngine.set_common_log_mode(2, 6)

        reset_active_eq_tab()
        cbBackup.SelectedIndex = read_backup()

        ObdeLia.HSMS.init_icode_name()
        set_eq_cnf_file_list()

        ' This also raises cbCeDisp's handler, so ce_disp_mode and disp_ce_mode both start at 1
        ' (detailed).
        cbCeDisp.SelectedIndex = 1
        disp_ce_mode = cbCeDisp.SelectedIndex

        cbInfo.SelectedIndex = 0

        formAckSet.restore_ack_list()

        Me.Left = formid.fLog.Width

        DshWpInfo.init_WP_state()

        OutLog( _
        "***** ObdeLia Library Demo Program Start *****" + vbLf)

        btnSN_Click(sender, e)

    End Sub

    '' FormClosing event
    Private Sub formMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' btnStart is disabled while the engine runs, so closing is refused until the engine has
        ' been stopped.
        If (Not btnStart.Enabled) Then
            e.Cancel = True
            MessageBox.Show("ｴﾝｼﾞﾝを停止してから終了してください。")
            Return
        End If

        ' Only an instance that passed the duplicate check created the log form, so with sys_err 1
        ' both steps are skipped.
        If (sys_err = 0) Then
            close_app_mutex()

            formid.fLog.Tag = 2
            formid.fLog.Close()
        End If

        ''' set Backup flag
        save_side()
        save_backup()

        If (f_debug Is Nothing = False) Then
            formDebug.close_enable = True
            f_debug.Close()
        End If

        xtag = 0
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Engine Start/Stop
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Public Sub set_form_prop(ByVal f As Form)
        f.Icon = Me.Icon
        f.MaximizeBox = False
        f.FormBorderStyle = FormBorderStyle.FixedSingle
    End Sub

    Public Shared active_eq_tab(7) As Integer

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If (sys_err <> 0) Then Return

        Dim ec As New ObdeLia.DshEC(5)

        ' SIDE is fixed here for this engine. ck_host and ck_equip read it, so changing cbSide
        ' afterwards has no effect until the engine is restarted. Index 0 is host, 1 is equipment.
        SIDE = cbSide.SelectedIndex
        btnStart.Enabled = False
        btnStop.Enabled = True

        gem_class = New ObdeLia.DshEngine
        If (SIDE = 0) Then
            ' The leading backslash makes every \dshgemlib path relative to the root of the
            ' current drive, not to BASE_DIR.
            gem_class.comm_file = "\dshgemlib\cnf\comm_host.def"
        Else
            gem_class.comm_file = "\dshgemlib\cnf\comm_eq.def"
        End If

        gem_class.common_log_path = "\dshgemlib\logx\"
        gem_class.common_log_file = "common.log"

        ''' Initialize
        ObdeLia.PrilavelDebug.set_log_form_handle(formid.fLog.Handle)
        ObdeLia.PrilavelDebug.set_WM(WM_comm_state)

        ''' set max eqid
        gem_class.max_eqid = 2

        gem_class.common_log_max_line = 100000

        ' 0 means success. Any other value disposes the engine at once and restores Start/Stop, so
        ' nothing else on this path runs.
        Dim ei As Integer = gem_class.start()
        If (ei = 0) Then
            ''' Set MDLN length free
            ObdeLia.DshEngine.mdln_len_free(1)

            ' Maps the list index to a width. Index 0 (U4) gives 4; anything else gives 2,
            ' including -1 when nothing is chosen.
            Dim type_DataFormat As Integer = cbFormat.SelectedIndex
            If (type_DataFormat = 0) Then
                type_DataFormat = 4
            Else
                type_DataFormat = 2
            End If

            Call class_DataFormat.setup_data_format(Me, gem_class, type_DataFormat)

            ''' rsp_sent_wait_time
            ObdeLia.DshEngine.rsp_sent_wait_time = 5000

            OutLog("  ** rsp_sent_wait_time = " + ObdeLia.DshEngine.rsp_sent_wait_time.ToString + " ms")

            btnEqStart.Enabled = True
            btnEqStart.Focus()

            ' Polling begins only after the data format and the wait time are in place.
            poll_class.start_poll()

            OutLog("---- Engine Started successfully ------------")
            OutLog("")
        Else
            gem_class.Dispose()
            btnStart.Enabled = True
            btnStop.Enabled = False
            OutLog("---- Engine Start Failed --------------------")
        End If

    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ''hsms timer stop
        timer_hsms.Enabled = False

        ''' equipment stop: btnEqStop_Click stops the eqid selected in cbEqid
        For i As Integer = 0 To 7
            If (active_eq_tab(i) <> 0) Then
                cbEqid.SelectedIndex = i
                Me.btnEqStop_Click(sender, e)
            End If
        Next

        ''' engine stop
        poll_class.stop_poll()
        gem_class.stop()

        Me.timer3.Enabled = False
        timer_hsms.Enabled = False

        reset_active_eq_tab()

        btnStart.Enabled = True
        btnStop.Enabled = False

        ' Child windows are closed after the engine has stopped, and the engine is disposed only
        ' after that.
        For i As Integer = 0 To 7
            close_child_window(i)
        Next

        btn_control(False)
        gem_class.Dispose()
        btnStart.Focus()
        OutLog("")
        OutLog("---- Engine Stopped -- ----------------------")

    End Sub

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Equipment start / stop
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnEqStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEqStart.Click
        If (eq_class(Me.eqid) IsNot Nothing) Then
            OutLog("!! EQ already active")
            Return
        End If

        If (ObdeLia.DshEquipment.msg_free_mode = False) Then
            OutLog("  * poll message memory free mode = false - APP must make free")
        Else
            OutLog("  * poll message memory free mode = true - APP should not make free( free by gemclass )")
        End If
        ''' clear HSMS_state
        HSMS_state(eqid) = 1

        Dim default_file_name As String = ""
        ' eqid follows the combo from here on. Every per-equipment array below is indexed with it,
        ' 0 to 7.
        eqid = cbEqid.SelectedIndex

        If (ck_equip()) Then
            ' The equipment side loads equipXX.cnf and the host side hostXX.cnf for the same eqid.
            ' Both lists are filled in formMain_Load.
            eq_class(eqid) = New ObdeLia.DshEquipment(eqid, eq_cnf_file_list(eqid), cbBackup.SelectedIndex)
            btnS3F17.Enabled = False
            btnPort.Enabled = False
            btnS2F41.Enabled = False
            btnS2F49.Enabled = False
        Else
            btnS3F17.Enabled = True
            btnPort.Enabled = True
            btnS2F41.Enabled = True
            btnS2F49.Enabled = True
            eq_class(eqid) = New ObdeLia.DshEquipment(eqid, host_cnf_file_list(eqid), cbBackup.SelectedIndex)

            ' Only the host side reads the job schedule.
            setup_host_job_list()
        End If
        Dim ei As Integer = eq_class(eqid).start(default_file_name)
        ' Each step runs only if the one before returned 0: start, then reserved variables, then
        ' message registration.
        If (ei = 0) Then
            ''' set required variables
            ei = class_SetRsvdVar.set_reserved_variable(Me, eqid, eq_class)
        End If

        If (ei = 0) Then
            Dim sobj As New SECS2_MsgReg(eqid)
            sobj.eq_class = eq_class(eqid)
            ei = sobj.set_SECS2_msg()

            setup_eq_info_list()
            ' Marked active only after the ID lists exist. btnEnable_Click refuses an equipment
            ' whose entry is still 0.
            active_eq_tab(eqid) = 1

            ' Polling starts last, once the messages are registered.
            eq_class(eqid).start_poll(poll.poll_event)

            btnEqStop.Enabled = True
            btn_control(True)
            btnEqStart.Enabled = False
            btnEnable.Focus()

            timer_hsms.Interval = 1000
            timer_hsms.Enabled = True

            ' timer_hsms ends up ticking every 50 ms; the 1000 set just before is replaced.
            timer_hsms.Interval = 50
            timer_hsms.Enabled = True

            timer4.Interval = 1000
            timer4.Enabled = True

            btnEnable.Focus()

            OutLog("---- Equipment Started Successfully ---------")
            OutLog("")

        Else
            btnEqStart.Enabled = True
            eq_class(eqid).stop()
            ' The slot is cleared, so Eq Start can be pressed again.
            eq_class(eqid).Dispose()
            eq_class(eqid) = Nothing
            OutLog("---- Equipment Start Failed -----------------")
        End If
    End Sub

    Private Sub btnEqStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEqStop.Click
        lampHSMS.BackColor = Color.Black
        ' Stops the equipment selected in cbEqid.
        Me.eqid = cbEqid.SelectedIndex
        If (eq_class(eqid) Is Nothing) Then
            OutLog("!! EQ not active")
            Return
        End If

        ' The work-process scenario is stopped first.
        Me.btnWpStop_Click(sender, e)

        ' Cleared before stop() so the loop below counts this equipment as inactive.
        active_eq_tab(eqid) = 0
        eq_class(eqid).stop()

        ' btnEnable is off once enable has been accepted, so disable is sent only when
        ' communication is enabled or still pending.
        If (btnEnable.Enabled = False) Then
            Dim ei As Integer = eq_class(eqid).disable(UInteger.MaxValue, cback_disable, 0)
            OutLog(" disable ei = " + ei.ToString)
        End If

        Dim i As Integer
        ' i reaches 8 only when no entry is active. The equipment buttons are then reset while the
        ' engine keeps running, so Start stays off and Stop on.
        For i = 0 To 7
            If (active_eq_tab(i) <> 0) Then
                Exit For
            End If
        Next
        If (i >= 8) Then
            btn_control(False)
            btnEqStart.Enabled = True
            btnStart.Enabled = False
            btnStop.Enabled = True

            timer_hsms.Enabled = False
            timer2.Enabled = False
        End If

        eq_class(eqid).stop_poll()
        eq_class(eqid).Dispose()
        class_form_info.close_all_form()
        ' Set to Nothing so btnEqStart_Click no longer reports this eqid as active.
        eq_class(eqid) = Nothing

        lampGEMconnection.BackColor = Color.Black
        btnStop.Focus()
        OutLog("")
        OutLog("---- Equipment Stopped ----------------------")
    End Sub

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Equipment Independent Operation
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnAl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAl.Click
        ' Each window button makes a new form for the current eqid and turns itself off, so a
        ' second copy cannot be opened from here. set_form_info records the form so
        ' class_form_info.close_all_form can close it when the equipment stops.
        formid.fAL(Me.eqid) = New formAL
        formid.fAL(eqid).eqid = Me.eqid
        formid.fAL(eqid).Show()
        btnAl.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_AL, formid.fAL(eqid))
    End Sub

    Private Sub btnCar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCar.Click
        formid.fCAR(Me.eqid) = New formCAR
        formid.fCAR(Me.eqid).eqid = Me.eqid
        formid.fCAR(Me.eqid).Show()
        btnCar.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_CAR, formid.fCAR(eqid))
    End Sub

    Private Sub btnCe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCe.Click
        formid.fCE(Me.eqid) = New formCE
        formid.fCE(Me.eqid).eqid = Me.eqid
        formid.fCE(Me.eqid).Show()
        btnCe.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_CE, formid.fCE(eqid))
    End Sub

    Private Sub btnCj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCj.Click
        formid.fCJ(Me.eqid) = New formCJ
        formid.fCJ(Me.eqid).eqid = Me.eqid
        formid.fCJ(Me.eqid).Show()
        btnCj.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_CJ, formid.fCJ(eqid))
    End Sub

    Private Sub btnDv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDv.Click
        formid.fDV(Me.eqid) = New formDV
        formid.fDV(Me.eqid).eqid = Me.eqid
        formid.fDV(Me.eqid).Show()
        btnDv.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_DV, formid.fDV(eqid))
    End Sub

    Private Sub btnEc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEc.Click
        formid.fEC(Me.eqid) = New formEC
        formid.fEC(Me.eqid).eqid = Me.eqid
        formid.fEC(Me.eqid).Show()
        btnEc.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_EC, formid.fEC(eqid))
    End Sub

    Private Sub btnLimit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimit.Click
        formid.fLIMIT(Me.eqid) = New formLIMIT
        formid.fLIMIT(Me.eqid).eqid = Me.eqid
        formid.fLIMIT(Me.eqid).Show()
        btnLimit.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_LIMIT, formid.fLIMIT(eqid))
    End Sub

    Private Sub btnPp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPp.Click
        formid.fPP(Me.eqid) = New formPP
        formid.fPP(Me.eqid).eqid = Me.eqid
        formid.fPP(Me.eqid).Show()
        btnPp.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_PP, formid.fPP(eqid))
    End Sub

    Private Sub btnFpp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFpp.Click
        formid.fFPP(Me.eqid) = New formFPP
        formid.fFPP(Me.eqid).eqid = Me.eqid
        formid.fFPP(Me.eqid).Show()
        btnFpp.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_FPP, formid.fFPP(eqid))
    End Sub

    Private Sub btnPrj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrj.Click
        formid.fPRJ(Me.eqid) = New formPRJ
        formid.fPRJ(Me.eqid).eqid = Me.eqid
        formid.fPRJ(Me.eqid).Show()
        btnPrj.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_PRJ, formid.fPRJ(eqid))
    End Sub

    Private Sub btnRcp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRcp.Click
        formid.fRCP(Me.eqid) = New formRCP
        formid.fRCP(Me.eqid).eqid = Me.eqid
        formid.fRCP(Me.eqid).Show()
        btnRcp.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_RCP, formid.fRCP(eqid))
    End Sub

    Private Sub btnRp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRp.Click
        formid.fRP(Me.eqid) = New formRP
        formid.fRP(Me.eqid).eqid = Me.eqid
        formid.fRP(Me.eqid).Show()
        btnRp.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_RP, formid.fRP(eqid))
    End Sub

    Private Sub btnSpool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpool.Click
        formid.fSPOOL(Me.eqid) = New formSPOOL
        formid.fSPOOL(Me.eqid).eqid = Me.eqid
        formid.fSPOOL(Me.eqid).Show()
        btnSpool.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_SPOOL, formid.fSPOOL(eqid))
    End Sub

    Private Sub btnSubst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubst.Click
        formid.fSUBST(Me.eqid) = New formSUBST
        formid.fSUBST(Me.eqid).eqid = Me.eqid
        formid.fSUBST(Me.eqid).Show()
        btnSubst.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_SUBST, formid.fSUBST(eqid))
    End Sub

    Private Sub btnSv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSv.Click
        formid.fSV(Me.eqid) = New formSV
        formid.fSV(Me.eqid).eqid = Me.eqid
        formid.fSV(Me.eqid).Show()
        btnSv.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_SV, formid.fSV(eqid))
    End Sub

    Private Sub btnV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnV.Click
        formid.fV(Me.eqid) = New formV
        formid.fV(Me.eqid).eqid = Me.eqid
        formid.fV(Me.eqid).Show()
        btnV.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_V, formid.fV(eqid))
    End Sub

    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        formid.fTRACE(Me.eqid) = New formTRACE
        formid.fTRACE(Me.eqid).eqid = Me.eqid
        formid.fTRACE(Me.eqid).Show()
        btnTrace.Enabled = False

        '' form_info
        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_TRACE, formid.fTRACE(eqid))
    End Sub

    Private Sub btnTermMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTermMsg.Click
        formid.fS10F1(Me.eqid) = New formS10F1
        formid.fS10F1(Me.eqid).eqid = Me.eqid
        btnTermMsg.Enabled = False
        formid.fS10F1(Me.eqid).Show()

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_S10F1, formid.fS10F1(eqid))
    End Sub

    Private Sub btnMsgSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMsgSend.Click
        f_SendReq = New formSendReq
        formid.fSendReq(eqid) = f_SendReq
        btnMsgSend.Enabled = False
        f_SendReq.Show()

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_SendReq, formid.fSendReq(eqid))
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Communicaiton State
    '' ++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click

        ' enable is called only for an equipment that btnEqStart_Click marked active.
        If (active_eq_tab(eqid) = 0) Then
            OutLog("  ?? 装置が開始していません。" + vbLf)
            Return
        End If

        Dim ei As Integer = eq_class(eqid).enable(cback_enable, 111)
        OutLog("  enable() ei = " + ei.ToString + vbLf)

        ' Any value of 0 or more counts as accepted. Yellow means requested but not yet confirmed,
        ' until the callback turns the lamp lime or black.
        If (ei >= 0) Then
            btnEnable.Enabled = False
            btnDisable.Enabled = True
            btnCancel.Enabled = True
            lampGEMconnection.BackColor = Color.Yellow
        End If
    End Sub

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Callback function
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Shared Function callback_enable(ByVal eqid As Integer, _
                                            ByVal end_status As Integer, ByVal upara As UInteger) As Integer

        DshLog.log("  ! enable callback() end_status = " + end_status.ToString + vbLf)

        If (end_status = 0) Then

            ObdeLia.dsh_lib.SendMessage(h_main, WM_comm_state, 1, 0)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_CANCEL, 0)
        Else
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_ENABLE, 1)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_DISABLE, 0)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_CANCEL, 0)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_comm_state, 0, 0)
        End If

        Return 0
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim ei As Integer = eq_class(eqid).cancel()
        OutLog("  enbale cancel() ei=" + ei.ToString + vbLf)
        ' Buttons and lamp are reset only when cancel returns 0.
        If (ei = 0) Then
            btnEnable.Enabled = True
            btnDisable.Enabled = False
            btnCancel.Enabled = False
            lampGEMconnection.BackColor = Color.Black
        End If
    End Sub

    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        Dim ei As Integer = eq_class(eqid).disable(UInteger.MaxValue, cback_disable, 0)
        OutLog(" disable() ei=" + ei.ToString + vbLf)
        ' Cancel is turned off whatever disable returns; Enable and Disable change only on 0.
        btnCancel.Enabled = False
        If (ei = 0) Then
            btnEnable.Enabled = True
            btnDisable.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Also Shared and message-driven. A nonzero end_status keeps the lamp lime, turns Enable on
    ''' and Disable off. Status 0 turns the lamp black.
    ''' </summary>
    Private Shared Function callback_disable(ByVal eqid As Integer, _
    ByVal end_status As Integer, ByVal upara As UInteger) As Integer

        DshLog.log("  ! disable callback() end_status = " + end_status.ToString + vbLf)

        If (end_status <> 0) Then
            ObdeLia.dsh_lib.SendMessage(h_main, WM_comm_state, 1, 0)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_ENABLE, 1)
            ObdeLia.dsh_lib.SendMessage(h_main, WM_btn, BTN_DISABLE, 0)
        Else
            ObdeLia.dsh_lib.SendMessage(h_main, WM_comm_state, 0, 0)
        End If

        Return 0
    End Function

    '' +++++++++++++++++++++++++++++++++++++++++++++++++
    ''  HSMS State
    '' +++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub reset_fhsms()
        fhsms = Nothing
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  common info window
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Function get_s6f11_disp_mode() As Integer
        ' Returns the value copied in formMain_Load. Later selections in cbCeDisp go to
        ' ce_disp_mode, which get_ce_disp_mode returns.
        Return disp_ce_mode
    End Function

    Private Sub btnAck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAck.Click
        Dim fsAck As New formAckSet
        btnAck.Enabled = False
        fsAck.Show()
    End Sub

    Private Sub txtCommState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (eq_class(eqid) Is Nothing) Then Return
        Dim comm_state As Integer = eq_class(eqid).comm_state
        OutLog("  EQ comm state = " + comm_state.ToString + vbCrLf)

        If (comm_state = 5) Then
        Else
        End If


    End Sub

    Private Sub btnRtc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnPod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub btnS2F41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F41.Click
        formid.fS2F41(Me.eqid) = New formS2F41
        formid.fS2F41(Me.eqid).eqid = Me.eqid
        formid.fS2F41(Me.eqid).Show()
        btnS2F41.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_S2F41, formid.fS2F41(eqid))
    End Sub

    Private Sub btnS2F49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS2F49.Click
        formid.fS2F49(Me.eqid) = New formS2F49
        formid.fS2F49(Me.eqid).eqid = Me.eqid
        formid.fS2F49(Me.eqid).Show()
        btnS2F49.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_S2F49, formid.fS2F49(eqid))
    End Sub

    Private Sub btnS3F17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS3F17.Click
        formid.fS3F17(Me.eqid) = New formS3F17
        formid.fS3F17(Me.eqid).eqid = Me.eqid
        formid.fS3F17(Me.eqid).Show()
        btnS3F17.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_S3F17, formid.fS3F17(eqid))
    End Sub

    Private Sub btnPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPort.Click
        formid.fPORT(Me.eqid) = New formPort
        formid.fPORT(Me.eqid).eqid = Me.eqid
        formid.fPORT(Me.eqid).Show()
        btnPort.Enabled = False

        class_form_info.set_form_info(eqid, _
        class_form_info.FORMCLASS_TYPE.CLASS_PORT, formid.fPORT(eqid))
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  EQ INFO LIST
    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public ceid_list(7) As DshIdList
    Public alid_list(7) As DshIdList

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Setup Host Job List
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub setup_host_job_list()
        ' A 128-byte unmanaged buffer receives the error text as an ANSI string. It is freed on
        ' both paths.
        Dim i_list As IntPtr = Marshal.AllocCoTaskMem(128)

        Dim path As String = "\dshgemlib\cnf\JobSche.txt"

        OutLog("  * JobList setup" + vbLf)
        ' A negative return means failure, and the text is read before the buffer is freed.
        If (job_list.JOB_setup_job_list(eqid, path, i_list) < 0) Then
            OutLog("Job_setup_job_list() error " + Marshal.PtrToStringAnsi(i_list))
            CrLf()
        End If
        Marshal.FreeCoTaskMem(i_list)
        OutLog("  * JobList setup end" + vbLf)
    End Sub

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Backup
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Private Sub save_side()
        ' A relative name, so the file lands in the current directory. The index is written with
        ' no line break.
        strmW = New IO.StreamWriter(side_file)

        Dim str As String = cbSide.SelectedIndex.ToString()
        strmW.Write(str)
        strmW.Close()
    End Sub

    ''' <summary>
    ''' A missing file or an empty first line gives 0 (host). Any nonzero number gives 1, so a saved
    ''' -1 from an empty selection also reads back as 1. Text that is not an integer makes
    ''' Convert.ToInt32 throw FormatException.
    ''' </summary>
    Private Function read_side() As Integer
        Dim i As Integer = 0

        If (IO.File.Exists(side_file) = True) Then
            strmR = New IO.StreamReader(side_file)
            Dim str As String = ""

            If (InlineAssignHelper(str, strmR.ReadLine()) Is Nothing = False) Then
                If (Convert.ToInt32(str) <> 0) Then
                    i = 1
                End If
            End If
            strmR.Close()
        End If

        Return i
    End Function

    '' Sideの値
    Public SIDE As Integer = 1

    Public Function get_side() As Integer
        Return SIDE
    End Function

    ''' <summary>
    ''' SIDE values other than 0 and 1 make both ck_host and ck_equip return False. SIDE is 1 until
    ''' the engine is started.
    ''' </summary>
    Public Function ck_host() As Boolean
        If (SIDE = 0) Then Return True
        Return False
    End Function

    Public Function ck_equip() As Boolean
        If (SIDE = 1) Then Return True
        Return False
    End Function

    Private Sub save_backup()
        strmW = New IO.StreamWriter(backup_file)

        Dim str As String = cbBackup.SelectedIndex.ToString()
        strmW.Write(str)
        strmW.Close()
    End Sub

    ''' <summary>
    ''' Same rules as read_side: missing or empty gives 0, and any nonzero integer gives 1.
    ''' </summary>
    Private Function read_backup() As Integer
        Dim i As Integer = 0

        If (IO.File.Exists(backup_file) = True) Then
            strmR = New IO.StreamReader(backup_file)
            Dim str As String = ""

            If (InlineAssignHelper(str, strmR.ReadLine()) Is Nothing = False) Then
                If (Convert.ToInt32(str) <> 0) Then
                    i = 1
                End If
            End If
            strmR.Close()
        End If

        Return i
    End Function

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Application Multiple start check 
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++

    Private Function check_multiple_app_start() As Boolean
        Dim last_err As Integer
        Dim s As String = "DSHGEMLIB_APP_MUTEX"
        app_mutex = ObdeLia.dsh_lib.CreateMutex(CType(0, IntPtr), True, s)

        last_err = ObdeLia.dsh_lib.GetLastError()

        If (last_err = ERROR_ALREADY_EXISTS) Then
            Return True
        End If
        Return False
    End Function

    Private Sub close_app_mutex()
        ObdeLia.dsh_lib.CloseHandle(app_mutex)
        app_mutex = IntPtr.Zero
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Log
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub OutLog(ByVal str As String)
        ' Every line gets a trailing LF, so OutLog("x" + vbLf) leaves a blank line and CrLf writes
        ' two LFs.
        DshLog.log(str + vbLf)
    End Sub

    Public Sub CrLf()
        OutLog(vbLf)
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub reset_active_eq_tab()
        For i As Integer = 0 To 7
            active_eq_tab(i) = 0
        Next
    End Sub

    Private Sub set_eq_cnf_file_list()
        eq_cnf_file_list(0) = "\dshgemlib\cnf\equip00.cnf"
        eq_cnf_file_list(1) = "\dshgemlib\cnf\equip01.cnf"
        eq_cnf_file_list(2) = "\dshgemlib\cnf\equip02.cnf"
        eq_cnf_file_list(3) = "\dshgemlib\cnf\equip03.cnf"
        eq_cnf_file_list(4) = "\dshgemlib\cnf\equip04.cnf"
        eq_cnf_file_list(5) = "\dshgemlib\cnf\equip05.cnf"
        eq_cnf_file_list(6) = "\dshgemlib\cnf\equip06.cnf"
        eq_cnf_file_list(7) = "\dshgemlib\cnf\equip07.cnf"

        host_cnf_file_list(0) = "\dshgemlib\cnf\host00.cnf"
        host_cnf_file_list(1) = "\dshgemlib\cnf\host01.cnf"
        host_cnf_file_list(2) = "\dshgemlib\cnf\host02.cnf"
        host_cnf_file_list(3) = "\dshgemlib\cnf\host03.cnf"
        host_cnf_file_list(4) = "\dshgemlib\cnf\host04.cnf"
        host_cnf_file_list(5) = "\dshgemlib\cnf\host05.cnf"
        host_cnf_file_list(6) = "\dshgemlib\cnf\host06.cnf"
        host_cnf_file_list(7) = "\dshgemlib\cnf\host07.cnf"
    End Sub

    ''' <summary>
    ''' New empty lists replace any left from an earlier start of this eqid before they are filled.
    ''' </summary>
    Private Sub setup_eq_info_list()
        alid_list(eqid) = New DshIdList(0, 0, 0)
        ceid_list(eqid) = New DshIdList(0, 0, 0)

        setup_id_list.setup_ce_list(eqid, ceid_list(eqid))
        setup_id_list.setup_al_list(eqid, alid_list(eqid))
    End Sub

    Private Sub close_child_window(ByVal i As Integer)
        If (formid.fS10F1(i) Is Nothing = False) Then formid.fS10F1(i).Close()
        If (formid.fAL(i) Is Nothing = False) Then formid.fAL(i).Close()
        If (formid.fCAR(i) Is Nothing = False) Then formid.fCAR(i).Close()
        If (formid.fCE(i) Is Nothing = False) Then formid.fCE(i).Close()
        If (formid.fCJ(i) Is Nothing = False) Then formid.fCJ(i).Close()
        If (formid.fDV(i) Is Nothing = False) Then formid.fDV(i).Close()
        If (formid.fEC(i) Is Nothing = False) Then formid.fEC(i).Close()
        If (formid.fLIMIT(i) Is Nothing = False) Then formid.fLIMIT(i).Close()
        If (formid.fPP(i) Is Nothing = False) Then formid.fPP(i).Close()
        If (formid.fPRJ(i) Is Nothing = False) Then formid.fPRJ(i).Close()
        If (formid.fRCP(i) Is Nothing = False) Then formid.fRCP(i).Close()
        If (formid.fRP(i) Is Nothing = False) Then formid.fRP(i).Close()
        If (formid.fSPOOL(i) Is Nothing = False) Then formid.fSPOOL(i).Close()
        If (formid.fSUBST(i) Is Nothing = False) Then formid.fSUBST(i).Close()
        If (formid.fSV(i) Is Nothing = False) Then formid.fSV(i).Close()
        If (formid.fTRACE(i) Is Nothing = False) Then formid.fTRACE(i).Close()
        If (formid.fV(i) Is Nothing = False) Then formid.fV(i).Close()
    End Sub

    ''' <summary>
    ''' True enables every equipment operation and disables engine start; False does the reverse.
    ''' Scenario buttons are set only for True: Start on, Stop and end reservation off, and Monitor
    ''' on only while class_wp_ope has no monitor form.
    ''' </summary>
    Private Sub btn_control(ByVal f As Boolean)
        '' +++++++++++++++++++++++++++++++++++++++++++++++++
        ''                 Engine
        '' +++++++++++++++++++++++++++++++++++++++++++++++++
        btnStart.Enabled = Not f
        btnEqStart.Enabled = f
        btnEqStop.Enabled = f
        btnStop.Enabled = f
        '' ++++++++++++++++++++++++++++++++++++++++++++++++++
        ''  change communication state
        '' ++++++++++++++++++++++++++++++++++++++++++++++++++
        btnEnable.Enabled = f
        btnDisable.Enabled = f
        btnCancel.Enabled = f
        '' +++++++++++++++++++++++++++++++++++++++++++++++
        ''                 SxxFxx
        '' +++++++++++++++++++++++++++++++++++++++++++++++
        btnV.Enabled = f
        btnEc.Enabled = f
        btnSv.Enabled = f
        btnDv.Enabled = f
        btnCe.Enabled = f
        btnRp.Enabled = f
        btnAl.Enabled = f
        btnPp.Enabled = f
        btnTrace.Enabled = f
        btnSpool.Enabled = f
        btnLimit.Enabled = f
        btnCar.Enabled = f
        btnPrj.Enabled = f
        btnCj.Enabled = f
        btnRcp.Enabled = f

        btnTermMsg.Enabled = f
        btnSubst.Enabled = f
        btnS2F41.Enabled = f
        btnS2F49.Enabled = f
        btnS3F17.Enabled = f
        btnPort.Enabled = f

        btnMsgSend.Enabled = f
        '' +++++++++++++++++++++++++++++++++++++++++++++++++++
        ''           ScienarioOperation
        '' +++++++++++++++++++++++++++++++++++++++++++++++++++
        grbScienario.Enabled = f
        If (f = True) Then
            btnWpStart.Enabled = True
            btnWpStop.Enabled = False
            btnLoadStop.Enabled = False
            If (class_wp_ope.f_monitor Is Nothing) Then
                btnMonitor.Enabled = True
            Else
                btnMonitor.Enabled = False
            End If
        End If
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OutLog("++++++++++ m_count = " + ObdeLia.DshLib.m_count.ToString + "+++++" + vbLf)
    End Sub

    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ObdeLia.DshLib.m_print()
    End Sub

    Private Sub btnSN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSN.Click
        OutLog("")
        OutLog("----- 製品情報 --------------------------------")
        OutLog("")

        Dim str As String = ObdeLia.DshEngine.get_SN()
        OutLog("  " + str + vbLf)
        OutLog("")

        OutLog("----- File Time Stamp -----")

        Dim s_run_dir As String = System.Environment.CurrentDirectory
        Dim s_xsn_dir As String = System.Environment.SystemDirectory

        OutLog("  Current Directory内")
        disp_time_stamp(s_run_dir, "dshgemlib.dll")
        disp_time_stamp(s_run_dir, "obdelia.dll")
        disp_time_stamp(s_run_dir, "dshdr2.dll")
        disp_time_stamp(s_run_dir, "dshgemxsn.dll")
        disp_time_stamp(s_run_dir, "GemCsDemoV2.exe")


        OutLog("")
    End Sub

    Private Sub disp_time_stamp(ByVal dir As String, ByVal fname As String)
        ' Pads names to 20 characters so the colons line up; longer names are not cut.
        Dim len As String = fname.PadRight(20, " "c)

        Dim fpath As String = dir + "\" + fname
        If (IO.File.Exists(fpath) = True) Then
            Dim w_time As DateTime = System.IO.File.GetLastWriteTime(fpath)
            OutLog("     " + len + " : " + w_time.ToString)
        Else
            OutLog("     " + len + " : N/A")
        End If
    End Sub

    Private Sub btnCkBackup_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCkBackup.Click
        ' Needs a selected item, because SelectedIndex -1 would make Items.Item throw. Load sets
        ' it to 0 (ALL).
        Dim ebxptr As Integer = cbInfo.SelectedIndex
        class_ExamineBackupFile.ExamineBackupFile(Me, ebxptr, cbInfo.Items.Item(ebxptr).ToString())
    End Sub

    Private Sub btnS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cycles 0, 1, 2, 0 on each press. The value is sent before the counter advances.
        Dim ei As Integer = eq_class(eqid).set_S1F13_send(s1f13_send)

        OutLog(" s1f13_send set val=" + s1f13_send.ToString + "  ei=" + ei.ToString)
        s1f13_send = s1f13_send + 1
        If (s1f13_send > 2) Then
            s1f13_send = 0
        End If

    End Sub

    Private Sub btnG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ObdeLia.HSMS.D_set_fpt_flag(0)

        Dim i As Integer = eq_class(eqid).S1F13_send

        OutLog(" s1f13_send get val=" + i.ToString)
    End Sub

    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''   Control WP Busy Lamp on/off
    '' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Custom messages are numbered from WM_btn (3000), so subtracting it turns each one into a
        ' small case key. For example, 3000 gives 0, 3001 gives 1, 3013 gives 13, and 3020 to 3022
        ' give the load, process and unload lamps. Any other message matches no case and only goes
        ' on to MyBase.WndProc.
        Select Case m.Msg - WM_btn
            ''' WM_btn
            ''   WP 1 - wparam=0 IDLE(BUSY OFF)  1 = BUSY ON
            ''   ESC 1 - wparam = 0 --> 
            ''           wparam = 1 --> lparam= 0 IDLE(BUSY OFF) lparam != 0 BUSY ON
            Case BTN_ENABLE
                Dim t As Boolean = True
                If (CType(m.LParam, Integer) = 0) Then
                    t = False
                End If
                Select Case CType(m.WParam, Integer)
                    Case 0
                        Me.btnEnable.Enabled = t
                    Case 1
                        Me.btnCancel.Enabled = t
                    Case 2
                        Me.btnDisable.Enabled = t
                End Select
            ' Key 1 is WM_comm_state. WParam 0 turns the connection lamp black; any other value
            ' turns it lime.
            Case 1 ''' enable / disable / canceled
                If (CType(m.WParam, Integer) = 0) Then
                    lampGEMconnection.BackColor = Color.Black
                Else
                    lampGEMconnection.BackColor = Color.Lime
                End If
            ' Key 13 means the scenario has ended, so it is stopped and the Start/Stop pair is
            ' swapped back.
            Case 13 ''' Program end
                class_wp_ope.stop_WP(Me, gem_class)
                Me.btnWpStart.Enabled = True
                Me.btnWpStop.Enabled = False
            ' Keys 20 to 22 drive the three lamps: WParam zero turns the lamp black, nonzero turns
            ' it lime.
            Case 20 ''' Light Load
                If (m.WParam = IntPtr.Zero) Then
                    lampLoad.BackColor = Color.Black
                Else
                    lampLoad.BackColor = Color.Lime
                End If
            Case 21 ''' Light Proc
                If (m.WParam = IntPtr.Zero) Then
                    lampProc.BackColor = Color.Black
                Else
                    lampProc.BackColor = Color.Lime
                End If
            Case 22 ''' Light Unload
                If (m.WParam = IntPtr.Zero) Then
                    lampUnload.BackColor = Color.Black
                Else
                    lampUnload.BackColor = Color.Lime
                End If

        End Select
        MyBase.WndProc(m)

    End Sub

    Private Sub btnTransaction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ObdeLia.HSMS.D_set_fpt_flag(1)

        OutLog("")
        OutLog("----- Incomplete Transaction on dshgemlib engine")
        Dim ei As Integer = ObdeLia.DshEquipment.any_xaction_on_send_req_queue(eqid)
        OutLog("    send request = " + ei.ToString)
        ei = ObdeLia.DshEquipment.any_xaction_on_recv_rsp_queue(eqid)
        OutLog("    recv response= " + ei.ToString)
        ei = ObdeLia.DshEquipment.any_xaction_on_recv_req_queue(eqid)
        OutLog("    recv request = " + ei.ToString)
        ei = ObdeLia.DshEquipment.any_xaction_on_send_rsp_queue(eqid)
        OutLog("    send response= " + ei.ToString)

        ' One 8000-byte buffer serves both lists. Each list is copied to a string before the next
        ' call overwrites it.
        Dim i_list As IntPtr = Marshal.AllocCoTaskMem(8000)

        ei = ObdeLia.DshEquipment.get_busy_send_transaction(eqid, i_list)
        Dim send_list As String = Marshal.PtrToStringAnsi(i_list)

        OutLog("----- Send Primary Management Table List")
        OutLog(send_list)

        ei = ObdeLia.DshEquipment.get_busy_recv_transaction(eqid, i_list)
        send_list = Marshal.PtrToStringAnsi(i_list)
        OutLog("----- Recv Primary Management Table List")
        OutLog(send_list)


        Marshal.FreeCoTaskMem(i_list)

    End Sub

    Private Sub btnDebug_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDebug.Click
        btnDebug.Enabled = False
        f_debug.Visible = True
    End Sub

    Private Sub cbBlock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbBlock.SelectedIndexChanged
        block_mode = cbBlock.SelectedIndex
    End Sub

    Public Function get_send_mode() As Integer
        Return block_mode
    End Function

    Private Sub btnGC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGC.Click
        GC.Collect()
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''  Timer 
    '' ++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub timer_hsms_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer_hsms.Tick
        ' Selection state 0 lights the lamp; any other value turns it black. An empty slot (Eq Stop
        ' pressed with an eqid that has no session) is skipped.
        If eq_class(eqid) Is Nothing Then Return
        Dim hsms_selection_state As Integer = eq_class(eqid).HSMS_selection_state
        If (hsms_selection_state = 0) Then
            lampHSMS.BackColor = Color.Lime
        Else
            lampHSMS.BackColor = Color.Black
        End If
    End Sub

    Private Sub btnWpStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWpStart.Click
        ' The scenario's eqid is set before start_WP so it runs against the current equipment.
        DshWpInfo.eqid = eqid

        btnWpStart.Enabled = False
        btnWpStop.Enabled = True
        btnLoadStop.Enabled = True
        class_wp_ope.start_WP(Me, gem_class)
    End Sub

    Private Sub btnWpStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWpStop.Click
        class_wp_ope.stop_WP(Me, gem_class)
        btnWpStart.Enabled = True
        btnWpStop.Enabled = False
    End Sub
    '' ++++++++++++++++++++++++++++++++++++++++++++++
    '' 終了予約
    Private Sub btnLoadStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadStop.Click
        ' This only reserves the end. The button stays off until btnWpStart or btn_control(True)
        ' turns it back on.
        DshWpInfo.set_end_reservation()
        btnLoadStop.Enabled = False
    End Sub
    '' ++++++++++++++++++++++++++++++++++++++++++++++
    ''  WP state
    '' ++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnState.Click
        OutLog("")
        OutLog("***** WP state *********************")
        OutLog("  load    state    : " + DshWpInfo.get_load_state().ToString)
        OutLog("  process state    : " + DshWpInfo.get_proc_state().ToString())
        OutLog("  unload state     : " + DshWpInfo.get_unload_state().ToString())

    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++
    ''   WP monitor
    '' ++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub btnMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonitor.Click
        class_wp_ope.f_monitor = New formMonitor
        set_form_prop(class_wp_ope.f_monitor)
        class_wp_ope.f_monitor.Show()
        btnMonitor.Enabled = False
    End Sub

    Private Sub timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer2.Tick
    End Sub

    '' ++++++++++++++++++++++++++++++++++++++++++++++
    ''  common info window
    '' ++++++++++++++++++++++++++++++++++++++++++++++
    Private Sub cbCeDisp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCeDisp.SelectedIndexChanged
        ce_disp_mode = cbCeDisp.SelectedIndex
    End Sub

    Public Function get_ce_disp_mode() As Integer
        Return ce_disp_mode
    End Function

    ''' <summary>
    ''' Assigns and returns the value, so a ReadLine result can be stored and tested for Nothing in
    ''' one expression.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function

    Private Sub btnHSMSMon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHSMSMon.Click
        Dim nw As New class_Network

        OutLog(" My Host Name = " + nw.host_name)
        OutLog(" IP count     = " + nw.ip_count.ToString())

        For i As Integer = 0 To nw.ip_count - 1
            OutLog("    ip = " + nw.ip_list(i))
        Next

        ' Launches only when at least one address was found and no process named logmon2 is
        ' running. The first address is the only argument, and the exe path is relative to the
        ' current directory.
        If (nw.ip_count > 0) Then
            If (Process.GetProcessesByName( _
            System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(LogMonEXE))).Length = 0) Then
                System.Diagnostics.Process.Start(LogMonEXE, nw.ip_list(0))
                OutLog(" ! logmon2.exeを起動しました。")
                Return
            End If
            OutLog(" ! logmon2.exe は既に動作中です。")
        Else
            OutLog(" ! LogMon2.exeを起動できませんでした。")
        End If

    End Sub
End Class
