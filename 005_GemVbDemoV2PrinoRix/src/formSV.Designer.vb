<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSV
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
    Me.btnGetAll = New Button()
    Me.btnQuit = New Button()
    Me.btnGetUnits = New Button()
    Me.btnGetArraySize = New Button()
    Me.btnGetMax = New Button()
    Me.btnGetFormat = New Button()
    Me.btnGetMin = New Button()
    Me.btnGetName = New Button()
    Me.btnGetNominal = New Button()
    Me.btnGetVal = New Button()
    Me.btnSetVal = New Button()
    Me.btnGetList = New Button()
    Me.txtVal = New TextBox()
    Me.label2 = New Label()
    Me.cbId = New ComboBox()
    Me.label1 = New Label()
    Me.btnShowDgv = New Button()
    Me.SuspendLayout()
    Me.btnGetAll.Location = New Point(128, 71)
    Me.btnGetAll.Name = "btnGetAll"
    Me.btnGetAll.Size = New Size(104, 24)
    Me.btnGetAll.TabIndex = 67
    Me.btnGetAll.Text = "ID全情報取得"
    Me.btnQuit.Location = New Point(179, 303)
    Me.btnQuit.Name = "btnQuit"
    Me.btnQuit.Size = New Size(53, 23)
    Me.btnQuit.TabIndex = 66
    Me.btnQuit.Text = "閉じる"
    Me.btnGetUnits.Location = New Point(128, 239)
    Me.btnGetUnits.Name = "btnGetUnits"
    Me.btnGetUnits.Size = New Size(104, 23)
    Me.btnGetUnits.TabIndex = 65
    Me.btnGetUnits.Text = "物理単位名取得"
    Me.btnGetArraySize.Location = New Point(128, 207)
    Me.btnGetArraySize.Name = "btnGetArraySize"
    Me.btnGetArraySize.Size = New Size(104, 23)
    Me.btnGetArraySize.TabIndex = 63
    Me.btnGetArraySize.Text = "配列ｻｲｽﾞ取得"
    Me.btnGetMax.Location = New Point(8, 207)
    Me.btnGetMax.Name = "btnGetMax"
    Me.btnGetMax.Size = New Size(104, 23)
    Me.btnGetMax.TabIndex = 62
    Me.btnGetMax.Text = "最大値取得"
    Me.btnGetFormat.Location = New Point(128, 175)
    Me.btnGetFormat.Name = "btnGetFormat"
    Me.btnGetFormat.Size = New Size(104, 23)
    Me.btnGetFormat.TabIndex = 61
    Me.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得"
    Me.btnGetMin.Location = New Point(8, 175)
    Me.btnGetMin.Name = "btnGetMin"
    Me.btnGetMin.Size = New Size(104, 23)
    Me.btnGetMin.TabIndex = 60
    Me.btnGetMin.Text = "最小値取得"
    Me.btnGetName.Location = New Point(128, 143)
    Me.btnGetName.Name = "btnGetName"
    Me.btnGetName.Size = New Size(104, 23)
    Me.btnGetName.TabIndex = 59
    Me.btnGetName.Text = "変数名取得"
    Me.btnGetNominal.Location = New Point(8, 143)
    Me.btnGetNominal.Name = "btnGetNominal"
    Me.btnGetNominal.Size = New Size(104, 23)
    Me.btnGetNominal.TabIndex = 58
    Me.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得"
    Me.btnGetVal.Location = New Point(128, 111)
    Me.btnGetVal.Name = "btnGetVal"
    Me.btnGetVal.Size = New Size(104, 23)
    Me.btnGetVal.TabIndex = 57
    Me.btnGetVal.Text = "変数値取得"
    Me.btnSetVal.Location = New Point(8, 111)
    Me.btnSetVal.Name = "btnSetVal"
    Me.btnSetVal.Size = New Size(104, 23)
    Me.btnSetVal.TabIndex = 56
    Me.btnSetVal.Text = "変数値設定"
    Me.btnGetList.Location = New Point(8, 71)
    Me.btnGetList.Name = "btnGetList"
    Me.btnGetList.Size = New Size(104, 23)
    Me.btnGetList.TabIndex = 55
    Me.btnGetList.Text = "IDﾘｽﾄ表示"
    Me.txtVal.Location = New Point(64, 39)
    Me.txtVal.Name = "txtVal"
    Me.txtVal.Size = New Size(168, 19)
    Me.txtVal.TabIndex = 54
    Me.label2.Location = New Point(8, 39)
    Me.label2.Name = "label2"
    Me.label2.Size = New Size(48, 16)
    Me.label2.TabIndex = 53
    Me.label2.Text = "値入力"
    Me.cbId.Location = New Point(64, 7)
    Me.cbId.Name = "cbId"
    Me.cbId.Size = New Size(168, 20)
    Me.cbId.TabIndex = 52
    Me.cbId.Text = "comboBox1"
    Me.label1.Location = New Point(8, 7)
    Me.label1.Name = "label1"
    Me.label1.Size = New Size(56, 16)
    Me.label1.TabIndex = 51
    Me.label1.Text = "SVID選択"
    Me.btnShowDgv.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
    Me.btnShowDgv.Location = New Point(8, 271)
    Me.btnShowDgv.Name = "btnShowDgv"
    Me.btnShowDgv.Size = New Size(104, 23)
    Me.btnShowDgv.TabIndex = 104
    Me.btnShowDgv.Text = "情報一覧表"
    Me.btnShowDgv.UseVisualStyleBackColor = False
    Me.AutoScaleDimensions = New SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = AutoScaleMode.Font
    Me.ClientSize = New Size(240, 331)
    Me.Controls.Add(Me.btnShowDgv)
    Me.Controls.Add(Me.btnGetAll)
    Me.Controls.Add(Me.btnQuit)
    Me.Controls.Add(Me.btnGetUnits)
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
    Me.Name = "formSV"
    Me.Text = "formSV"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents btnGetAll As System.Windows.Forms.Button
  Friend WithEvents btnQuit As System.Windows.Forms.Button
  Friend WithEvents btnGetUnits As System.Windows.Forms.Button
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
