' Provides a window for creating, reading, updating and deleting car records for one equipment id
' (eqid) through a DshCar object, and logs each call's return code. On load it builds 25 slot text
' boxes, fills the car-id combo box, and shows the first record. The Set Info path rebuilds
' obj_info from the form's text boxes and stores it. Selecting an id in the combo box reloads
' obj_info and writes its values back into the boxes. obj_info, id_list and the slot boxes are
' shared by every handler, so each handler sees the result of the last load or list refresh.
Imports ObdeLia
Partial Public Class formCAR

    ''' <summary>
    ''' Equipment id passed to DshCar and used as the key in formid.fCAR, which is cleared again
    ''' when the form closes.
    ''' </summary>
    Public eqid As Integer
    Dim fm As formMain
    ''' <summary>
    ''' Number of valid entries at the front of id_list and name_list, as returned by the last
    ''' get_id_list call.
    ''' </summary>
    Dim id_count As Integer
    Const MAX_ID As Integer = 256
    ''' <summary>
    ''' id_list and name_list are parallel arrays filled by get_id_list, capped at MAX_ID entries.
    ''' </summary>
    Dim id_list(MAX_ID - 1) As String
    Dim name_list(MAX_ID - 1) As String
    Private obj_info As DshCar

    Const MAX_SLOT As Integer = 25
    ''' <summary>
    ''' Slot ids read from the 25 slot boxes by set_slot_id just before a record is built.
    ''' </summary>
    Private car_slot_id(MAX_SLOT - 1) As Integer
    Private slot_text_blk(MAX_SLOT - 1) As TextBox


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The final refresh_val is needed because setup_slotid resets the boxes to 1..25 after
    ''' setup_list may already have loaded the first record through the combo box's change event.
    ''' </summary>
    Private Sub formCAR_Load(sender As Object, e As EventArgs) Handles Me.Load
        fm = formid.fm

        Me.Top = 0
        Me.Left = fm.Left + fm.Width

        obj_info = New DshCar(eqid, " ")


        init_slot_text()
        setup_list()
        setup_slotid()

        refresh_val()
    End Sub

    Private Sub formCAR_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Clearing the registry entry and re-enabling the main form's Car button lets a new window
        ' for this eqid be opened later.
        formid.fCAR(eqid) = Nothing
        fm.btnCar.Enabled = True
    End Sub

    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' When the list is empty, the combo box shows the "----" placeholder and nothing is selected.
    ''' Otherwise, selecting index 0 can raise SelectedIndexChanged and so load that record.
    ''' </summary>
    Private Sub setup_list()
        Dim ii As Integer
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        Me.cbId.Items.Clear()
        Me.cbId.Text = "----"

        If (id_count > 0) Then
            For ii = 0 To id_count - 1
                Me.cbId.Items.Add(id_list(ii))
            Next

            Me.cbId.SelectedIndex = 0
        End If
    End Sub

    Private Sub OutLog(str As String)
        DshLog.log(str + Chr(10))
    End Sub

    Public Sub disp_obj_info()
        disp_car_info.disp_DshCar(obj_info)
        OutLog("")
    End Sub

    ''' <summary>
    ''' The allocation runs only when the dialog returns 0. The list is then reloaded, and the new
    ''' id is selected if it now appears in id_list.
    ''' </summary>
    Private Sub btnAlloc_Click(sender As Object, e As EventArgs) Handles btnAlloc.Click
        Dim ei As Integer
        Dim new_carid As String = ""
        ei = dlg_id.DlgBox("Allocate CARID ", "AllocateするCARIDを入力してください。", "CARID001", new_carid)
        If (ei = 0) Then
            ei = obj_info.alloc_id(new_carid)
            OutLog(" obj_info.alloc_id() ei = " + ei.ToString())
            setup_list()
            For ii As Integer = 0 To id_count - 1
                If (id_list(ii) = new_carid) Then
                    cbId.SelectedIndex = ii
                    Exit For
                End If
            Next ii
        End If
    End Sub

    Private Sub btnGetList_Click(sender As Object, e As EventArgs) Handles btnGetList.Click
        Dim ii As Integer
        id_count = obj_info.get_id_list(id_list, name_list, MAX_ID)
        OutLog(" GetList() id_count = " + id_count.ToString())
        For ii = 0 To id_count - 1
            ' Each id is logged with its zero-based index padded to width 3, for example index 5
            ' gives "  5. = " followed by the id.
            OutLog(" " + DshLib.LeftPad(ii.ToString(), 3) + ". = " + id_list(ii) + Chr(10))
        Next
        setup_list()
    End Sub

    ''' <summary>
    ''' A fresh DshCar is built for the id in the combo box, so any field edits made on the old
    ''' obj_info are discarded and replaced by the box values.
    ''' </summary>
    Private Sub btnSetInfo_Click(sender As Object, e As EventArgs) Handles btnSetInfo.Click
        Dim ei As Integer
        obj_info = New DshCar(eqid, Me.cbId.Text)

        ei = setup_car_info()
        If (ei <> 0) Then
            Exit Sub
        End If

        ei = obj_info.set()
        OutLog(" obj_info.set() ei=" + ei.ToString())
        disp_obj_info()
    End Sub


    Private Sub btnGetInfo_Click(sender As Object, e As EventArgs) Handles btnGetInfo.Click
        Dim ei As Integer

        ' The record is displayed only when get returns 0.
        ei = obj_info.get(Me.cbId.Text)
        OutLog(" obj_info.get() carid = " + Me.cbId.Text + " ei=" + ei.ToString())
        If (ei = 0) Then
            disp_obj_info()
        End If
    End Sub

    Private Sub btnDelIno_Click(sender As Object, e As EventArgs) Handles btnDelIno.Click
        Dim ei As Integer
        ei = obj_info.delete(Me.cbId.Text)
        OutLog(" obj_info.delete() ei=" + ei.ToString())
        ' The list is re-read so the deleted id drops out of the combo box.
        setup_list()
    End Sub

    Private Sub btnSetIdState_Click(sender As Object, e As EventArgs) Handles btnSetIdState.Click
        ' The Set/Get status, location and usage buttons read or change only the field on the
        ' current obj_info object and call no storing method. Convert.ToInt32 throws on
        ' non-numeric text.
        obj_info.id_status = Convert.ToInt32(Me.txtIdStatus.Text)
        OutLog(" obj_info.id_status = " + obj_info.id_status.ToString())
    End Sub

    Private Sub btnGetState_Click(sender As Object, e As EventArgs) Handles btnGetState.Click
        OutLog(" obj_info.id_status")
        OutLog(" IdStatus = " + obj_info.id_status.ToString())
    End Sub

    Private Sub btnSetMapStatus_Click(sender As Object, e As EventArgs) Handles btnSetMapStatus.Click
        obj_info.map_status = Convert.ToInt32(Me.txtMapStatus.Text)
        OutLog(" obj_info.map_status = " + obj_info.map_status.ToString())
    End Sub

    Private Sub btnGetMapStatus_Click(sender As Object, e As EventArgs) Handles btnGetMapStatus.Click
        OutLog(" obj_info.map_status")
        OutLog(" MapStatus = " + obj_info.map_status.ToString())
    End Sub



    Private Sub btnSetAccStatus_Click(sender As Object, e As EventArgs) Handles btnSetAccStatus.Click
        obj_info.acc_status = Convert.ToInt32(Me.txtAccStatus.Text)
        OutLog(" obj_acc_status = " + obj_info.acc_status.ToString())
    End Sub

    Private Sub btnGetAccStatus_Click(sender As Object, e As EventArgs) Handles btnGetAccStatus.Click
        OutLog(" obj_info.acc_status")
        OutLog(" AccessStatus = " + obj_info.acc_status.ToString())
    End Sub

    Private Sub btnSetLocation_Click(sender As Object, e As EventArgs) Handles btnSetLocation.Click
        obj_info.location = Me.txtLocation.Text
        OutLog(" obj_info.location = " + obj_info.location)
    End Sub

    Private Sub btnGetLocation_Click(sender As Object, e As EventArgs) Handles btnGetLocation.Click
        OutLog(" obj_info.locatin")
        OutLog(" location = " + obj_info.location)
    End Sub


    Private Sub btnSetUsage_Click(sender As Object, e As EventArgs) Handles btnSetUsage.Click
        obj_info.usage = Me.txtUsage.Text
        OutLog(" obj_info.usage = " + obj_info.usage)
    End Sub

    Private Sub btnGetUsage_Click(sender As Object, e As EventArgs) Handles btnGetUsage.Click
        OutLog(" obj_info.usage")
        OutLog(" usage = " + obj_info.usage)
    End Sub


    Private Sub btnSetSlotMap_Click(sender As Object, e As EventArgs) Handles btnSetSlotMap.Click
        ' get_slot_id returns -1 for an out-of-range position, and the handler then does nothing
        ' beyond the logged error.
        Dim slot_id As Integer = get_slot_id()
        If (slot_id = -1) Then
            Exit Sub
        End If

        ' The id is read from the slot box at slot_id, so edits made since the last info set are
        ' picked up here.
        obj_info.slot_list(slot_id).id = Convert.ToInt32(slot_text_blk(slot_id).Text)
        disp_car_info.disp_slot_info(slot_id, obj_info.slot_list(slot_id))
    End Sub

    Private Sub btnGetSlotMap_Click(sender As Object, e As EventArgs) Handles btnGetSlotMap.Click
        Dim slot_id As Integer = get_slot_id()
        If (slot_id = -1) Then
            Exit Sub
        End If

        OutLog(" obj_info.slot_list[" + slot_id.ToString() + "]")
        disp_car_info.disp_slot_info(slot_id, obj_info.slot_list(slot_id))
    End Sub

    Private Sub btnSetContent_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnGetContent_Click(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' The slot count is forced into 1..MAX_SLOT, for example 0 or 30 becomes 25 and is written
    ''' back to the box. Then init_set resets the record, and one slot is added for each index below
    ''' that count. Every slot gets its id from car_slot_id and shares the same substrate id, mid
    ''' and location texts.
    ''' </summary>
    Private Function setup_car_info() As Integer
        Dim slot_count, slot_max, mapstatus, idstatus, accstatus As Integer
        Dim usage, location As String

        slot_count = Convert.ToInt32(Me.txtSlotCount.Text)
        If (slot_count <= 0) OrElse (slot_count > MAX_SLOT) Then
            slot_count = MAX_SLOT
            Me.txtSlotCount.Text = slot_count.ToString()
        End If

        ' All 25 boxes are parsed here, even those past slot_count, so any non-numeric box makes
        ' Convert.ToInt32 throw.
        set_slot_id()

        '' set car info
        slot_max = MAX_SLOT

        usage = Me.txtUsage.Text
        location = Me.txtLocation.Text
        mapstatus = Convert.ToInt32(Me.txtMapStatus.Text)
        idstatus = Convert.ToInt32(Me.txtIdStatus.Text)
        accstatus = Convert.ToInt32(Me.txtAccStatus.Text)
        Me.obj_info.init_set(cbId.Text, slot_max, usage, mapstatus, idstatus, accstatus, location)
        '' set slot info
        Dim obj_slot As PrilavelCarSlot
        For ii As Integer = 0 To slot_count - 1
            obj_slot = New PrilavelCarSlot(car_slot_id(ii), Me.txtSubstid.Text, Me.txtMid.Text, Me.txtLocation.Text)
            obj_info.add(obj_slot)
        Next

        Return 0
    End Function

    '' -----------------------------
    Private Sub setup_slotid()
        Dim ii As Integer
        For ii = 0 To 24
            slot_text_blk(ii).Text = (ii + 1).ToString()
        Next
    End Sub


    ''' <summary>
    ''' Places the boxes in columns of 10: cc is the column and rr the row. For example, ii = 13
    ''' gives cc = 1 and rr = 3, so X = 277 and Y = 262, and 25 boxes fill columns of 10, 10 and 5.
    ''' </summary>
    Private Sub init_slot_text()
        Dim ii As Integer
        Dim max_col As Integer
        Dim cc, rr As Integer

        Dim pos As New Point()

        max_col = 10
        For ii = 0 To 24
            slot_text_blk(ii) = New TextBox()
            Me.Controls.Add(slot_text_blk(ii))

            slot_text_blk(ii).Name = "txtSlot_" + (ii + 1).ToString()
            slot_text_blk(ii).Text = (ii + 1).ToString()
            slot_text_blk(ii).Width = 32

            cc = ii \ max_col
            rr = ii Mod max_col

            pos.X = 237 + cc * 40
            pos.Y = 190 + rr * 24
            slot_text_blk(ii).Location = pos
            slot_text_blk(ii).TextAlign = HorizontalAlignment.Right
        Next

    End Sub

    '' -------------------------------------------
    Private Sub set_slot_id()
        For ii As Integer = 0 To 24
            car_slot_id(ii) = Convert.ToInt32(slot_text_blk(ii).Text)
        Next
    End Sub


    ''' <summary>
    ''' The valid range is 0 to obj_info.slot_count - 1, not the fixed 0-24 in the message. For
    ''' example, with slot_count 10, position 10 gives -1.
    ''' </summary>
    Private Function get_slot_id() As Integer
        Dim pos As Integer
        pos = Convert.ToInt32(Me.txtSlotPos.Text, 10)
        If (pos < 0) OrElse (pos >= obj_info.slot_count) Then
            Me.OutLog(" !! slot pos error(0-24) " + Chr(10))
            pos = -1
        End If

        Return pos
    End Function

    Private Sub cbId_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbId.SelectedIndexChanged
        refresh_val()
    End Sub

    ''' <summary>
    ''' Skipped while the list is empty, because the combo box then holds only the placeholder. A
    ''' negative return from get leaves the boxes unchanged.
    ''' </summary>
    Private Sub refresh_val()
        Dim carid As String
        Dim ei As Integer

        If (id_count = 0) Then
            Exit Sub
        End If

        carid = cbId.Text

        ei = obj_info.get(cbId.Text)
        If (ei < 0) Then
            Exit Sub
        End If
        disp_info(obj_info)
    End Sub

    Public Sub disp_info(info As DshCar)
        Me.txtUsage.Text = info.usage
        Me.txtIdStatus.Text = info.id_status.ToString()
        Me.txtAccStatus.Text = info.acc_status.ToString()
        Me.txtMapStatus.Text = info.map_status.ToString()
        Me.txtSlotCount.Text = info.slot_count.ToString()
        Me.txtLocation.Text = info.location

        ' Only the first slot_count boxes are overwritten, so boxes past that count keep whatever
        ' text they held before.
        If (info.slot_count <= 0) Then
            Exit Sub
        End If

        For ii As Integer = 0 To info.slot_count - 1
            slot_text_blk(ii).Text = info.slot_list(ii).id.ToString()
        Next

    End Sub
End Class
