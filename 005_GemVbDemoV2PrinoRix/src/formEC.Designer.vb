<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formEC
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnGetList = New System.Windows.Forms.Button
        Me.txtVal = New System.Windows.Forms.TextBox
        Me.label2 = New System.Windows.Forms.Label
        Me.cbId = New System.Windows.Forms.ComboBox
        Me.label1 = New System.Windows.Forms.Label
        Me.gbS2Fx = New System.Windows.Forms.GroupBox
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.btnEnable = New System.Windows.Forms.Button
        Me.btnDisable = New System.Windows.Forms.Button
        Me.label4 = New System.Windows.Forms.Label
        Me.btnS2F29 = New System.Windows.Forms.Button
        Me.label3 = New System.Windows.Forms.Label
        Me.lstId = New System.Windows.Forms.ListBox
        Me.btnS2F15 = New System.Windows.Forms.Button
        Me.btnS2F13 = New System.Windows.Forms.Button
        Me.label10 = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.label7 = New System.Windows.Forms.Label
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnGetAll = New System.Windows.Forms.Button
        Me.btnGetUnits = New System.Windows.Forms.Button
        Me.btnCheckVal = New System.Windows.Forms.Button
        Me.btnGetArraySize = New System.Windows.Forms.Button
        Me.btnGetMax = New System.Windows.Forms.Button
        Me.btnGetFormat = New System.Windows.Forms.Button
        Me.btnGetMin = New System.Windows.Forms.Button
        Me.btnGetName = New System.Windows.Forms.Button
        Me.btnGetNominal = New System.Windows.Forms.Button
        Me.btnGetVal = New System.Windows.Forms.Button
        Me.btnSetVal = New System.Windows.Forms.Button
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnQuit = New System.Windows.Forms.Button
        Me.btnShowDgv = New System.Windows.Forms.Button
        Me.gbS2Fx.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGetList
        '
        Me.btnGetList.Location = New System.Drawing.Point(8, 71)
        Me.btnGetList.Name = "btnGetList"
        Me.btnGetList.Size = New System.Drawing.Size(104, 23)
        Me.btnGetList.TabIndex = 55
        Me.btnGetList.Text = "IDﾘｽﾄ表示"
        '
        'txtVal
        '
        Me.txtVal.Location = New System.Drawing.Point(64, 39)
        Me.txtVal.Name = "txtVal"
        Me.txtVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVal.TabIndex = 54
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(8, 39)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(48, 16)
        Me.label2.TabIndex = 53
        Me.label2.Text = "Value"
        '
        'cbId
        '
        Me.cbId.Location = New System.Drawing.Point(64, 7)
        Me.cbId.Name = "cbId"
        Me.cbId.Size = New System.Drawing.Size(168, 20)
        Me.cbId.TabIndex = 52
        Me.cbId.Text = "comboBox1"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(8, 7)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(56, 16)
        Me.label1.TabIndex = 51
        Me.label1.Text = "ECID選択"
        '
        'gbS2Fx
        '
        Me.gbS2Fx.Controls.Add(Me.txtCount)
        Me.gbS2Fx.Controls.Add(Me.btnEnable)
        Me.gbS2Fx.Controls.Add(Me.btnDisable)
        Me.gbS2Fx.Controls.Add(Me.label4)
        Me.gbS2Fx.Controls.Add(Me.btnS2F29)
        Me.gbS2Fx.Controls.Add(Me.label3)
        Me.gbS2Fx.Controls.Add(Me.lstId)
        Me.gbS2Fx.Controls.Add(Me.btnS2F15)
        Me.gbS2Fx.Controls.Add(Me.btnS2F13)
        Me.gbS2Fx.Controls.Add(Me.label10)
        Me.gbS2Fx.Controls.Add(Me.btnAdd)
        Me.gbS2Fx.Controls.Add(Me.label7)
        Me.gbS2Fx.Controls.Add(Me.btnReset)
        Me.gbS2Fx.Location = New System.Drawing.Point(7, 302)
        Me.gbS2Fx.Name = "gbS2Fx"
        Me.gbS2Fx.Size = New System.Drawing.Size(263, 272)
        Me.gbS2Fx.TabIndex = 82
        Me.gbS2Fx.TabStop = False
        Me.gbS2Fx.Text = "EC S2F13, S2F15, S2F29送信"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(213, 245)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(44, 19)
        Me.txtCount.TabIndex = 104
        Me.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(105, 243)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(89, 23)
        Me.btnEnable.TabIndex = 103
        Me.btnEnable.Text = "連続送信開始"
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(10, 243)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(89, 23)
        Me.btnDisable.TabIndex = 102
        Me.btnDisable.Text = "連続送信停止"
        '
        'label4
        '
        Me.label4.Location = New System.Drawing.Point(177, 21)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(59, 14)
        Me.label4.TabIndex = 99
        Me.label4.Text = "IDﾘｽﾄ"
        '
        'btnS2F29
        '
        Me.btnS2F29.Location = New System.Drawing.Point(8, 208)
        Me.btnS2F29.Name = "btnS2F29"
        Me.btnS2F29.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F29.TabIndex = 98
        Me.btnS2F29.Text = "S2F29送信"
        '
        'label3
        '
        Me.label3.Location = New System.Drawing.Point(21, 193)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(68, 19)
        Me.label3.TabIndex = 97
        Me.label3.Text = "一覧要求"
        '
        'lstId
        '
        Me.lstId.FormattingEnabled = True
        Me.lstId.ItemHeight = 12
        Me.lstId.Location = New System.Drawing.Point(132, 38)
        Me.lstId.Name = "lstId"
        Me.lstId.Size = New System.Drawing.Size(120, 196)
        Me.lstId.TabIndex = 96
        '
        'btnS2F15
        '
        Me.btnS2F15.Location = New System.Drawing.Point(8, 153)
        Me.btnS2F15.Name = "btnS2F15"
        Me.btnS2F15.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F15.TabIndex = 94
        Me.btnS2F15.Text = "S2F15送信"
        '
        'btnS2F13
        '
        Me.btnS2F13.Location = New System.Drawing.Point(8, 100)
        Me.btnS2F13.Name = "btnS2F13"
        Me.btnS2F13.Size = New System.Drawing.Size(104, 23)
        Me.btnS2F13.TabIndex = 93
        Me.btnS2F13.Text = "S2F13送信"
        '
        'label10
        '
        Me.label10.Location = New System.Drawing.Point(21, 138)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(68, 19)
        Me.label10.TabIndex = 88
        Me.label10.Text = "EC送信"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(8, 48)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(104, 23)
        Me.btnAdd.TabIndex = 85
        Me.btnAdd.Text = "ECIDﾘｽﾄAdd"
        '
        'label7
        '
        Me.label7.Location = New System.Drawing.Point(21, 85)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(59, 18)
        Me.label7.TabIndex = 83
        Me.label7.Text = "EC要求"
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(8, 19)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(104, 23)
        Me.btnReset.TabIndex = 80
        Me.btnReset.Text = "ECIDﾘｽﾄReset"
        '
        'btnGetAll
        '
        Me.btnGetAll.Location = New System.Drawing.Point(128, 70)
        Me.btnGetAll.Name = "btnGetAll"
        Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
        Me.btnGetAll.TabIndex = 112
        Me.btnGetAll.Text = "ID全情報取得"
        '
        'btnGetUnits
        '
        Me.btnGetUnits.Location = New System.Drawing.Point(128, 240)
        Me.btnGetUnits.Name = "btnGetUnits"
        Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
        Me.btnGetUnits.TabIndex = 111
        Me.btnGetUnits.Text = "物理単位名取得"
        '
        'btnCheckVal
        '
        Me.btnCheckVal.Location = New System.Drawing.Point(8, 238)
        Me.btnCheckVal.Name = "btnCheckVal"
        Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
        Me.btnCheckVal.TabIndex = 110
        Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
        '
        'btnGetArraySize
        '
        Me.btnGetArraySize.Location = New System.Drawing.Point(128, 206)
        Me.btnGetArraySize.Name = "btnGetArraySize"
        Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
        Me.btnGetArraySize.TabIndex = 109
        Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
        '
        'btnGetMax
        '
        Me.btnGetMax.Location = New System.Drawing.Point(8, 206)
        Me.btnGetMax.Name = "btnGetMax"
        Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMax.TabIndex = 108
        Me.btnGetMax.Text = "最大値取得"
        '
        'btnGetFormat
        '
        Me.btnGetFormat.Location = New System.Drawing.Point(128, 174)
        Me.btnGetFormat.Name = "btnGetFormat"
        Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
        Me.btnGetFormat.TabIndex = 107
        Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
        '
        'btnGetMin
        '
        Me.btnGetMin.Location = New System.Drawing.Point(8, 174)
        Me.btnGetMin.Name = "btnGetMin"
        Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
        Me.btnGetMin.TabIndex = 106
        Me.btnGetMin.Text = "最小値取得"
        '
        'btnGetName
        '
        Me.btnGetName.Location = New System.Drawing.Point(128, 142)
        Me.btnGetName.Name = "btnGetName"
        Me.btnGetName.Size = New System.Drawing.Size(104, 23)
        Me.btnGetName.TabIndex = 105
        Me.btnGetName.Text = "変数名取得"
        '
        'btnGetNominal
        '
        Me.btnGetNominal.Location = New System.Drawing.Point(8, 142)
        Me.btnGetNominal.Name = "btnGetNominal"
        Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetNominal.TabIndex = 104
        Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
        '
        'btnGetVal
        '
        Me.btnGetVal.Location = New System.Drawing.Point(128, 110)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnGetVal.TabIndex = 103
        Me.btnGetVal.Text = "変数値取得"
        '
        'btnSetVal
        '
        Me.btnSetVal.Location = New System.Drawing.Point(8, 110)
        Me.btnSetVal.Name = "btnSetVal"
        Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
        Me.btnSetVal.TabIndex = 102
        Me.btnSetVal.Text = "変数値設定"
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(218, 580)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(52, 23)
        Me.btnQuit.TabIndex = 113
        Me.btnQuit.Text = "閉じる"
        '
        'btnShowDgv
        '
        Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnShowDgv.Location = New System.Drawing.Point(128, 273)
        Me.btnShowDgv.Name = "btnShowDgv"
        Me.btnShowDgv.Size = New System.Drawing.Size(104, 23)
        Me.btnShowDgv.TabIndex = 114
        Me.btnShowDgv.Text = "情報一覧表"
        Me.btnShowDgv.UseVisualStyleBackColor = False
        '
        'formEC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(274, 604)
        Me.Controls.Add(Me.btnShowDgv)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnGetAll)
        Me.Controls.Add(Me.btnGetUnits)
        Me.Controls.Add(Me.btnCheckVal)
        Me.Controls.Add(Me.btnGetArraySize)
        Me.Controls.Add(Me.btnGetMax)
        Me.Controls.Add(Me.btnGetFormat)
        Me.Controls.Add(Me.btnGetMin)
        Me.Controls.Add(Me.btnGetName)
        Me.Controls.Add(Me.btnGetNominal)
        Me.Controls.Add(Me.btnGetVal)
        Me.Controls.Add(Me.btnSetVal)
        Me.Controls.Add(Me.gbS2Fx)
        Me.Controls.Add(Me.btnGetList)
        Me.Controls.Add(Me.txtVal)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.cbId)
        Me.Controls.Add(Me.label1)
        Me.Name = "formEC"
        Me.Text = "formEC"
        Me.gbS2Fx.ResumeLayout(False)
        Me.gbS2Fx.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGetList As System.Windows.Forms.Button
    Friend WithEvents txtVal As System.Windows.Forms.TextBox
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents cbId As System.Windows.Forms.ComboBox
    Friend WithEvents label1 As System.Windows.Forms.Label
    Private gbS2Fx As System.Windows.Forms.GroupBox
    Friend WithEvents label4 As System.Windows.Forms.Label
    Friend WithEvents btnS2F29 As System.Windows.Forms.Button
    Friend WithEvents label3 As System.Windows.Forms.Label
    Private lstId As System.Windows.Forms.ListBox
    Friend WithEvents btnS2F15 As System.Windows.Forms.Button
    Friend WithEvents btnS2F13 As System.Windows.Forms.Button
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnGetAll As System.Windows.Forms.Button
    Friend WithEvents btnGetUnits As System.Windows.Forms.Button
    Friend WithEvents btnCheckVal As System.Windows.Forms.Button
    Friend WithEvents btnGetArraySize As System.Windows.Forms.Button
    Friend WithEvents btnGetMax As System.Windows.Forms.Button
    Friend WithEvents btnGetFormat As System.Windows.Forms.Button
    Friend WithEvents btnGetMin As System.Windows.Forms.Button
    Friend WithEvents btnGetName As System.Windows.Forms.Button
    Friend WithEvents btnGetNominal As System.Windows.Forms.Button
    Friend WithEvents btnGetVal As System.Windows.Forms.Button
    Friend WithEvents btnSetVal As System.Windows.Forms.Button
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents btnEnable As System.Windows.Forms.Button
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnShowDgv As System.Windows.Forms.Button
End Class
