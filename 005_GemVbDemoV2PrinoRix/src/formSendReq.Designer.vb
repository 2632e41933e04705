<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formSendReq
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
    Me.label2 = New System.Windows.Forms.Label()
    Me.label3 = New System.Windows.Forms.Label()
    Me.txtStream = New System.Windows.Forms.TextBox()
    Me.txtFunction = New System.Windows.Forms.TextBox()
    Me.txtData = New System.Windows.Forms.TextBox()
    Me.chkWbit = New System.Windows.Forms.CheckBox()
    Me.btnSend = New System.Windows.Forms.Button()
    Me.btnQuit = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    Me.label1.AutoSize = True
    Me.label1.Location = New System.Drawing.Point(12, 15)
    Me.label1.Name = "label1"
    Me.label1.Size = New System.Drawing.Size(11, 12)
    Me.label1.Text = "S"
    Me.txtStream.Location = New System.Drawing.Point(30, 12)
    Me.txtStream.Name = "txtStream"
    Me.txtStream.Size = New System.Drawing.Size(40, 19)
    Me.txtStream.TabIndex = 0
    Me.txtStream.Text = "1"
    Me.label2.AutoSize = True
    Me.label2.Location = New System.Drawing.Point(80, 15)
    Me.label2.Name = "label2"
    Me.label2.Size = New System.Drawing.Size(11, 12)
    Me.label2.Text = "F"
    Me.txtFunction.Location = New System.Drawing.Point(98, 12)
    Me.txtFunction.Name = "txtFunction"
    Me.txtFunction.Size = New System.Drawing.Size(40, 19)
    Me.txtFunction.TabIndex = 1
    Me.txtFunction.Text = "1"
    Me.chkWbit.AutoSize = True
    Me.chkWbit.Checked = True
    Me.chkWbit.Location = New System.Drawing.Point(160, 14)
    Me.chkWbit.Name = "chkWbit"
    Me.chkWbit.Size = New System.Drawing.Size(52, 16)
    Me.chkWbit.TabIndex = 2
    Me.chkWbit.Text = "W-bit"
    Me.label3.AutoSize = True
    Me.label3.Location = New System.Drawing.Point(12, 45)
    Me.label3.Name = "label3"
    Me.label3.Size = New System.Drawing.Size(41, 12)
    Me.label3.Text = "ASCII"
    Me.txtData.Location = New System.Drawing.Point(60, 42)
    Me.txtData.Name = "txtData"
    Me.txtData.Size = New System.Drawing.Size(200, 19)
    Me.txtData.TabIndex = 3
    Me.btnSend.Location = New System.Drawing.Point(30, 75)
    Me.btnSend.Name = "btnSend"
    Me.btnSend.Size = New System.Drawing.Size(90, 23)
    Me.btnSend.TabIndex = 4
    Me.btnSend.Text = "1次Msg送信"
    Me.btnQuit.Location = New System.Drawing.Point(190, 75)
    Me.btnQuit.Name = "btnQuit"
    Me.btnQuit.Size = New System.Drawing.Size(70, 23)
    Me.btnQuit.TabIndex = 5
    Me.btnQuit.Text = "閉じる"
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(274, 108)
    Me.Controls.Add(Me.label1)
    Me.Controls.Add(Me.txtStream)
    Me.Controls.Add(Me.label2)
    Me.Controls.Add(Me.txtFunction)
    Me.Controls.Add(Me.chkWbit)
    Me.Controls.Add(Me.label3)
    Me.Controls.Add(Me.txtData)
    Me.Controls.Add(Me.btnSend)
    Me.Controls.Add(Me.btnQuit)
    Me.Name = "formSendReq"
    Me.Text = "1次Msg送信"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents label1 As System.Windows.Forms.Label
  Friend WithEvents label2 As System.Windows.Forms.Label
  Friend WithEvents label3 As System.Windows.Forms.Label
  Friend WithEvents txtStream As System.Windows.Forms.TextBox
  Friend WithEvents txtFunction As System.Windows.Forms.TextBox
  Friend WithEvents txtData As System.Windows.Forms.TextBox
  Friend WithEvents chkWbit As System.Windows.Forms.CheckBox
  Friend WithEvents btnSend As System.Windows.Forms.Button
  Friend WithEvents btnQuit As System.Windows.Forms.Button
End Class
