<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formS2F49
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
    Me.label1 = New System.Windows.Forms.Label()
    Me.label4 = New System.Windows.Forms.Label()
    Me.groupBox1 = New System.Windows.Forms.GroupBox()
    Me.cbPara = New System.Windows.Forms.ComboBox()
    Me.cbCarid = New System.Windows.Forms.ComboBox()
    Me.label3 = New System.Windows.Forms.Label()
    Me.label2 = New System.Windows.Forms.Label()
    Me.btnQuit = New System.Windows.Forms.Button()
    Me.btnSend = New System.Windows.Forms.Button()
    Me.cbCmd = New System.Windows.Forms.ComboBox()
    Me.txtObjspec = New System.Windows.Forms.TextBox()
    Me.groupBox1.SuspendLayout()
    Me.SuspendLayout()
    Me.label4.AutoSize = True
    Me.label4.Location = New System.Drawing.Point(13, 15)
    Me.label4.Name = "label4"
    Me.label4.Size = New System.Drawing.Size(47, 12)
    Me.label4.TabIndex = 11
    Me.label4.Text = "OBJSPEC"
    Me.txtObjspec.Location = New System.Drawing.Point(96, 12)
    Me.txtObjspec.Name = "txtObjspec"
    Me.txtObjspec.Size = New System.Drawing.Size(147, 19)
    Me.txtObjspec.TabIndex = 12
    Me.txtObjspec.Text = "OBJ:EQP"
    Me.label1.AutoSize = True
    Me.label1.Location = New System.Drawing.Point(13, 43)
    Me.label1.Name = "label1"
    Me.label1.Size = New System.Drawing.Size(56, 12)
    Me.label1.TabIndex = 0
    Me.label1.Text = "ﾎｽﾄｺﾏﾝﾄﾞ"
    Me.cbCmd.FormattingEnabled = True
    Me.cbCmd.Items.AddRange(New Object() {"PP-Select", "PP-Start"})
    Me.cbCmd.Location = New System.Drawing.Point(96, 39)
    Me.cbCmd.Name = "cbCmd"
    Me.cbCmd.Size = New System.Drawing.Size(147, 20)
    Me.cbCmd.TabIndex = 10
    Me.groupBox1.Controls.Add(Me.cbPara)
    Me.groupBox1.Controls.Add(Me.cbCarid)
    Me.groupBox1.Controls.Add(Me.label3)
    Me.groupBox1.Controls.Add(Me.label2)
    Me.groupBox1.Location = New System.Drawing.Point(12, 70)
    Me.groupBox1.Name = "groupBox1"
    Me.groupBox1.Size = New System.Drawing.Size(262, 100)
    Me.groupBox1.TabIndex = 1
    Me.groupBox1.TabStop = False
    Me.groupBox1.Text = "ﾊﾟﾗﾒｰﾀ名と値"
    Me.cbCarid.FormattingEnabled = True
    Me.cbCarid.Location = New System.Drawing.Point(86, 26)
    Me.cbCarid.Name = "cbCarid"
    Me.cbCarid.Size = New System.Drawing.Size(163, 20)
    Me.cbCarid.TabIndex = 11
    Me.label2.AutoSize = True
    Me.label2.Location = New System.Drawing.Point(25, 29)
    Me.label2.Name = "label2"
    Me.label2.Size = New System.Drawing.Size(50, 12)
    Me.label2.TabIndex = 1
    Me.label2.Text = "キャリアID"
    Me.cbPara.FormattingEnabled = True
    Me.cbPara.Items.AddRange(New Object() {"param1", "param2", "param3"})
    Me.cbPara.Location = New System.Drawing.Point(86, 64)
    Me.cbPara.Name = "cbPara"
    Me.cbPara.Size = New System.Drawing.Size(163, 20)
    Me.cbPara.TabIndex = 12
    Me.label3.AutoSize = True
    Me.label3.Location = New System.Drawing.Point(25, 67)
    Me.label3.Name = "label3"
    Me.label3.Size = New System.Drawing.Size(55, 12)
    Me.label3.TabIndex = 2
    Me.label3.Text = "PPNAME"
    Me.btnSend.Location = New System.Drawing.Point(39, 178)
    Me.btnSend.Name = "btnSend"
    Me.btnSend.Size = New System.Drawing.Size(78, 21)
    Me.btnSend.TabIndex = 8
    Me.btnSend.Text = "S2F49送信"
    Me.btnSend.UseVisualStyleBackColor = True
    Me.btnQuit.Location = New System.Drawing.Point(200, 178)
    Me.btnQuit.Name = "btnQuit"
    Me.btnQuit.Size = New System.Drawing.Size(61, 21)
    Me.btnQuit.TabIndex = 9
    Me.btnQuit.Text = "閉じる"
    Me.btnQuit.UseVisualStyleBackColor = True
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(292, 206)
    Me.Controls.Add(Me.txtObjspec)
    Me.Controls.Add(Me.label4)
    Me.Controls.Add(Me.cbCmd)
    Me.Controls.Add(Me.btnQuit)
    Me.Controls.Add(Me.btnSend)
    Me.Controls.Add(Me.groupBox1)
    Me.Controls.Add(Me.label1)
    Me.Name = "formS2F49"
    Me.Text = "S2F49送信"
    Me.groupBox1.ResumeLayout(False)
    Me.groupBox1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents label1 As System.Windows.Forms.Label
  Friend WithEvents label4 As System.Windows.Forms.Label
  Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents cbPara As System.Windows.Forms.ComboBox
  Friend WithEvents cbCarid As System.Windows.Forms.ComboBox
  Friend WithEvents label3 As System.Windows.Forms.Label
  Friend WithEvents label2 As System.Windows.Forms.Label
  Friend WithEvents btnQuit As System.Windows.Forms.Button
  Friend WithEvents btnSend As System.Windows.Forms.Button
  Friend WithEvents cbCmd As System.Windows.Forms.ComboBox
  Friend WithEvents txtObjspec As System.Windows.Forms.TextBox
End Class
