Partial Class formDgv
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formDgv))
        Me.dgv = New System.Windows.Forms.DataGridView
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.menuMain = New System.Windows.Forms.MenuStrip
        Me.menuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.menuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.menuView = New System.Windows.Forms.ToolStripMenuItem
        Me.mrenuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.menuTimerOn = New System.Windows.Forms.ToolStripMenuItem
        Me.menuTimerOff = New System.Windows.Forms.ToolStripMenuItem
        Me.menuTimerInterval = New System.Windows.Forms.ToolStripMenuItem
        Me.menuHtml = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgv
        '
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv.Location = New System.Drawing.Point(26, 12)
        Me.dgv.Name = "dgv"
        Me.dgv.RowTemplate.Height = 21
        Me.dgv.Size = New System.Drawing.Size(46, 57)
        Me.dgv.TabIndex = 0
        '
        'menuMain
        '
        Me.menuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuFile, Me.menuView, Me.menuHtml})
        Me.menuMain.Location = New System.Drawing.Point(0, 0)
        Me.menuMain.Name = "menuMain"
        Me.menuMain.Size = New System.Drawing.Size(292, 24)
        Me.menuMain.TabIndex = 3
        Me.menuMain.Text = "menuStrip1"
        '
        'menuFile
        '
        Me.menuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menuExit})
        Me.menuFile.Name = "menuFile"
        Me.menuFile.Size = New System.Drawing.Size(57, 20)
        Me.menuFile.Text = "ﾌｧｲﾙ(&F)"
        '
        'menuExit
        '
        Me.menuExit.Name = "menuExit"
        Me.menuExit.Size = New System.Drawing.Size(113, 22)
        Me.menuExit.Text = "終了(&X)"
        '
        'menuView
        '
        Me.menuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mrenuRefresh, Me.menuTimerOn, Me.menuTimerOff, Me.menuTimerInterval})
        Me.menuView.Name = "menuView"
        Me.menuView.Size = New System.Drawing.Size(58, 20)
        Me.menuView.Text = "表示(&V)"
        '
        'mrenuRefresh
        '
        Me.mrenuRefresh.Name = "mrenuRefresh"
        Me.mrenuRefresh.Size = New System.Drawing.Size(161, 22)
        Me.mrenuRefresh.Text = "表示更新(&R)"
        '
        'menuTimerOn
        '
        Me.menuTimerOn.Name = "menuTimerOn"
        Me.menuTimerOn.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerOn.Text = "周期更新On(&N)"
        '
        'menuTimerOff
        '
        Me.menuTimerOff.Name = "menuTimerOff"
        Me.menuTimerOff.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerOff.Text = "周期更新Off(&F)"
        '
        'menuTimerInterval
        '
        Me.menuTimerInterval.Name = "menuTimerInterval"
        Me.menuTimerInterval.Size = New System.Drawing.Size(161, 22)
        Me.menuTimerInterval.Text = "周期時間設定(P)"
        '
        'menuHtml
        '
        Me.menuHtml.Name = "menuHtml"
        Me.menuHtml.Size = New System.Drawing.Size(92, 20)
        Me.menuHtml.Text = "HTML表示(&H)"
        '
        'formDgv
        '
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.menuMain)
        Me.Controls.Add(Me.dgv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formDgv"
        Me.Text = "formDgv"
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuMain.ResumeLayout(False)
        Me.menuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgv As System.Windows.Forms.DataGridView
    Private WithEvents timer1 As System.Windows.Forms.Timer
    Private WithEvents menuMain As System.Windows.Forms.MenuStrip
    Private WithEvents menuFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuExit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuView As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mrenuRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerOn As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerOff As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuTimerInterval As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menuHtml As System.Windows.Forms.ToolStripMenuItem
End Class
