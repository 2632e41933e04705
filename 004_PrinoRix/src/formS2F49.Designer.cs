namespace PrinoRix
{
    partial class formS2F49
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
            this.label1 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbPara = new System.Windows.Forms.ComboBox();
            this.cbCarid = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSend = new System.Windows.Forms.Button();
            this.cbCmd = new System.Windows.Forms.ComboBox();
            this.txtObjspec = new System.Windows.Forms.TextBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(13, 15);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(47, 12);
            this.label4.TabIndex = 11;
            this.label4.Text = "OBJSPEC";
            this.txtObjspec.Location = new System.Drawing.Point(96, 12);
            this.txtObjspec.Name = "txtObjspec";
            this.txtObjspec.Size = new System.Drawing.Size(147, 19);
            this.txtObjspec.TabIndex = 12;
            this.txtObjspec.Text = "OBJ:EQP";
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(13, 43);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 12);
            this.label1.TabIndex = 0;
            this.label1.Text = "ﾎｽﾄｺﾏﾝﾄﾞ";
            this.cbCmd.FormattingEnabled = true;
            this.cbCmd.Items.AddRange(new object[] {"PP-Select", "PP-Start"});
            this.cbCmd.Location = new System.Drawing.Point(96, 39);
            this.cbCmd.Name = "cbCmd";
            this.cbCmd.Size = new System.Drawing.Size(147, 20);
            this.cbCmd.TabIndex = 10;
            this.groupBox1.Controls.Add(this.cbPara);
            this.groupBox1.Controls.Add(this.cbCarid);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(12, 70);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(262, 100);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "ﾊﾟﾗﾒｰﾀ名と値";
            this.cbCarid.FormattingEnabled = true;
            this.cbCarid.Location = new System.Drawing.Point(86, 26);
            this.cbCarid.Name = "cbCarid";
            this.cbCarid.Size = new System.Drawing.Size(163, 20);
            this.cbCarid.TabIndex = 11;
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(25, 29);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(50, 12);
            this.label2.TabIndex = 1;
            this.label2.Text = "キャリアID";
            this.cbPara.FormattingEnabled = true;
            this.cbPara.Items.AddRange(new object[] {"param1", "param2", "param3"});
            this.cbPara.Location = new System.Drawing.Point(86, 64);
            this.cbPara.Name = "cbPara";
            this.cbPara.Size = new System.Drawing.Size(163, 20);
            this.cbPara.TabIndex = 12;
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(25, 67);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(55, 12);
            this.label3.TabIndex = 2;
            this.label3.Text = "PPNAME";
            this.btnSend.Location = new System.Drawing.Point(39, 178);
            this.btnSend.Name = "btnSend";
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            this.btnSend.Size = new System.Drawing.Size(78, 21);
            this.btnSend.TabIndex = 8;
            this.btnSend.Text = "S2F49送信";
            this.btnSend.UseVisualStyleBackColor = true;
            this.btnQuit.Location = new System.Drawing.Point(200, 178);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            this.btnQuit.Size = new System.Drawing.Size(61, 21);
            this.btnQuit.TabIndex = 9;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.UseVisualStyleBackColor = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(292, 206);
            this.Controls.Add(this.txtObjspec);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cbCmd);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.label1);
            this.Name = "formS2F49";
            this.Load += new System.EventHandler(this.formS2F49_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formS2F49_FormClosing);
            this.Text = "S2F49送信";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnSend;
        internal System.Windows.Forms.ComboBox cbCmd;
        internal System.Windows.Forms.ComboBox cbCarid;
        internal System.Windows.Forms.ComboBox cbPara;
        internal System.Windows.Forms.TextBox txtObjspec;
    }
}
