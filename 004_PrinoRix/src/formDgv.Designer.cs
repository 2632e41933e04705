namespace PrinoRix
{
    partial class formDgv
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.dgv = new System.Windows.Forms.DataGridView();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            this.menuMain = new System.Windows.Forms.MenuStrip();
            this.menuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.menuExit = new System.Windows.Forms.ToolStripMenuItem();
            this.menuView = new System.Windows.Forms.ToolStripMenuItem();
            this.mrenuRefresh = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerOn = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerOff = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTimerInterval = new System.Windows.Forms.ToolStripMenuItem();
            this.menuHtml = new System.Windows.Forms.ToolStripMenuItem();
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).BeginInit();
            this.menuMain.SuspendLayout();
            this.SuspendLayout();
            this.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgv.Location = new System.Drawing.Point(26, 12);
            this.dgv.Name = "dgv";
            this.dgv.RowTemplate.Height = 21;
            this.dgv.Size = new System.Drawing.Size(46, 57);
            this.dgv.TabIndex = 0;
            this.menuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {this.menuFile, this.menuView, this.menuHtml});
            this.menuMain.Location = new System.Drawing.Point(0, 0);
            this.menuMain.Name = "menuMain";
            this.menuMain.Size = new System.Drawing.Size(292, 24);
            this.menuMain.TabIndex = 3;
            this.menuMain.Text = "menuStrip1";
            this.menuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {this.menuExit});
            this.menuFile.Name = "menuFile";
            this.menuFile.Size = new System.Drawing.Size(57, 20);
            this.menuFile.Text = "ﾌｧｲﾙ(&F)";
            this.menuExit.Name = "menuExit";
            this.menuExit.Click += new System.EventHandler(this.menuExit_Click);
            this.menuExit.Size = new System.Drawing.Size(113, 22);
            this.menuExit.Text = "終了(&X)";
            this.menuView.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {this.mrenuRefresh, this.menuTimerOn, this.menuTimerOff, this.menuTimerInterval});
            this.menuView.Name = "menuView";
            this.menuView.Size = new System.Drawing.Size(58, 20);
            this.menuView.Text = "表示(&V)";
            this.mrenuRefresh.Name = "mrenuRefresh";
            this.mrenuRefresh.Click += new System.EventHandler(this.mrenuRefresh_Click);
            this.mrenuRefresh.Size = new System.Drawing.Size(161, 22);
            this.mrenuRefresh.Text = "表示更新(&R)";
            this.menuTimerOn.Name = "menuTimerOn";
            this.menuTimerOn.Click += new System.EventHandler(this.menuTimerOn_Click);
            this.menuTimerOn.Size = new System.Drawing.Size(161, 22);
            this.menuTimerOn.Text = "周期更新On(&N)";
            this.menuTimerOff.Name = "menuTimerOff";
            this.menuTimerOff.Click += new System.EventHandler(this.menuTimerOff_Click);
            this.menuTimerOff.Size = new System.Drawing.Size(161, 22);
            this.menuTimerOff.Text = "周期更新Off(&F)";
            this.menuTimerInterval.Name = "menuTimerInterval";
            this.menuTimerInterval.Click += new System.EventHandler(this.menuTimerInterval_Click);
            this.menuTimerInterval.Size = new System.Drawing.Size(161, 22);
            this.menuTimerInterval.Text = "周期時間設定(P)";
            this.menuHtml.Name = "menuHtml";
            this.menuHtml.Click += new System.EventHandler(this.menuHtml_Click);
            this.menuHtml.Size = new System.Drawing.Size(92, 20);
            this.menuHtml.Text = "HTML表示(&H)";
            this.ClientSize = new System.Drawing.Size(292, 266);
            this.Controls.Add(this.menuMain);
            this.Controls.Add(this.dgv);
            this.Name = "formDgv";
            this.Load += new System.EventHandler(this.formDgv_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDgv_FormClosing);
            this.Text = "formDgv";
            ((System.ComponentModel.ISupportInitialize)(this.dgv)).EndInit();
            this.menuMain.ResumeLayout(false);
            this.menuMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.DataGridView dgv;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.MenuStrip menuMain;
        private System.Windows.Forms.ToolStripMenuItem menuFile;
        private System.Windows.Forms.ToolStripMenuItem menuExit;
        private System.Windows.Forms.ToolStripMenuItem menuView;
        private System.Windows.Forms.ToolStripMenuItem mrenuRefresh;
        private System.Windows.Forms.ToolStripMenuItem menuTimerOn;
        private System.Windows.Forms.ToolStripMenuItem menuTimerOff;
        private System.Windows.Forms.ToolStripMenuItem menuTimerInterval;
        private System.Windows.Forms.ToolStripMenuItem menuHtml;
    }
}
