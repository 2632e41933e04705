<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formDV
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.btnGetAll = New System.Windows.Forms.Button()
    Me.btnQuit = New System.Windows.Forms.Button()
    Me.btnGetUnits = New System.Windows.Forms.Button()
    Me.btnCheckVal = New System.Windows.Forms.Button()
    Me.btnGetArraySize = New System.Windows.Forms.Button()
    Me.btnGetMax = New System.Windows.Forms.Button()
    Me.btnGetFormat = New System.Windows.Forms.Button()
    Me.btnGetMin = New System.Windows.Forms.Button()
    Me.btnGetName = New System.Windows.Forms.Button()
    Me.btnGetNominal = New System.Windows.Forms.Button()
    Me.btnGetVal = New System.Windows.Forms.Button()
    Me.btnSetVal = New System.Windows.Forms.Button()
    Me.btnGetList = New System.Windows.Forms.Button()
    Me.txtVal = New System.Windows.Forms.TextBox()
    Me.label2 = New System.Windows.Forms.Label()
    Me.cbId = New System.Windows.Forms.ComboBox()
    Me.label1 = New System.Windows.Forms.Label()
    Me.btnShowDgv = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'btnGetAll
    '
    Me.btnGetAll.Location = New System.Drawing.Point(128, 71)
    Me.btnGetAll.Name = "btnGetAll"
    Me.btnGetAll.Size = New System.Drawing.Size(104, 24)
    Me.btnGetAll.TabIndex = 84
    Me.btnGetAll.Text = "ID全情報取得"
    '
    'btnQuit
    '
    Me.btnQuit.Location = New System.Drawing.Point(179, 297)
    Me.btnQuit.Name = "btnQuit"
    Me.btnQuit.Size = New System.Drawing.Size(53, 23)
    Me.btnQuit.TabIndex = 83
    Me.btnQuit.Text = "閉じる"
    '
    'btnGetUnits
    '
    Me.btnGetUnits.Location = New System.Drawing.Point(128, 239)
    Me.btnGetUnits.Name = "btnGetUnits"
    Me.btnGetUnits.Size = New System.Drawing.Size(104, 23)
    Me.btnGetUnits.TabIndex = 82
    Me.btnGetUnits.Text = "物理単位名取得"
    '
    'btnCheckVal
    '
    Me.btnCheckVal.Location = New System.Drawing.Point(8, 239)
    Me.btnCheckVal.Name = "btnCheckVal"
    Me.btnCheckVal.Size = New System.Drawing.Size(104, 23)
    Me.btnCheckVal.TabIndex = 81
    Me.btnCheckVal.Text = "値の妥当性ﾁｪｯｸ"
    '
    'btnGetArraySize
    '
    Me.btnGetArraySize.Location = New System.Drawing.Point(128, 207)
    Me.btnGetArraySize.Name = "btnGetArraySize"
    Me.btnGetArraySize.Size = New System.Drawing.Size(104, 23)
    Me.btnGetArraySize.TabIndex = 80
    Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
    '
    'btnGetMax
    '
    Me.btnGetMax.Location = New System.Drawing.Point(8, 207)
    Me.btnGetMax.Name = "btnGetMax"
    Me.btnGetMax.Size = New System.Drawing.Size(104, 23)
    Me.btnGetMax.TabIndex = 79
    Me.btnGetMax.Text = "最大値取得"
    '
    'btnGetFormat
    '
    Me.btnGetFormat.Location = New System.Drawing.Point(128, 175)
    Me.btnGetFormat.Name = "btnGetFormat"
    Me.btnGetFormat.Size = New System.Drawing.Size(104, 23)
    Me.btnGetFormat.TabIndex = 78
    Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
    '
    'btnGetMin
    '
    Me.btnGetMin.Location = New System.Drawing.Point(8, 175)
    Me.btnGetMin.Name = "btnGetMin"
    Me.btnGetMin.Size = New System.Drawing.Size(104, 23)
    Me.btnGetMin.TabIndex = 77
    Me.btnGetMin.Text = "最小値取得"
    '
    'btnGetName
    '
    Me.btnGetName.Location = New System.Drawing.Point(128, 143)
    Me.btnGetName.Name = "btnGetName"
    Me.btnGetName.Size = New System.Drawing.Size(104, 23)
    Me.btnGetName.TabIndex = 76
    Me.btnGetName.Text = "変数名取得"
    '
    'btnGetNominal
    '
    Me.btnGetNominal.Location = New System.Drawing.Point(8, 143)
    Me.btnGetNominal.Name = "btnGetNominal"
    Me.btnGetNominal.Size = New System.Drawing.Size(104, 23)
    Me.btnGetNominal.TabIndex = 75
    Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
    '
    'btnGetVal
    '
    Me.btnGetVal.Location = New System.Drawing.Point(128, 111)
    Me.btnGetVal.Name = "btnGetVal"
    Me.btnGetVal.Size = New System.Drawing.Size(104, 23)
    Me.btnGetVal.TabIndex = 74
    Me.btnGetVal.Text = "変数値取得"
    '
    'btnSetVal
    '
    Me.btnSetVal.Location = New System.Drawing.Point(8, 111)
    Me.btnSetVal.Name = "btnSetVal"
    Me.btnSetVal.Size = New System.Drawing.Size(104, 23)
    Me.btnSetVal.TabIndex = 73
    Me.btnSetVal.Text = "変数値設定"
    '
    'btnGetList
    '
    Me.btnGetList.Location = New System.Drawing.Point(8, 71)
    Me.btnGetList.Name = "btnGetList"
    Me.btnGetList.Size = New System.Drawing.Size(104, 23)
    Me.btnGetList.TabIndex = 72
    Me.btnGetList.Text = "IDﾘｽﾄ表示"
    '
    'txtVal
    '
    Me.txtVal.Location = New System.Drawing.Point(64, 39)
    Me.txtVal.Name = "txtVal"
    Me.txtVal.Size = New System.Drawing.Size(168, 19)
    Me.txtVal.TabIndex = 71
    '
    'label2
    '
    Me.label2.Location = New System.Drawing.Point(8, 39)
    Me.label2.Name = "label2"
    Me.label2.Size = New System.Drawing.Size(48, 16)
    Me.label2.TabIndex = 70
    Me.label2.Text = "値入力"
    '
    'cbId
    '
    Me.cbId.Location = New System.Drawing.Point(64, 7)
    Me.cbId.Name = "cbId"
    Me.cbId.Size = New System.Drawing.Size(168, 20)
    Me.cbId.TabIndex = 69
    Me.cbId.Text = "comboBox1"
    '
    'label1
    '
    Me.label1.Location = New System.Drawing.Point(8, 7)
    Me.label1.Name = "label1"
    Me.label1.Size = New System.Drawing.Size(56, 16)
    Me.label1.TabIndex = 68
    Me.label1.Text = "DVID選択"
    '
    'btnShowDgv
    '
    Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.btnShowDgv.Location = New System.Drawing.Point(8, 271)
    Me.btnShowDgv.Name = "btnShowDgv"
    Me.btnShowDgv.Size = New System.Drawing.Size(104, 24)
    Me.btnShowDgv.TabIndex = 108
    Me.btnShowDgv.Text = "情報一覧表"
    Me.btnShowDgv.UseVisualStyleBackColor = False
    '
    'formDV
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(240, 323)
    Me.Controls.Add(Me.btnShowDgv)
    Me.Controls.Add(Me.btnGetAll)
    Me.Controls.Add(Me.btnQuit)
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
    Me.Controls.Add(Me.btnGetList)
    Me.Controls.Add(Me.txtVal)
    Me.Controls.Add(Me.label2)
    Me.Controls.Add(Me.cbId)
    Me.Controls.Add(Me.label1)
    Me.Name = "formDV"
    Me.Text = "formDV"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents btnGetAll As System.Windows.Forms.Button
  Friend WithEvents btnQuit As System.Windows.Forms.Button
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
  Friend WithEvents btnGetList As System.Windows.Forms.Button
  Friend WithEvents txtVal As System.Windows.Forms.TextBox
  Friend WithEvents label2 As System.Windows.Forms.Label
  Friend WithEvents cbId As System.Windows.Forms.ComboBox
  Friend WithEvents label1 As System.Windows.Forms.Label
  Friend WithEvents btnShowDgv As System.Windows.Forms.Button
End Class
