namespace PrinoRix
{
    partial class formLog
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

        #region Windows フォーム デザイナーで生成されたコード

        private void InitializeComponent()
        {
            this.txtLog = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.cbLogOnOff = new System.Windows.Forms.ComboBox();
            this.labCount = new System.Windows.Forms.Label();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnResetFile = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // txtLog
            // 
            this.txtLog.AcceptsReturn = true;
            this.txtLog.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtLog.Location = new System.Drawing.Point(0, -1);
            this.txtLog.MaxLength = 65000;
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtLog.Size = new System.Drawing.Size(384, 638);
            this.txtLog.TabIndex = 102;
            this.txtLog.Text = "textBox1";
            this.txtLog.WordWrap = false;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(48, 649);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(63, 12);
            this.label6.TabIndex = 101;
            this.label6.Text = "Log On/Off";
            // 
            // cbLogOnOff
            // 
            this.cbLogOnOff.FormattingEnabled = true;
            this.cbLogOnOff.Items.AddRange(new object[] {" Off", " On"});
            this.cbLogOnOff.Location = new System.Drawing.Point(114, 646);
            this.cbLogOnOff.Name = "cbLogOnOff";
            this.cbLogOnOff.Size = new System.Drawing.Size(60, 20);
            this.cbLogOnOff.TabIndex = 100;
            // 
            // labCount
            // 
            this.labCount.Location = new System.Drawing.Point(178, 647);
            this.labCount.Name = "labCount";
            this.labCount.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
            this.labCount.Size = new System.Drawing.Size(73, 16);
            this.labCount.TabIndex = 99;
            this.labCount.Text = "0";
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(3, 643);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(40, 24);
            this.btnErase.TabIndex = 98;
            this.btnErase.Text = "消去";
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnResetFile
            // 
            this.btnResetFile.Location = new System.Drawing.Point(258, 644);
            this.btnResetFile.Name = "btnResetFile";
            this.btnResetFile.Size = new System.Drawing.Size(75, 23);
            this.btnResetFile.TabIndex = 105;
            this.btnResetFile.Text = "ﾌｧｲﾙ・ﾘｾｯﾄ";
            this.btnResetFile.UseVisualStyleBackColor = true;
            this.btnResetFile.Click += new System.EventHandler(this.btnResetFile_Click);
            // 
            // formLog
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 672);
            this.Controls.Add(this.btnResetFile);
            this.Controls.Add(this.txtLog);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.cbLogOnOff);
            this.Controls.Add(this.labCount);
            this.Controls.Add(this.btnErase);
            this.Name = "formLog";
            this.Text = "formLog";
            this.Load += new System.EventHandler(this.formLog_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formLog_FormClosing);
            this.Resize += new System.EventHandler(this.formLog_Resize);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox cbLogOnOff;
        internal System.Windows.Forms.Label labCount;
        internal System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnResetFile;
    }
}
