Partial Class formRCP
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.label5 = New System.Windows.Forms.Label
        Me.txtRcpBody = New System.Windows.Forms.TextBox
        Me.label8 = New System.Windows.Forms.Label
        Me.txtParaV1 = New System.Windows.Forms.TextBox
        Me.label7 = New System.Windows.Forms.Label
        Me.txtParaN1 = New System.Windows.Forms.TextBox
        Me.label6 = New System.Windows.Forms.Label
        Me.txtParaN2 = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.btnQuit = New System.Windows.Forms.Button
        Me.txtParaV2 = New System.Windows.Forms.TextBox
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.cbId = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.groupBox2 = New System.Windows.Forms.GroupBox
        Me.label16 = New System.Windows.Forms.Label
        Me.label15 = New System.Windows.Forms.Label
        Me.label14 = New System.Windows.Forms.Label
        Me.label13 = New System.Windows.Forms.Label
        Me.label12 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.label11 = New System.Windows.Forms.Label
        Me.txtSecCode = New System.Windows.Forms.TextBox
        Me.btnS15F17 = New System.Windows.Forms.Button
        Me.btnS15F13 = New System.Windows.Forms.Button
        Me.btnS15F9 = New System.Windows.Forms.Button
        Me.btnS15F7 = New System.Windows.Forms.Button
        Me.label10 = New System.Windows.Forms.Label
        Me.txtNewRcp = New System.Windows.Forms.TextBox
        Me.cbS15F3 = New System.Windows.Forms.ComboBox
        Me.label9 = New System.Windows.Forms.Label
        Me.btnS15F5 = New System.Windows.Forms.Button
        Me.btnS15F3 = New System.Windows.Forms.Button
        Me.groupBox3 = New System.Windows.Forms.GroupBox
        Me.label4 = New System.Windows.Forms.Label
        Me.cbState = New System.Windows.Forms.ComboBox
        Me.btnGetState = New System.Windows.Forms.Button
        Me.btnSetState = New System.Windows.Forms.Button
        Me.btnDelIno = New System.Windows.Forms.Button
        Me.btnGetInfo = New System.Windows.Forms.Button
        Me.btnSetInfo = New System.Windows.Forms.Button
        Me.btnAlloc = New System.Windows.Forms.Button
        Me.btnGetList = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'label5
        '
        Me.label5.Location = New System.Drawing.Point(8, 48)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(48, 16)
        Me.label5.TabIndex = 57
        Me.label5.Text = "paranm2"
        '
        'txtRcpBody
        '
        Me.txtRcpBody.Location = New System.Drawing.Point(56, 80)
        Me.txtRcpBody.Name = "txtRcpBody"
        Me.txtRcpBody.Size = New System.Drawing.Size(104, 19)
        Me.txtRcpBody.TabIndex = 56
        Me.txtRcpBody.Text = "rcpbody-A"
        '
        'label8
        '
        Me.label8.Location = New System.Drawing.Point(8, 80)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(48, 16)
        Me.label8.TabIndex = 55
        Me.label8.Text = "rcpbody"
        '
        'txtParaV1
        '
        Me.txtParaV1.Location = New System.Drawing.Point(216, 16)
        Me.txtParaV1.Name = "txtParaV1"
        Me.txtParaV1.Size = New System.Drawing.Size(104, 19)
        Me.txtParaV1.TabIndex = 54
        Me.txtParaV1.Text = "54321"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(168, 16)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(48, 16)
        Me.label7.TabIndex = 53
        Me.label7.Text = "paraval1"
        '
        'txtParaN1
        '
        Me.txtParaN1.Location = New System.Drawing.Point(56, 16)
        Me.txtParaN1.Name = "txtParaN1"
        Me.txtParaN1.Size = New System.Drawing.Size(104, 19)
        Me.txtParaN1.TabIndex = 52
        Me.txtParaN1.Text = "rcppara1"
        '
        'label6
        '
        Me.label6.Location = New System.Drawing.Point(8, 16)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(48, 16)
        Me.label6.TabIndex = 51
        Me.label6.Text = "paranm1"
        '
        'txtParaN2
        '
        Me.txtParaN2.Location = New System.Drawing.Point(56, 48)
        Me.txtParaN2.Name = "txtParaN2"
        Me.txtParaN2.Size = New System.Drawing.Size(104, 19)
        Me.txtParaN2.TabIndex = 58
        Me.txtParaN2.Text = "rcppara2"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(168, 48)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 59
        Me.label2.Text = "paraval2"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(298, 469)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(52, 23)
        Me.btnQuit.TabIndex = 140
        Me.btnQuit.Text = "閉じる"
        '
        'txtParaV2
        '
        Me.txtParaV2.Location = New System.Drawing.Point(216, 48)
        Me.txtParaV2.Name = "txtParaV2"
        Me.txtParaV2.Size = New System.Drawing.Size(104, 19)
        Me.txtParaV2.TabIndex = 60
        Me.txtParaV2.Text = "12345"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.txtParaV2)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.txtParaN2)
        Me.groupBox1.Controls.Add(Me.label5)
        Me.groupBox1.Controls.Add(Me.txtRcpBody)
        Me.groupBox1.Controls.Add(Me.label8)
        Me.groupBox1.Controls.Add(Me.txtParaV1)
        Me.groupBox1.Controls.Add(Me.label7)
        Me.groupBox1.Controls.Add(Me.txtParaN1)
        Me.groupBox1.Controls.Add(Me.label6)
        Me.groupBox1.Location = New System.Drawing.Point(12, 164)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(337, 112)
        Me.groupBox1.TabIndex = 155
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "ﾚｼﾋﾟﾊﾟﾗﾒｰﾀ"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(80, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(189, 20)
        Me.cbId.TabIndex = 136
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(64, 16)
        Me.label1.TabIndex = 135
        Me.label1.Text = "RCPID選択"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.label16)
        Me.groupBox2.Controls.Add(Me.label15)
        Me.groupBox2.Controls.Add(Me.label14)
        Me.groupBox2.Controls.Add(Me.label13)
        Me.groupBox2.Controls.Add(Me.label12)
        Me.groupBox2.Controls.Add(Me.label3)
        Me.groupBox2.Controls.Add(Me.label11)
        Me.groupBox2.Controls.Add(Me.txtSecCode)
        Me.groupBox2.Controls.Add(Me.btnS15F17)
        Me.groupBox2.Controls.Add(Me.btnS15F13)
        Me.groupBox2.Controls.Add(Me.btnS15F9)
        Me.groupBox2.Controls.Add(Me.btnS15F7)
        Me.groupBox2.Controls.Add(Me.label10)
        Me.groupBox2.Controls.Add(Me.txtNewRcp)
        Me.groupBox2.Controls.Add(Me.cbS15F3)
        Me.groupBox2.Controls.Add(Me.label9)
        Me.groupBox2.Controls.Add(Me.btnS15F5)
        Me.groupBox2.Controls.Add(Me.btnS15F3)
        Me.groupBox2.Location = New System.Drawing.Point(10, 282)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(338, 181)
        Me.groupBox2.TabIndex = 169
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "メッセージ送信"
        '
        'label16
        '
        Me.label16.Location = New System.Drawing.Point(235, 126)
        Me.label16.Name = "label16"
        Me.label16.Size = New System.Drawing.Size(87, 12)
        Me.label16.TabIndex = 186
        Me.label16.Text = "retrieve request"
        '
        'label15
        '
        Me.label15.Location = New System.Drawing.Point(19, 126)
        Me.label15.Name = "label15"
        Me.label15.Size = New System.Drawing.Size(87, 12)
        Me.label15.TabIndex = 185
        Me.label15.Text = "space request"
        '
        'label14
        '
        Me.label14.Location = New System.Drawing.Point(243, 75)
        Me.label14.Name = "label14"
        Me.label14.Size = New System.Drawing.Size(87, 12)
        Me.label14.TabIndex = 184
        Me.label14.Text = "create"
        '
        'label13
        '
        Me.label13.Location = New System.Drawing.Point(19, 75)
        Me.label13.Name = "label13"
        Me.label13.Size = New System.Drawing.Size(87, 12)
        Me.label13.TabIndex = 183
        Me.label13.Text = "rename request"
        '
        'label12
        '
        Me.label12.Location = New System.Drawing.Point(235, 24)
        Me.label12.Name = "label12"
        Me.label12.Size = New System.Drawing.Size(87, 12)
        Me.label12.TabIndex = 182
        Me.label12.Text = "status request"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(19, 22)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(87, 12)
        Me.label3.TabIndex = 181
        Me.label3.Text = "name action"
        '
        'label11
        '
        Me.label11.Location = New System.Drawing.Point(165, 127)
        Me.label11.Name = "label11"
        Me.label11.Size = New System.Drawing.Size(64, 16)
        Me.label11.TabIndex = 180
        Me.label11.Text = "rcpseccode"
        '
        'txtSecCode
        '
        Me.txtSecCode.Location = New System.Drawing.Point(181, 143)
        Me.txtSecCode.Name = "txtSecCode"
        Me.txtSecCode.Size = New System.Drawing.Size(40, 19)
        Me.txtSecCode.TabIndex = 179
        Me.txtSecCode.Text = "1"
        '
        'btnS15F17
        '
        Me.btnS15F17.Location = New System.Drawing.Point(229, 141)
        Me.btnS15F17.Name = "btnS15F17"
        Me.btnS15F17.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F17.TabIndex = 178
        Me.btnS15F17.Text = "S15F17送信"
        '
        'btnS15F13
        '
        Me.btnS15F13.Location = New System.Drawing.Point(229, 88)
        Me.btnS15F13.Name = "btnS15F13"
        Me.btnS15F13.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F13.TabIndex = 177
        Me.btnS15F13.Text = "S15F13送信"
        '
        'btnS15F9
        '
        Me.btnS15F9.Location = New System.Drawing.Point(229, 37)
        Me.btnS15F9.Name = "btnS15F9"
        Me.btnS15F9.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F9.TabIndex = 176
        Me.btnS15F9.Text = "S15F9送信"
        '
        'btnS15F7
        '
        Me.btnS15F7.Location = New System.Drawing.Point(5, 141)
        Me.btnS15F7.Name = "btnS15F7"
        Me.btnS15F7.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F7.TabIndex = 175
        Me.btnS15F7.Text = "S15F7送信"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(128, 76)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(64, 12)
        Me.label10.TabIndex = 174
        Me.label10.Text = "new name"
        '
        'txtNewRcp
        '
        Me.txtNewRcp.Location = New System.Drawing.Point(112, 90)
        Me.txtNewRcp.Name = "txtNewRcp"
        Me.txtNewRcp.Size = New System.Drawing.Size(104, 19)
        Me.txtNewRcp.TabIndex = 173
        Me.txtNewRcp.Text = "RCP0012NEW"
        '
        'cbS15F3
        '
        Me.cbS15F3.Items.AddRange(New Object() {"Create", "Delete"})
        Me.cbS15F3.Location = New System.Drawing.Point(117, 45)
        Me.cbS15F3.Name = "cbS15F3"
        Me.cbS15F3.Size = New System.Drawing.Size(104, 20)
        Me.cbS15F3.TabIndex = 172
        Me.cbS15F3.Text = "Create"
        '
        'label9
        '
        Me.label9.Location = New System.Drawing.Point(133, 29)
        Me.label9.Name = "label9"
        Me.label9.Size = New System.Drawing.Size(64, 16)
        Me.label9.TabIndex = 171
        Me.label9.Text = "rmnscmd"
        '
        'btnS15F5
        '
        Me.btnS15F5.Location = New System.Drawing.Point(5, 88)
        Me.btnS15F5.Name = "btnS15F5"
        Me.btnS15F5.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F5.TabIndex = 170
        Me.btnS15F5.Text = "S15F5送信"
        '
        'btnS15F3
        '
        Me.btnS15F3.Location = New System.Drawing.Point(5, 37)
        Me.btnS15F3.Name = "btnS15F3"
        Me.btnS15F3.Size = New System.Drawing.Size(104, 23)
        Me.btnS15F3.TabIndex = 169
        Me.btnS15F3.Text = "S15F3送信"
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.btnGetState)
        Me.groupBox3.Controls.Add(Me.btnSetState)
        Me.groupBox3.Controls.Add(Me.btnDelIno)
        Me.groupBox3.Controls.Add(Me.btnGetInfo)
        Me.groupBox3.Controls.Add(Me.btnSetInfo)
        Me.groupBox3.Controls.Add(Me.btnAlloc)
        Me.groupBox3.Controls.Add(Me.btnGetList)
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Controls.Add(Me.cbState)
        Me.groupBox3.Location = New System.Drawing.Point(12, 32)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(338, 122)
        Me.groupBox3.TabIndex = 170
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "情報ｱｸｾｽ"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(134, 74)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(40, 16)
        Me.label4.TabIndex = 164
        Me.label4.Text = "state"
        '
        'cbState
        '
        Me.cbState.Items.AddRange(New Object() {"SETUP", "READY", "SELECTING", "STOP"})
        Me.cbState.Location = New System.Drawing.Point(118, 90)
        Me.cbState.Name = "cbState"
        Me.cbState.Size = New System.Drawing.Size(104, 20)
        Me.cbState.TabIndex = 165
        Me.cbState.Text = "SETUP"
        '
        'btnGetState
        '
        Me.btnGetState.Location = New System.Drawing.Point(229, 87)
        Me.btnGetState.Name = "btnGetState"
        Me.btnGetState.Size = New System.Drawing.Size(104, 23)
        Me.btnGetState.TabIndex = 172
        Me.btnGetState.Text = "RCP State取得"
        '
        'btnSetState
        '
        Me.btnSetState.Location = New System.Drawing.Point(5, 87)
        Me.btnSetState.Name = "btnSetState"
        Me.btnSetState.Size = New System.Drawing.Size(104, 23)
        Me.btnSetState.TabIndex = 171
        Me.btnSetState.Text = "RCP State設定"
        '
        'btnDelIno
        '
        Me.btnDelIno.Location = New System.Drawing.Point(229, 45)
        Me.btnDelIno.Name = "btnDelIno"
        Me.btnDelIno.Size = New System.Drawing.Size(104, 23)
        Me.btnDelIno.TabIndex = 170
        Me.btnDelIno.Text = "RCPID削除"
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(117, 45)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnGetInfo.TabIndex = 169
        Me.btnGetInfo.Text = "RCP情報取得"
        '
        'btnSetInfo
        '
        Me.btnSetInfo.Location = New System.Drawing.Point(5, 45)
        Me.btnSetInfo.Name = "btnSetInfo"
        Me.btnSetInfo.Size = New System.Drawing.Size(104, 23)
        Me.btnSetInfo.TabIndex = 168
        Me.btnSetInfo.Text = "RCP情報設定"
        '
        'btnAlloc
        '
        Me.btnAlloc.Location = New System.Drawing.Point(5, 15)
        Me.btnAlloc.Name = "btnAlloc"
        Me.btnAlloc.Size = New System.Drawing.Size(104, 24)
        Me.btnAlloc.TabIndex = 167
        Me.btnAlloc.Text = "新規ID割り当て"
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(117, 15)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 166
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(275, 7)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(50, 20)
        Me.btnRefresh.TabIndex = 172
        Me.btnRefresh.Text = "更新"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'formRCP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 495)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formRCP"
        Me.Text = "formRCP"
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.groupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents txtRcpBody As System.Windows.Forms.TextBox
    Friend WithEvents label8 As System.Windows.Forms.Label
    Friend WithEvents txtParaV1 As System.Windows.Forms.TextBox
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents txtParaN1 As System.Windows.Forms.TextBox
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents txtParaN2 As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents txtParaV2 As System.Windows.Forms.TextBox
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Private groupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents label11 As System.Windows.Forms.Label
    Friend WithEvents txtSecCode As System.Windows.Forms.TextBox
    Friend WithEvents btnS15F17 As System.Windows.Forms.Button
    Friend WithEvents btnS15F13 As System.Windows.Forms.Button
    Friend WithEvents btnS15F9 As System.Windows.Forms.Button
    Friend WithEvents btnS15F7 As System.Windows.Forms.Button
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents txtNewRcp As System.Windows.Forms.TextBox
    Friend WithEvents cbS15F3 As System.Windows.Forms.ComboBox
    Friend WithEvents label9 As System.Windows.Forms.Label
    Friend WithEvents btnS15F5 As System.Windows.Forms.Button
    Friend WithEvents btnS15F3 As System.Windows.Forms.Button
    Private groupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents cbState As System.Windows.Forms.ComboBox
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label14 As System.Windows.Forms.Label
    Friend WithEvents label13 As System.Windows.Forms.Label
    Friend WithEvents label12 As System.Windows.Forms.Label
    Friend WithEvents label16 As System.Windows.Forms.Label
    Friend WithEvents label15 As System.Windows.Forms.Label
    Friend WithEvents btnGetState As System.Windows.Forms.Button
    Friend WithEvents btnSetState As System.Windows.Forms.Button
    Friend WithEvents btnDelIno As System.Windows.Forms.Button
    Friend WithEvents btnGetInfo As System.Windows.Forms.Button
    Friend WithEvents btnSetInfo As System.Windows.Forms.Button
    Friend WithEvents btnAlloc As System.Windows.Forms.Button
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Private WithEvents btnRefresh As System.Windows.Forms.Button
End Class
