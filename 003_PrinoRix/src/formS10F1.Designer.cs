namespace PrinoRix {
    partial class formS10F1 {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formS10F1));
            this.label1 = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.txtMsg = new System.Windows.Forms.TextBox();
            this.btnSendS10F1 = new System.Windows.Forms.Button();
            this.cbTid = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.btnSendS10F3 = new System.Windows.Forms.Button();
            this.btnSendS10F5 = new System.Windows.Forms.Button();
            this.btnErase = new System.Windows.Forms.Button();
            this.txtMsgs = new System.Windows.Forms.TextBox();
            this.btnAdd = new System.Windows.Forms.Button();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.txtCount = new System.Windows.Forms.TextBox();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(17, 63);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(48, 16);
            this.label1.TabIndex = 15;
            this.label1.Text = "ﾒｯｾ-ｼﾞ";
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(333, 259);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(64, 24);
            this.btnCancel.TabIndex = 14;
            this.btnCancel.Text = "閉じる";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // txtMsg
            // 
            this.txtMsg.Location = new System.Drawing.Point(69, 60);
            this.txtMsg.Name = "txtMsg";
            this.txtMsg.Size = new System.Drawing.Size(328, 19);
            this.txtMsg.TabIndex = 13;
            this.txtMsg.Text = "This is a test message.";
            // 
            // btnSendS10F1
            // 
            this.btnSendS10F1.Location = new System.Drawing.Point(19, 259);
            this.btnSendS10F1.Name = "btnSendS10F1";
            this.btnSendS10F1.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F1.TabIndex = 12;
            this.btnSendS10F1.Text = "S10F1送信";
            this.btnSendS10F1.Click += new System.EventHandler(this.btnSend_Click);
            // 
            // cbTid
            // 
            this.cbTid.FormattingEnabled = true;
            this.cbTid.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "5",
            "6",
            "7",
            "8",
            "9",
            "10"});
            this.cbTid.Location = new System.Drawing.Point(69, 12);
            this.cbTid.Name = "cbTid";
            this.cbTid.Size = new System.Drawing.Size(71, 20);
            this.cbTid.TabIndex = 16;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(15, 12);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(48, 16);
            this.label2.TabIndex = 17;
            this.label2.Text = "端末ID";
            // 
            // btnSendS10F3
            // 
            this.btnSendS10F3.Location = new System.Drawing.Point(118, 259);
            this.btnSendS10F3.Name = "btnSendS10F3";
            this.btnSendS10F3.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F3.TabIndex = 18;
            this.btnSendS10F3.Text = "S10F3送信";
            this.btnSendS10F3.Click += new System.EventHandler(this.btnSendS10F3_Click);
            // 
            // btnSendS10F5
            // 
            this.btnSendS10F5.Location = new System.Drawing.Point(217, 259);
            this.btnSendS10F5.Name = "btnSendS10F5";
            this.btnSendS10F5.Size = new System.Drawing.Size(79, 24);
            this.btnSendS10F5.TabIndex = 19;
            this.btnSendS10F5.Text = "S10F5送信";
            this.btnSendS10F5.Click += new System.EventHandler(this.btnSendS10F5_Click);
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(4, 137);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(61, 21);
            this.btnErase.TabIndex = 22;
            this.btnErase.Text = "消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // txtMsgs
            // 
            this.txtMsgs.Location = new System.Drawing.Point(69, 87);
            this.txtMsgs.Multiline = true;
            this.txtMsgs.Name = "txtMsgs";
            this.txtMsgs.Size = new System.Drawing.Size(328, 155);
            this.txtMsgs.TabIndex = 21;
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(4, 86);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(61, 21);
            this.btnAdd.TabIndex = 20;
            this.btnAdd.Text = "Msg追加";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(352, 16);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(44, 19);
            this.txtCount.TabIndex = 104;
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(250, 14);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(96, 23);
            this.btnEnable.TabIndex = 103;
            this.btnEnable.Text = "S10F3連続送信";
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point(146, 14);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(98, 23);
            this.btnDisable.TabIndex = 102;
            this.btnDisable.Text = "S10F3送信停止";
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // formS10F1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(401, 286);
            this.Controls.Add(this.txtCount);
            this.Controls.Add(this.btnEnable);
            this.Controls.Add(this.btnDisable);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.txtMsgs);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.btnSendS10F5);
            this.Controls.Add(this.btnSendS10F3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbTid);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.txtMsg);
            this.Controls.Add(this.btnSendS10F1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "formS10F1";
            this.Text = "formS10Fx";
            this.Load += new System.EventHandler(this.formS10F1_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formS10F1_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.TextBox txtMsg;
        internal System.Windows.Forms.Button btnSendS10F1;
        private System.Windows.Forms.ComboBox cbTid;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnSendS10F3;
        internal System.Windows.Forms.Button btnSendS10F5;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.TextBox txtMsgs;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Timer timer1;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Button btnEnable;
        internal System.Windows.Forms.Button btnDisable;
    }
}
