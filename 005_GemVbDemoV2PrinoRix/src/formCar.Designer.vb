Partial Class formCAR
    Inherits System.Windows.Forms.Form

    '''<summary>
    '''Required designer variable.
    '''</summary>
    Private components As System.ComponentModel.IContainer = Nothing

    '''<summary>
    '''Clean up any resources being used.
    '''</summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    Private Sub InitializeComponent()
        Me.txtSlotCount = New System.Windows.Forms.TextBox()
        Me.txtUsage = New System.Windows.Forms.TextBox()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtSubstid = New System.Windows.Forms.TextBox()
        Me.txtMid = New System.Windows.Forms.TextBox()
        Me.txtAccStatus = New System.Windows.Forms.TextBox()
        Me.txtMapStatus = New System.Windows.Forms.TextBox()
        Me.txtIdStatus = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.label9 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.txtSlotPos = New System.Windows.Forms.TextBox()
        Me.label12 = New System.Windows.Forms.Label()
        Me.label11 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnGetAccStatus = New System.Windows.Forms.Button()
        Me.btnSetAccStatus = New System.Windows.Forms.Button()
        Me.btnGetSlotMap = New System.Windows.Forms.Button()
        Me.btnSetSlotMap = New System.Windows.Forms.Button()
        Me.btnGetUsage = New System.Windows.Forms.Button()
        Me.btnSetUsage = New System.Windows.Forms.Button()
        Me.btnGetLocation = New System.Windows.Forms.Button()
        Me.btnSetLocation = New System.Windows.Forms.Button()
        Me.btnGetMapStatus = New System.Windows.Forms.Button()
        Me.btnSetMapStatus = New System.Windows.Forms.Button()
        Me.btnGetState = New System.Windows.Forms.Button()
        Me.btnSetIdState = New System.Windows.Forms.Button()
        Me.btnDelIno = New System.Windows.Forms.Button()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.btnSetInfo = New System.Windows.Forms.Button()
        Me.btnAlloc = New System.Windows.Forms.Button()
        Me.btnGetList = New System.Windows.Forms.Button()
        Me.cbId = New System.Windows.Forms.ComboBox()
        Me.label1 = New System.Windows.Forms.Label()
        Me.groupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'txtSlotCount
        '
        Me.txtSlotCount.Location = New System.Drawing.Point(67, 114)
        Me.txtSlotCount.Name = "txtSlotCount"
        Me.txtSlotCount.Size = New System.Drawing.Size(80, 19)
        Me.txtSlotCount.TabIndex = 334
        Me.txtSlotCount.Text = "0"
        Me.txtSlotCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtUsage
        '
        Me.txtUsage.Location = New System.Drawing.Point(67, 64)
        Me.txtUsage.Name = "txtUsage"
        Me.txtUsage.Size = New System.Drawing.Size(80, 19)
        Me.txtUsage.TabIndex = 332
        Me.txtUsage.Text = "PRODUCT"
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(219, 67)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(80, 19)
        Me.txtLocation.TabIndex = 330
        Me.txtLocation.Text = "SOURCE"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.txtSubstid)
        Me.groupBox1.Controls.Add(Me.txtMid)
        Me.groupBox1.Controls.Add(Me.txtSlotCount)
        Me.groupBox1.Controls.Add(Me.txtUsage)
        Me.groupBox1.Controls.Add(Me.txtLocation)
        Me.groupBox1.Controls.Add(Me.txtAccStatus)
        Me.groupBox1.Controls.Add(Me.txtMapStatus)
        Me.groupBox1.Controls.Add(Me.txtIdStatus)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.label9)
        Me.groupBox1.Controls.Add(Me.label10)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.label4)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Location = New System.Drawing.Point(9, 29)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(347, 139)
        Me.groupBox1.TabIndex = 437
        Me.groupBox1.TabStop = false
        Me.groupBox1.Text = "設定情報"
        '
        'txtSubstid
        '
        Me.txtSubstid.Location = New System.Drawing.Point(219, 89)
        Me.txtSubstid.Name = "txtSubstid"
        Me.txtSubstid.Size = New System.Drawing.Size(80, 19)
        Me.txtSubstid.TabIndex = 338
        Me.txtSubstid.Text = "K1234"
        '
        'txtMid
        '
        Me.txtMid.Location = New System.Drawing.Point(67, 89)
        Me.txtMid.Name = "txtMid"
        Me.txtMid.Size = New System.Drawing.Size(80, 19)
        Me.txtMid.TabIndex = 336
        Me.txtMid.Text = "K1234"
        '
        'txtAccStatus
        '
        Me.txtAccStatus.Location = New System.Drawing.Point(67, 39)
        Me.txtAccStatus.Name = "txtAccStatus"
        Me.txtAccStatus.Size = New System.Drawing.Size(80, 19)
        Me.txtAccStatus.TabIndex = 328
        Me.txtAccStatus.Text = "0"
        Me.txtAccStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMapStatus
        '
        Me.txtMapStatus.Location = New System.Drawing.Point(219, 14)
        Me.txtMapStatus.Name = "txtMapStatus"
        Me.txtMapStatus.Size = New System.Drawing.Size(80, 19)
        Me.txtMapStatus.TabIndex = 326
        Me.txtMapStatus.Text = "0"
        Me.txtMapStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIdStatus
        '
        Me.txtIdStatus.Location = New System.Drawing.Point(67, 14)
        Me.txtIdStatus.Name = "txtIdStatus"
        Me.txtIdStatus.Size = New System.Drawing.Size(80, 19)
        Me.txtIdStatus.TabIndex = 324
        Me.txtIdStatus.Text = "0"
        Me.txtIdStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(163, 89)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(64, 16)
        Me.label8.TabIndex = 337
        Me.label8.Text = "SubstId"
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(11, 89)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(32, 16)
        Me.label9.TabIndex = 335
        Me.label9.Text = "Mid"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(11, 114)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(56, 16)
        Me.label10.TabIndex = 333
        Me.label10.Text = "SlotCount"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(13, 64)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(48, 16)
        Me.label7.TabIndex = 331
        Me.label7.Text = "Usage"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(163, 67)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(56, 16)
        Me.label6.TabIndex = 329
        Me.label6.Text = "Location"
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(11, 39)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(64, 16)
        Me.label5.TabIndex = 327
        Me.label5.Text = "AccStatus"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(163, 14)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(64, 16)
        Me.label4.TabIndex = 325
        Me.label4.Text = "MapStatus"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(11, 14)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 323
        Me.label2.Text = "IdStatus"
        '
        'txtSlotPos
        '
        Me.txtSlotPos.Location = New System.Drawing.Point(112, 482)
        Me.txtSlotPos.Name = "txtSlotPos"
        Me.txtSlotPos.Size = New System.Drawing.Size(32, 19)
        Me.txtSlotPos.TabIndex = 436
        Me.txtSlotPos.Text = "0"
        Me.txtSlotPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label12
        '
        Me.label12.Location = New System.Drawing.Point(16, 482)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(96, 16)
        Me.label12.TabIndex = 435
        Me.label12.Text = "slot pos(1,2...,25)"
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(285, 174)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(40, 16)
        Me.label11.TabIndex = 434
        Me.label11.Text = "slot id"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(311, 482)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(54, 24)
        Me.btnQuit.TabIndex = 433
        Me.btnQuit.Text = "閉じる"
        '
        'btnGetAccStatus
        '
        Me.btnGetAccStatus.Location = New System.Drawing.Point(120, 398)
        Me.btnGetAccStatus.Name = "btnGetAccStatus"
        Me.btnGetAccStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnGetAccStatus.TabIndex = 407
        Me.btnGetAccStatus.Text = "AccStatus取得"
        '
        'btnSetAccStatus
        '
        Me.btnSetAccStatus.Location = New System.Drawing.Point(8, 398)
        Me.btnSetAccStatus.Name = "btnSetAccStatus"
        Me.btnSetAccStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnSetAccStatus.TabIndex = 406
        Me.btnSetAccStatus.Text = "AccStatus設定"
        '
        'btnGetSlotMap
        '
        Me.btnGetSlotMap.Location = New System.Drawing.Point(120, 438)
        Me.btnGetSlotMap.Name = "btnGetSlotMap"
        Me.btnGetSlotMap.Size = New System.Drawing.Size(104, 23)
        Me.btnGetSlotMap.TabIndex = 405
        Me.btnGetSlotMap.Text = "SlotMap取得"
        '
        'btnSetSlotMap
        '
        Me.btnSetSlotMap.Location = New System.Drawing.Point(8, 438)
        Me.btnSetSlotMap.Name = "btnSetSlotMap"
        Me.btnSetSlotMap.Size = New System.Drawing.Size(104, 23)
        Me.btnSetSlotMap.TabIndex = 404
        Me.btnSetSlotMap.Text = "SlotMap設定"
        '
        'btnGetUsage
        '
        Me.btnGetUsage.Location = New System.Drawing.Point(120, 365)
        Me.btnGetUsage.Name = "btnGetUsage"
        Me.btnGetUsage.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUsage.TabIndex = 403
        Me.btnGetUsage.Text = "Usage取得"
        '
        'btnSetUsage
        '
        Me.btnSetUsage.Location = New System.Drawing.Point(8, 365)
        Me.btnSetUsage.Name = "btnSetUsage"
        Me.btnSetUsage.Size = New System.Drawing.Size(104, 23)
        Me.btnSetUsage.TabIndex = 402
        Me.btnSetUsage.Text = "Usage設定"
        '
        'btnGetLocation
        '
        Me.btnGetLocation.Location = New System.Drawing.Point(120, 334)
        Me.btnGetLocation.Name = "btnGetLocation"
        Me.btnGetLocation.Size = New System.Drawing.Size(104, 23)
        Me.btnGetLocation.TabIndex = 401
        Me.btnGetLocation.Text = "Location取得"
        '
        'btnSetLocation
        '
        Me.btnSetLocation.Location = New System.Drawing.Point(8, 334)
        Me.btnSetLocation.Name = "btnSetLocation"
        Me.btnSetLocation.Size = New System.Drawing.Size(104, 23)
        Me.btnSetLocation.TabIndex = 400
        Me.btnSetLocation.Text = "Location設定"
        '
        'btnGetMapStatus
        '
        Me.btnGetMapStatus.Location = New System.Drawing.Point(120, 302)
        Me.btnGetMapStatus.Name = "btnGetMapStatus"
        Me.btnGetMapStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMapStatus.TabIndex = 399
        Me.btnGetMapStatus.Text = "MapStatus取得"
        '
        'btnSetMapStatus
        '
        Me.btnSetMapStatus.Location = New System.Drawing.Point(8, 302)
        Me.btnSetMapStatus.Name = "btnSetMapStatus"
        Me.btnSetMapStatus.Size = New System.Drawing.Size(104, 23)
        Me.btnSetMapStatus.TabIndex = 398
        Me.btnSetMapStatus.Text = "MapStatus設定"
        '
        'btnGetState
        '
        Me.btnGetState.Location = New System.Drawing.Point(120, 270)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 397
        Me.btnGetState.Text = "IdStatus取得"
        '
        'btnSetIdState
        '
        Me.btnSetIdState.Location = New System.Drawing.Point(8, 270)
        Me.btnSetIdState.Name = "btnSetIdState"
        Me.btnSetIdState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetIdState.TabIndex = 396
        Me.btnSetIdState.Text = "IdStatus設定"
        '
        'btnDelIno
        '
        Me.btnDelIno.Location = New System.Drawing.Point(8, 238)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 395
        Me.btnDelIno.Text = "ｷｬﾘｱID削除"
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(120, 206)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 394
        Me.btnGetInfo.Text = "ｷｬﾘｱ情報取得"
        '
        'btnSetInfo
        '
        Me.btnSetInfo.Location = New System.Drawing.Point(8, 206)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 393
        Me.btnSetInfo.Text = "ｷｬﾘｱ情報設定"
        '
        'btnAlloc
        '
        Me.btnAlloc.Location = New System.Drawing.Point(8, 174)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 392
        Me.btnAlloc.Text = "新規ID登録"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(120, 174)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 391
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(64, 6)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(152, 20)
        Me.cbId.TabIndex = 390
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(7, 6)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 389
        Me.label1.Text = "CarID選択"
        '
        'formCAR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(372, 513)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.txtSlotPos)
        Me.Controls.Add(Me.label12)
        Me.Controls.Add(Me.label11)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetAccStatus)
        Me.Controls.Add(Me.btnSetAccStatus)
        Me.Controls.Add(Me.btnGetSlotMap)
        Me.Controls.Add(Me.btnSetSlotMap)
        Me.Controls.Add(Me.btnGetUsage)
        Me.Controls.Add(Me.btnSetUsage)
        Me.Controls.Add(Me.btnGetLocation)
        Me.Controls.Add(Me.btnSetLocation)
        Me.Controls.Add(Me.btnGetMapStatus)
        Me.Controls.Add(Me.btnSetMapStatus)
        Me.Controls.Add(Me.btnGetState)
        Me.Controls.Add(Me.btnSetIdState)
        Me.Controls.Add(Me.btnDelIno)
        Me.Controls.Add(Me.btnGetInfo)
        Me.Controls.Add(Me.btnSetInfo)
        Me.Controls.Add(Me.btnAlloc)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formCAR"
        Me.Text = "formCAR"
        Me.groupBox1.ResumeLayout(false)
        Me.groupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents txtSlotCount As System.Windows.Forms.TextBox
    Friend WithEvents txtUsage As System.Windows.Forms.TextBox
    Friend WithEvents txtLocation As System.Windows.Forms.TextBox
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSubstid As System.Windows.Forms.TextBox
    Friend WithEvents txtMid As System.Windows.Forms.TextBox
    Friend WithEvents txtAccStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtMapStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtIdStatus As System.Windows.Forms.TextBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents txtSlotPos As System.Windows.Forms.TextBox
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnGetAccStatus As System.Windows.Forms.Button
    Friend WithEvents btnSetAccStatus As System.Windows.Forms.Button
    Friend WithEvents btnGetSlotMap As System.Windows.Forms.Button
    Friend WithEvents btnSetSlotMap As System.Windows.Forms.Button
    Friend WithEvents btnGetUsage As System.Windows.Forms.Button
    Friend WithEvents btnSetUsage As System.Windows.Forms.Button
    Friend WithEvents btnGetLocation As System.Windows.Forms.Button
    Friend WithEvents btnSetLocation As System.Windows.Forms.Button
    Friend WithEvents btnGetMapStatus As System.Windows.Forms.Button
    Friend WithEvents btnSetMapStatus As System.Windows.Forms.Button
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Friend WithEvents btnSetIdState As System.Windows.Forms.Button
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
End Class
