namespace PrinoRix
{
    partial class formSendReq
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
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.txtStream = new System.Windows.Forms.TextBox();
            this.txtFunction = new System.Windows.Forms.TextBox();
            this.txtData = new System.Windows.Forms.TextBox();
            this.chkWbit = new System.Windows.Forms.CheckBox();
            this.btnSend = new System.Windows.Forms.Button();
            this.btnQuit = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(11, 12);
            this.label1.Text = "S";
            this.txtStream.Location = new System.Drawing.Point(30, 12);
            this.txtStream.Name = "txtStream";
            this.txtStream.Size = new System.Drawing.Size(40, 19);
            this.txtStream.TabIndex = 0;
            this.txtStream.Text = "1";
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(80, 15);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(11, 12);
            this.label2.Text = "F";
            this.txtFunction.Location = new System.Drawing.Point(98, 12);
            this.txtFunction.Name = "txtFunction";
            this.txtFunction.Size = new System.Drawing.Size(40, 19);
            this.txtFunction.TabIndex = 1;
            this.txtFunction.Text = "1";
            this.chkWbit.AutoSize = true;
            this.chkWbit.Checked = true;
            this.chkWbit.Location = new System.Drawing.Point(160, 14);
            this.chkWbit.Name = "chkWbit";
            this.chkWbit.Size = new System.Drawing.Size(52, 16);
            this.chkWbit.TabIndex = 2;
            this.chkWbit.Text = "W-bit";
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(12, 45);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(41, 12);
            this.label3.Text = "ASCII";
            this.txtData.Location = new System.Drawing.Point(60, 42);
            this.txtData.Name = "txtData";
            this.txtData.Size = new System.Drawing.Size(200, 19);
            this.txtData.TabIndex = 3;
            this.btnSend.Location = new System.Drawing.Point(30, 75);
            this.btnSend.Name = "btnSend";
            this.btnSend.Click += new System.EventHandler(this.btnSend_Click);
            this.btnSend.Size = new System.Drawing.Size(90, 23);
            this.btnSend.TabIndex = 4;
            this.btnSend.Text = "1次Msg送信";
            this.btnQuit.Location = new System.Drawing.Point(190, 75);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            this.btnQuit.Size = new System.Drawing.Size(70, 23);
            this.btnQuit.TabIndex = 5;
            this.btnQuit.Text = "閉じる";
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(274, 108);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.txtStream);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.txtFunction);
            this.Controls.Add(this.chkWbit);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.txtData);
            this.Controls.Add(this.btnSend);
            this.Controls.Add(this.btnQuit);
            this.Name = "formSendReq";
            this.Load += new System.EventHandler(this.formSendReq_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formSendReq_FormClosing);
            this.Text = "1次Msg送信";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.TextBox txtStream;
        internal System.Windows.Forms.TextBox txtFunction;
        internal System.Windows.Forms.TextBox txtData;
        internal System.Windows.Forms.CheckBox chkWbit;
        internal System.Windows.Forms.Button btnSend;
        internal System.Windows.Forms.Button btnQuit;
    }
}
