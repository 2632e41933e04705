namespace PrinoRix
{
    partial class formMonitor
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
            this.btnReset = new System.Windows.Forms.Button();
            this.label12 = new System.Windows.Forms.Label();
            this.txtCTime = new System.Windows.Forms.TextBox();
            this.Label9 = new System.Windows.Forms.Label();
            this.txtCount = new System.Windows.Forms.TextBox();
            this.Label4 = new System.Windows.Forms.Label();
            this.txtNote = new System.Windows.Forms.TextBox();
            this.btnTMsg = new System.Windows.Forms.Button();
            this.btnAuto = new System.Windows.Forms.Button();
            this.btnRemote = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.labFw21 = new System.Windows.Forms.Label();
            this.labFw11 = new System.Windows.Forms.Label();
            this.labFw22 = new System.Windows.Forms.Label();
            this.labFw12 = new System.Windows.Forms.Label();
            this.txtPt2 = new System.Windows.Forms.Label();
            this.txtPt1 = new System.Windows.Forms.Label();
            this.txtDock2 = new System.Windows.Forms.Label();
            this.txtDock1 = new System.Windows.Forms.Label();
            this.txtWork = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnManual = new System.Windows.Forms.Button();
            this.btnLocal = new System.Windows.Forms.Button();
            this.btnOffline = new System.Windows.Forms.Button();
            this.btnUnload = new System.Windows.Forms.Button();
            this.btnOnline = new System.Windows.Forms.Button();
            this.btnCloseFoup = new System.Windows.Forms.Button();
            this.btnLoad2 = new System.Windows.Forms.Button();
            this.btnProcEnd = new System.Windows.Forms.Button();
            this.btnLoad1 = new System.Windows.Forms.Button();
            this.btnLoadEnd = new System.Windows.Forms.Button();
            this.btnVerifyId = new System.Windows.Forms.Button();
            this.btnOpenFoup = new System.Windows.Forms.Button();
            this.btnSlotMap = new System.Windows.Forms.Button();
            this.btnProcStart = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.txtAlarm = new System.Windows.Forms.TextBox();
            this.label23 = new System.Windows.Forms.Label();
            this.txtControl = new System.Windows.Forms.TextBox();
            this.label22 = new System.Windows.Forms.Label();
            this.txtCjId = new System.Windows.Forms.TextBox();
            this.txtAcc = new System.Windows.Forms.TextBox();
            this.txtLocation = new System.Windows.Forms.TextBox();
            this.txtUsage = new System.Windows.Forms.TextBox();
            this.txtPrjId = new System.Windows.Forms.TextBox();
            this.txtPPID = new System.Windows.Forms.TextBox();
            this.cbCarId = new System.Windows.Forms.ComboBox();
            this.label19 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.txtTMsg = new System.Windows.Forms.TextBox();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnReset
            // 
            this.btnReset.Location = new System.Drawing.Point(8, 504);
            this.btnReset.Name = "btnReset";
            this.btnReset.Size = new System.Drawing.Size(131, 27);
            this.btnReset.TabIndex = 268;
            this.btnReset.Text = "Alarm, Term Msgﾘｾｯﾄ";
            // 
            // label12
            // 
            this.label12.Location = new System.Drawing.Point(240, 427);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(64, 16);
            this.label12.TabIndex = 267;
            this.label12.Text = "ｻｲｸﾙ時間";
            // 
            // txtCTime
            // 
            this.txtCTime.Location = new System.Drawing.Point(303, 427);
            this.txtCTime.Name = "txtCTime";
            this.txtCTime.Size = new System.Drawing.Size(81, 19);
            this.txtCTime.TabIndex = 266;
            this.txtCTime.Text = "0";
            this.txtCTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // Label9
            // 
            this.Label9.Location = new System.Drawing.Point(240, 400);
            this.Label9.Name = "Label9";
            this.Label9.Size = new System.Drawing.Size(80, 16);
            this.Label9.TabIndex = 265;
            this.Label9.Text = "処理済み回数";
            // 
            // txtCount
            // 
            this.txtCount.Location = new System.Drawing.Point(328, 398);
            this.txtCount.Name = "txtCount";
            this.txtCount.Size = new System.Drawing.Size(56, 19);
            this.txtCount.TabIndex = 264;
            this.txtCount.Text = "0";
            this.txtCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // Label4
            // 
            this.Label4.BackColor = System.Drawing.Color.Lime;
            this.Label4.Location = new System.Drawing.Point(63, 6);
            this.Label4.Name = "Label4";
            this.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.Label4.Size = new System.Drawing.Size(273, 23);
            this.Label4.TabIndex = 263;
            this.Label4.Text = "画面左下の WP処理開始 ボタンのクリックで始めます。";
            this.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtNote
            // 
            this.txtNote.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.txtNote.Font = new System.Drawing.Font("MS UI Gothic", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtNote.ForeColor = System.Drawing.Color.Red;
            this.txtNote.Location = new System.Drawing.Point(80, 36);
            this.txtNote.Name = "txtNote";
            this.txtNote.Size = new System.Drawing.Size(304, 20);
            this.txtNote.TabIndex = 240;
            this.txtNote.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // btnTMsg
            // 
            this.btnTMsg.BackColor = System.Drawing.SystemColors.Control;
            this.btnTMsg.Location = new System.Drawing.Point(8, 475);
            this.btnTMsg.Name = "btnTMsg";
            this.btnTMsg.Size = new System.Drawing.Size(80, 23);
            this.btnTMsg.TabIndex = 238;
            this.btnTMsg.Text = "端末ﾒｯｾｰｼﾞ";
            this.btnTMsg.UseVisualStyleBackColor = false;
            // 
            // btnAuto
            // 
            this.btnAuto.BackColor = System.Drawing.SystemColors.Control;
            this.btnAuto.Location = new System.Drawing.Point(8, 423);
            this.btnAuto.Name = "btnAuto";
            this.btnAuto.Size = new System.Drawing.Size(80, 23);
            this.btnAuto.TabIndex = 236;
            this.btnAuto.Text = "AUTO";
            this.btnAuto.UseVisualStyleBackColor = false;
            this.btnAuto.Click += new System.EventHandler(this.btnAuto_Click);
            // 
            // btnRemote
            // 
            this.btnRemote.BackColor = System.Drawing.SystemColors.Control;
            this.btnRemote.Location = new System.Drawing.Point(192, 369);
            this.btnRemote.Name = "btnRemote";
            this.btnRemote.Size = new System.Drawing.Size(80, 23);
            this.btnRemote.TabIndex = 234;
            this.btnRemote.Text = "REMOTE";
            this.btnRemote.UseVisualStyleBackColor = false;
            // 
            // groupBox1
            // 
            this.groupBox1.BackColor = System.Drawing.Color.Navy;
            this.groupBox1.Controls.Add(this.labFw21);
            this.groupBox1.Controls.Add(this.labFw11);
            this.groupBox1.Controls.Add(this.labFw22);
            this.groupBox1.Controls.Add(this.labFw12);
            this.groupBox1.Controls.Add(this.txtPt2);
            this.groupBox1.Controls.Add(this.txtPt1);
            this.groupBox1.Controls.Add(this.txtDock2);
            this.groupBox1.Controls.Add(this.txtDock1);
            this.groupBox1.Controls.Add(this.txtWork);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(96, 60);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(192, 160);
            this.groupBox1.TabIndex = 239;
            this.groupBox1.TabStop = false;
            // 
            // labFw21
            // 
            this.labFw21.BackColor = System.Drawing.Color.Silver;
            this.labFw21.Location = new System.Drawing.Point(128, 120);
            this.labFw21.Name = "labFw21";
            this.labFw21.Size = new System.Drawing.Size(24, 16);
            this.labFw21.TabIndex = 10;
            this.labFw21.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // labFw11
            // 
            this.labFw11.BackColor = System.Drawing.Color.Silver;
            this.labFw11.Location = new System.Drawing.Point(40, 120);
            this.labFw11.Name = "labFw11";
            this.labFw11.Size = new System.Drawing.Size(24, 16);
            this.labFw11.TabIndex = 9;
            this.labFw11.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // labFw22
            // 
            this.labFw22.BackColor = System.Drawing.Color.Silver;
            this.labFw22.Location = new System.Drawing.Point(128, 88);
            this.labFw22.Name = "labFw22";
            this.labFw22.Size = new System.Drawing.Size(24, 16);
            this.labFw22.TabIndex = 8;
            this.labFw22.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // labFw12
            // 
            this.labFw12.BackColor = System.Drawing.Color.Silver;
            this.labFw12.Location = new System.Drawing.Point(40, 88);
            this.labFw12.Name = "labFw12";
            this.labFw12.Size = new System.Drawing.Size(24, 16);
            this.labFw12.TabIndex = 7;
            this.labFw12.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // txtPt2
            // 
            this.txtPt2.BackColor = System.Drawing.Color.White;
            this.txtPt2.Location = new System.Drawing.Point(104, 136);
            this.txtPt2.Name = "txtPt2";
            this.txtPt2.Size = new System.Drawing.Size(72, 16);
            this.txtPt2.TabIndex = 6;
            this.txtPt2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtPt1
            // 
            this.txtPt1.BackColor = System.Drawing.Color.White;
            this.txtPt1.Location = new System.Drawing.Point(16, 136);
            this.txtPt1.Name = "txtPt1";
            this.txtPt1.Size = new System.Drawing.Size(72, 16);
            this.txtPt1.TabIndex = 5;
            this.txtPt1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtDock2
            // 
            this.txtDock2.BackColor = System.Drawing.Color.White;
            this.txtDock2.Location = new System.Drawing.Point(104, 104);
            this.txtDock2.Name = "txtDock2";
            this.txtDock2.Size = new System.Drawing.Size(72, 16);
            this.txtDock2.TabIndex = 4;
            this.txtDock2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtDock1
            // 
            this.txtDock1.BackColor = System.Drawing.Color.White;
            this.txtDock1.Location = new System.Drawing.Point(16, 104);
            this.txtDock1.Name = "txtDock1";
            this.txtDock1.Size = new System.Drawing.Size(72, 16);
            this.txtDock1.TabIndex = 3;
            this.txtDock1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtWork
            // 
            this.txtWork.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(192)))));
            this.txtWork.Font = new System.Drawing.Font("MS UI Gothic", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtWork.Location = new System.Drawing.Point(16, 56);
            this.txtWork.Name = "txtWork";
            this.txtWork.Size = new System.Drawing.Size(160, 32);
            this.txtWork.TabIndex = 2;
            this.txtWork.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label3
            // 
            this.label3.BackColor = System.Drawing.Color.Black;
            this.label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.label3.Location = new System.Drawing.Point(16, 40);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(160, 16);
            this.label3.TabIndex = 1;
            this.label3.Text = "Work";
            this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label2
            // 
            this.label2.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(192)))), ((int)(((byte)(128)))));
            this.label2.Location = new System.Drawing.Point(24, 16);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(136, 16);
            this.label2.TabIndex = 0;
            this.label2.Text = "半導体製造装置";
            this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnManual
            // 
            this.btnManual.BackColor = System.Drawing.SystemColors.Control;
            this.btnManual.Location = new System.Drawing.Point(96, 423);
            this.btnManual.Name = "btnManual";
            this.btnManual.Size = new System.Drawing.Size(80, 23);
            this.btnManual.TabIndex = 237;
            this.btnManual.Text = "MANUAL";
            this.btnManual.UseVisualStyleBackColor = false;
            this.btnManual.Click += new System.EventHandler(this.btnManual_Click);
            // 
            // btnLocal
            // 
            this.btnLocal.BackColor = System.Drawing.SystemColors.Control;
            this.btnLocal.Location = new System.Drawing.Point(288, 369);
            this.btnLocal.Name = "btnLocal";
            this.btnLocal.Size = new System.Drawing.Size(80, 23);
            this.btnLocal.TabIndex = 235;
            this.btnLocal.Text = "LOCAL";
            this.btnLocal.UseVisualStyleBackColor = false;
            // 
            // btnOffline
            // 
            this.btnOffline.BackColor = System.Drawing.SystemColors.Control;
            this.btnOffline.Location = new System.Drawing.Point(96, 369);
            this.btnOffline.Name = "btnOffline";
            this.btnOffline.Size = new System.Drawing.Size(80, 23);
            this.btnOffline.TabIndex = 233;
            this.btnOffline.Text = "OFFLINE";
            this.btnOffline.UseVisualStyleBackColor = false;
            this.btnOffline.Click += new System.EventHandler(this.btnOffline_Click);
            // 
            // btnUnload
            // 
            this.btnUnload.BackColor = System.Drawing.SystemColors.Control;
            this.btnUnload.Location = new System.Drawing.Point(304, 204);
            this.btnUnload.Name = "btnUnload";
            this.btnUnload.Size = new System.Drawing.Size(80, 23);
            this.btnUnload.TabIndex = 232;
            this.btnUnload.Text = "搬出開始";
            this.btnUnload.UseVisualStyleBackColor = false;
            // 
            // btnOnline
            // 
            this.btnOnline.BackColor = System.Drawing.SystemColors.Control;
            this.btnOnline.Location = new System.Drawing.Point(8, 369);
            this.btnOnline.Name = "btnOnline";
            this.btnOnline.Size = new System.Drawing.Size(80, 23);
            this.btnOnline.TabIndex = 231;
            this.btnOnline.Text = "ONLINE";
            this.btnOnline.UseVisualStyleBackColor = false;
            this.btnOnline.Click += new System.EventHandler(this.btnOnline_Click);
            // 
            // btnCloseFoup
            // 
            this.btnCloseFoup.BackColor = System.Drawing.SystemColors.Control;
            this.btnCloseFoup.Location = new System.Drawing.Point(304, 140);
            this.btnCloseFoup.Name = "btnCloseFoup";
            this.btnCloseFoup.Size = new System.Drawing.Size(80, 23);
            this.btnCloseFoup.TabIndex = 230;
            this.btnCloseFoup.Text = "FOUP閉";
            this.btnCloseFoup.UseVisualStyleBackColor = false;
            // 
            // btnLoad2
            // 
            this.btnLoad2.BackColor = System.Drawing.SystemColors.Control;
            this.btnLoad2.Location = new System.Drawing.Point(208, 236);
            this.btnLoad2.Name = "btnLoad2";
            this.btnLoad2.Size = new System.Drawing.Size(64, 23);
            this.btnLoad2.TabIndex = 229;
            this.btnLoad2.Text = "ﾛｰﾄﾞ開始";
            this.btnLoad2.UseVisualStyleBackColor = false;
            // 
            // btnProcEnd
            // 
            this.btnProcEnd.BackColor = System.Drawing.SystemColors.Control;
            this.btnProcEnd.Location = new System.Drawing.Point(304, 76);
            this.btnProcEnd.Name = "btnProcEnd";
            this.btnProcEnd.Size = new System.Drawing.Size(80, 23);
            this.btnProcEnd.TabIndex = 228;
            this.btnProcEnd.Text = "処理終了";
            this.btnProcEnd.UseVisualStyleBackColor = false;
            // 
            // btnLoad1
            // 
            this.btnLoad1.BackColor = System.Drawing.SystemColors.Control;
            this.btnLoad1.Location = new System.Drawing.Point(112, 236);
            this.btnLoad1.Name = "btnLoad1";
            this.btnLoad1.Size = new System.Drawing.Size(64, 23);
            this.btnLoad1.TabIndex = 227;
            this.btnLoad1.Text = "ﾛｰﾄﾞ開始";
            this.btnLoad1.UseVisualStyleBackColor = false;
            // 
            // btnLoadEnd
            // 
            this.btnLoadEnd.BackColor = System.Drawing.SystemColors.Control;
            this.btnLoadEnd.Location = new System.Drawing.Point(8, 204);
            this.btnLoadEnd.Name = "btnLoadEnd";
            this.btnLoadEnd.Size = new System.Drawing.Size(80, 23);
            this.btnLoadEnd.TabIndex = 226;
            this.btnLoadEnd.Text = "ﾛｰﾄﾞ終了";
            this.btnLoadEnd.UseVisualStyleBackColor = false;
            // 
            // btnVerifyId
            // 
            this.btnVerifyId.BackColor = System.Drawing.SystemColors.Control;
            this.btnVerifyId.Location = new System.Drawing.Point(8, 172);
            this.btnVerifyId.Name = "btnVerifyId";
            this.btnVerifyId.Size = new System.Drawing.Size(80, 23);
            this.btnVerifyId.TabIndex = 225;
            this.btnVerifyId.Text = "CarID照合";
            this.btnVerifyId.UseVisualStyleBackColor = false;
            // 
            // btnOpenFoup
            // 
            this.btnOpenFoup.BackColor = System.Drawing.SystemColors.Control;
            this.btnOpenFoup.Location = new System.Drawing.Point(8, 140);
            this.btnOpenFoup.Name = "btnOpenFoup";
            this.btnOpenFoup.Size = new System.Drawing.Size(80, 23);
            this.btnOpenFoup.TabIndex = 224;
            this.btnOpenFoup.Text = "FOUP開";
            this.btnOpenFoup.UseVisualStyleBackColor = false;
            // 
            // btnSlotMap
            // 
            this.btnSlotMap.BackColor = System.Drawing.SystemColors.Control;
            this.btnSlotMap.Location = new System.Drawing.Point(8, 108);
            this.btnSlotMap.Name = "btnSlotMap";
            this.btnSlotMap.Size = new System.Drawing.Size(80, 23);
            this.btnSlotMap.TabIndex = 223;
            this.btnSlotMap.Text = "SMap照合";
            this.btnSlotMap.UseVisualStyleBackColor = false;
            // 
            // btnProcStart
            // 
            this.btnProcStart.BackColor = System.Drawing.SystemColors.Control;
            this.btnProcStart.Location = new System.Drawing.Point(8, 76);
            this.btnProcStart.Name = "btnProcStart";
            this.btnProcStart.Size = new System.Drawing.Size(80, 23);
            this.btnProcStart.TabIndex = 222;
            this.btnProcStart.Text = "処理開始";
            this.btnProcStart.UseVisualStyleBackColor = false;
            // 
            // label1
            // 
            this.label1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(128)))));
            this.label1.Location = new System.Drawing.Point(16, 36);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(64, 16);
            this.label1.TabIndex = 241;
            this.label1.Text = "処理状態";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtAlarm
            // 
            this.txtAlarm.ForeColor = System.Drawing.Color.Red;
            this.txtAlarm.Location = new System.Drawing.Point(88, 451);
            this.txtAlarm.Name = "txtAlarm";
            this.txtAlarm.Size = new System.Drawing.Size(296, 19);
            this.txtAlarm.TabIndex = 261;
            // 
            // label23
            // 
            this.label23.BackColor = System.Drawing.Color.Red;
            this.label23.ForeColor = System.Drawing.Color.White;
            this.label23.Location = new System.Drawing.Point(8, 451);
            this.label23.Name = "label23";
            this.label23.Size = new System.Drawing.Size(80, 16);
            this.label23.TabIndex = 260;
            this.label23.Text = "ｱﾗｰﾑ";
            this.label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtControl
            // 
            this.txtControl.Location = new System.Drawing.Point(83, 345);
            this.txtControl.Name = "txtControl";
            this.txtControl.Size = new System.Drawing.Size(120, 19);
            this.txtControl.TabIndex = 257;
            this.txtControl.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // label22
            // 
            this.label22.BackColor = System.Drawing.Color.Black;
            this.label22.ForeColor = System.Drawing.Color.White;
            this.label22.Location = new System.Drawing.Point(8, 399);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(80, 16);
            this.label22.TabIndex = 259;
            this.label22.Text = "ｱｸｾｽﾓｰﾄﾞ";
            this.label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtCjId
            // 
            this.txtCjId.Location = new System.Drawing.Point(280, 320);
            this.txtCjId.Name = "txtCjId";
            this.txtCjId.Size = new System.Drawing.Size(100, 19);
            this.txtCjId.TabIndex = 256;
            this.txtCjId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtAcc
            // 
            this.txtAcc.Location = new System.Drawing.Point(87, 399);
            this.txtAcc.Name = "txtAcc";
            this.txtAcc.Size = new System.Drawing.Size(118, 19);
            this.txtAcc.TabIndex = 258;
            this.txtAcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtLocation
            // 
            this.txtLocation.Location = new System.Drawing.Point(280, 294);
            this.txtLocation.Name = "txtLocation";
            this.txtLocation.Size = new System.Drawing.Size(100, 19);
            this.txtLocation.TabIndex = 255;
            this.txtLocation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtUsage
            // 
            this.txtUsage.Location = new System.Drawing.Point(280, 266);
            this.txtUsage.Name = "txtUsage";
            this.txtUsage.Size = new System.Drawing.Size(100, 19);
            this.txtUsage.TabIndex = 254;
            this.txtUsage.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtPrjId
            // 
            this.txtPrjId.Location = new System.Drawing.Point(83, 320);
            this.txtPrjId.Name = "txtPrjId";
            this.txtPrjId.Size = new System.Drawing.Size(100, 19);
            this.txtPrjId.TabIndex = 253;
            this.txtPrjId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // txtPPID
            // 
            this.txtPPID.Location = new System.Drawing.Point(83, 294);
            this.txtPPID.Name = "txtPPID";
            this.txtPPID.Size = new System.Drawing.Size(100, 19);
            this.txtPPID.TabIndex = 252;
            this.txtPPID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // cbCarId
            // 
            this.cbCarId.Location = new System.Drawing.Point(83, 266);
            this.cbCarId.Name = "cbCarId";
            this.cbCarId.Size = new System.Drawing.Size(112, 20);
            this.cbCarId.TabIndex = 251;
            // 
            // label19
            // 
            this.label19.BackColor = System.Drawing.Color.Black;
            this.label19.ForeColor = System.Drawing.Color.White;
            this.label19.Location = new System.Drawing.Point(200, 320);
            this.label19.Name = "label19";
            this.label19.Size = new System.Drawing.Size(80, 16);
            this.label19.TabIndex = 250;
            this.label19.Text = "CJobID";
            this.label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label18
            // 
            this.label18.BackColor = System.Drawing.Color.Black;
            this.label18.ForeColor = System.Drawing.Color.White;
            this.label18.Location = new System.Drawing.Point(8, 320);
            this.label18.Name = "label18";
            this.label18.Size = new System.Drawing.Size(80, 16);
            this.label18.TabIndex = 246;
            this.label18.Text = "PrJobID";
            this.label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label16
            // 
            this.label16.BackColor = System.Drawing.Color.Black;
            this.label16.ForeColor = System.Drawing.Color.White;
            this.label16.Location = new System.Drawing.Point(8, 294);
            this.label16.Name = "label16";
            this.label16.Size = new System.Drawing.Size(80, 16);
            this.label16.TabIndex = 245;
            this.label16.Text = "RCPID";
            this.label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label15
            // 
            this.label15.BackColor = System.Drawing.Color.Black;
            this.label15.ForeColor = System.Drawing.Color.White;
            this.label15.Location = new System.Drawing.Point(8, 266);
            this.label15.Name = "label15";
            this.label15.Size = new System.Drawing.Size(80, 16);
            this.label15.TabIndex = 244;
            this.label15.Text = "CarrierID";
            this.label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label14
            // 
            this.label14.BackColor = System.Drawing.Color.Black;
            this.label14.ForeColor = System.Drawing.Color.White;
            this.label14.Location = new System.Drawing.Point(216, 220);
            this.label14.Name = "label14";
            this.label14.Size = new System.Drawing.Size(48, 16);
            this.label14.TabIndex = 243;
            this.label14.Text = "ﾎﾟｰﾄ-2";
            this.label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label13
            // 
            this.label13.BackColor = System.Drawing.Color.Black;
            this.label13.ForeColor = System.Drawing.Color.White;
            this.label13.Location = new System.Drawing.Point(120, 220);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(48, 16);
            this.label13.TabIndex = 242;
            this.label13.Text = "ﾎﾟｰﾄ-1";
            this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label20
            // 
            this.label20.BackColor = System.Drawing.Color.Black;
            this.label20.ForeColor = System.Drawing.Color.White;
            this.label20.Location = new System.Drawing.Point(200, 294);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(80, 16);
            this.label20.TabIndex = 249;
            this.label20.Text = "Location";
            this.label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label21
            // 
            this.label21.BackColor = System.Drawing.Color.Black;
            this.label21.ForeColor = System.Drawing.Color.White;
            this.label21.Location = new System.Drawing.Point(200, 266);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(80, 16);
            this.label21.TabIndex = 248;
            this.label21.Text = "Usage";
            this.label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // label17
            // 
            this.label17.BackColor = System.Drawing.Color.Black;
            this.label17.ForeColor = System.Drawing.Color.White;
            this.label17.Location = new System.Drawing.Point(8, 345);
            this.label17.Name = "label17";
            this.label17.Size = new System.Drawing.Size(80, 16);
            this.label17.TabIndex = 247;
            this.label17.Text = "ｺﾝﾄﾛｰﾙ";
            this.label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtTMsg
            // 
            this.txtTMsg.Location = new System.Drawing.Point(88, 475);
            this.txtTMsg.Name = "txtTMsg";
            this.txtTMsg.Size = new System.Drawing.Size(296, 19);
            this.txtTMsg.TabIndex = 262;
            this.txtTMsg.Text = "This is a test message.";
            // 
            // formMonitor
            // 
            this.ClientSize = new System.Drawing.Size(392, 537);
            this.Controls.Add(this.btnReset);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.txtCTime);
            this.Controls.Add(this.Label9);
            this.Controls.Add(this.txtCount);
            this.Controls.Add(this.Label4);
            this.Controls.Add(this.txtNote);
            this.Controls.Add(this.btnTMsg);
            this.Controls.Add(this.btnAuto);
            this.Controls.Add(this.btnRemote);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnManual);
            this.Controls.Add(this.btnLocal);
            this.Controls.Add(this.btnOffline);
            this.Controls.Add(this.btnUnload);
            this.Controls.Add(this.btnOnline);
            this.Controls.Add(this.btnCloseFoup);
            this.Controls.Add(this.btnLoad2);
            this.Controls.Add(this.btnProcEnd);
            this.Controls.Add(this.btnLoad1);
            this.Controls.Add(this.btnLoadEnd);
            this.Controls.Add(this.btnVerifyId);
            this.Controls.Add(this.btnOpenFoup);
            this.Controls.Add(this.btnSlotMap);
            this.Controls.Add(this.btnProcStart);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.txtAlarm);
            this.Controls.Add(this.label23);
            this.Controls.Add(this.txtControl);
            this.Controls.Add(this.label22);
            this.Controls.Add(this.txtCjId);
            this.Controls.Add(this.txtAcc);
            this.Controls.Add(this.txtLocation);
            this.Controls.Add(this.txtUsage);
            this.Controls.Add(this.txtPrjId);
            this.Controls.Add(this.txtPPID);
            this.Controls.Add(this.cbCarId);
            this.Controls.Add(this.label19);
            this.Controls.Add(this.label18);
            this.Controls.Add(this.label16);
            this.Controls.Add(this.label15);
            this.Controls.Add(this.label14);
            this.Controls.Add(this.label13);
            this.Controls.Add(this.label20);
            this.Controls.Add(this.label21);
            this.Controls.Add(this.label17);
            this.Controls.Add(this.txtTMsg);
            this.Name = "formMonitor";
            this.groupBox1.ResumeLayout(false);
            this.Load += new System.EventHandler(this.formEqSim_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formEqSim_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.Button btnReset;
        internal System.Windows.Forms.Label label12;
        internal System.Windows.Forms.TextBox txtCTime;
        internal System.Windows.Forms.Label Label9;
        internal System.Windows.Forms.TextBox txtCount;
        internal System.Windows.Forms.Label Label4;
        internal System.Windows.Forms.TextBox txtNote;
        internal System.Windows.Forms.Button btnTMsg;
        internal System.Windows.Forms.Button btnAuto;
        internal System.Windows.Forms.Button btnRemote;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.Label labFw21;
        internal System.Windows.Forms.Label labFw11;
        internal System.Windows.Forms.Label labFw22;
        internal System.Windows.Forms.Label labFw12;
        internal System.Windows.Forms.Label txtPt2;
        internal System.Windows.Forms.Label txtPt1;
        internal System.Windows.Forms.Label txtDock2;
        internal System.Windows.Forms.Label txtDock1;
        internal System.Windows.Forms.Label txtWork;
        internal System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnManual;
        internal System.Windows.Forms.Button btnLocal;
        internal System.Windows.Forms.Button btnOffline;
        internal System.Windows.Forms.Button btnUnload;
        internal System.Windows.Forms.Button btnOnline;
        internal System.Windows.Forms.Button btnCloseFoup;
        internal System.Windows.Forms.Button btnLoad2;
        internal System.Windows.Forms.Button btnProcEnd;
        internal System.Windows.Forms.Button btnLoad1;
        internal System.Windows.Forms.Button btnLoadEnd;
        internal System.Windows.Forms.Button btnVerifyId;
        internal System.Windows.Forms.Button btnOpenFoup;
        internal System.Windows.Forms.Button btnSlotMap;
        internal System.Windows.Forms.Button btnProcStart;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.TextBox txtAlarm;
        internal System.Windows.Forms.Label label23;
        internal System.Windows.Forms.TextBox txtControl;
        internal System.Windows.Forms.Label label22;
        internal System.Windows.Forms.TextBox txtCjId;
        internal System.Windows.Forms.TextBox txtAcc;
        internal System.Windows.Forms.TextBox txtLocation;
        internal System.Windows.Forms.TextBox txtUsage;
        internal System.Windows.Forms.TextBox txtPrjId;
        internal System.Windows.Forms.TextBox txtPPID;
        internal System.Windows.Forms.ComboBox cbCarId;
        internal System.Windows.Forms.Label label19;
        internal System.Windows.Forms.Label label18;
        internal System.Windows.Forms.Label label16;
        internal System.Windows.Forms.Label label15;
        internal System.Windows.Forms.Label label14;
        internal System.Windows.Forms.Label label13;
        internal System.Windows.Forms.Label label20;
        internal System.Windows.Forms.Label label21;
        internal System.Windows.Forms.Label label17;
        internal System.Windows.Forms.TextBox txtTMsg;
    }
}
