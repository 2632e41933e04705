namespace PrinoRix
{
    partial class formDebug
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
            this.components = new System.ComponentModel.Container();
            this.btnClearAllCount = new System.Windows.Forms.Button();
            this.btnNEQ = new System.Windows.Forms.Button();
            this.btnResetFile = new System.Windows.Forms.Button();
            this.txtLog = new System.Windows.Forms.TextBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnUse = new System.Windows.Forms.Button();
            this.btnAllCount = new System.Windows.Forms.Button();
            this.btnCount = new System.Windows.Forms.Button();
            this.btnEnableAll = new System.Windows.Forms.Button();
            this.btnDisableAll = new System.Windows.Forms.Button();
            this.btnSet = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.cbEnable = new System.Windows.Forms.ComboBox();
            this.cbDbgX = new System.Windows.Forms.ComboBox();
            this.btnErase = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.ckClassLogN = new System.Windows.Forms.CheckBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.ckGemLibSendQ = new System.Windows.Forms.CheckBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.ckCommonLogMode = new System.Windows.Forms.CheckBox();
            this.ckClassLog = new System.Windows.Forms.CheckBox();
            this.ckEngineMemLeakCheck = new System.Windows.Forms.CheckBox();
            this.ckClassLogD = new System.Windows.Forms.CheckBox();
            this.ckDshdr2Socket = new System.Windows.Forms.CheckBox();
            this.ckGemLibRecvQ = new System.Windows.Forms.CheckBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox1.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnClearAllCount
            // 
            this.btnClearAllCount.Location = new System.Drawing.Point(118, 65);
            this.btnClearAllCount.Name = "btnClearAllCount";
            this.btnClearAllCount.Size = new System.Drawing.Size(101, 23);
            this.btnClearAllCount.TabIndex = 11;
            this.btnClearAllCount.Text = "全ｸﾗｽｶｳﾝﾄｸﾘｱ";
            this.toolTip1.SetToolTip(this.btnClearAllCount, "全ｸﾗｽのﾄﾚｽｶｳﾝﾄを 0 にします。");
            this.btnClearAllCount.UseVisualStyleBackColor = true;
            this.btnClearAllCount.Click += new System.EventHandler(this.btnClearAllCount_Click);
            // 
            // btnNEQ
            // 
            this.btnNEQ.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnNEQ.Location = new System.Drawing.Point(31, 195);
            this.btnNEQ.Name = "btnNEQ";
            this.btnNEQ.Size = new System.Drawing.Size(172, 23);
            this.btnNEQ.TabIndex = 10;
            this.btnNEQ.Text = "new/disｶｳﾝﾄ不一致表示";
            this.toolTip1.SetToolTip(this.btnNEQ, "ConstructとDisposeのカウントが一致しないクラスの情報を表示します。");
            this.btnNEQ.UseVisualStyleBackColor = true;
            this.btnNEQ.Click += new System.EventHandler(this.btnNEQ_Click);
            // 
            // btnResetFile
            // 
            this.btnResetFile.Location = new System.Drawing.Point(190, 237);
            this.btnResetFile.Name = "btnResetFile";
            this.btnResetFile.Size = new System.Drawing.Size(83, 23);
            this.btnResetFile.TabIndex = 14;
            this.btnResetFile.Text = "ﾌｧｲﾙ・ﾘｾｯﾄ";
            this.toolTip1.SetToolTip(this.btnResetFile, "Logﾌｧｲﾙ debug.logを空にします。");
            this.btnResetFile.UseVisualStyleBackColor = true;
            this.btnResetFile.Click += new System.EventHandler(this.btnResetFile_Click);
            // 
            // txtLog
            // 
            this.txtLog.Font = new System.Drawing.Font("ＭＳ 明朝", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.txtLog.Location = new System.Drawing.Point(0, 266);
            this.txtLog.Multiline = true;
            this.txtLog.Name = "txtLog";
            this.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtLog.Size = new System.Drawing.Size(423, 400);
            this.txtLog.TabIndex = 12;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.btnClearAllCount);
            this.groupBox1.Controls.Add(this.btnNEQ);
            this.groupBox1.Controls.Add(this.btnUse);
            this.groupBox1.Controls.Add(this.btnAllCount);
            this.groupBox1.Controls.Add(this.btnCount);
            this.groupBox1.Controls.Add(this.btnEnableAll);
            this.groupBox1.Controls.Add(this.btnDisableAll);
            this.groupBox1.Controls.Add(this.btnSet);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.cbEnable);
            this.groupBox1.Controls.Add(this.cbDbgX);
            this.groupBox1.Location = new System.Drawing.Point(0, 2);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(225, 229);
            this.groupBox1.TabIndex = 11;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "生成/消滅ﾄﾚｰｽOn/Off設定、ｶｳﾝﾄ表示";
            // 
            // btnUse
            // 
            this.btnUse.Font = new System.Drawing.Font("MS UI Gothic", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.btnUse.Location = new System.Drawing.Point(31, 162);
            this.btnUse.Name = "btnUse";
            this.btnUse.Size = new System.Drawing.Size(172, 23);
            this.btnUse.TabIndex = 9;
            this.btnUse.Text = "ｸﾗｽ使用実績ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnUse, "使用（Construct）されたｸﾗｽの実績ｶｳﾝﾄ数を表示します。");
            this.btnUse.UseVisualStyleBackColor = true;
            this.btnUse.Click += new System.EventHandler(this.btnUse_Click);
            // 
            // btnAllCount
            // 
            this.btnAllCount.Location = new System.Drawing.Point(118, 129);
            this.btnAllCount.Name = "btnAllCount";
            this.btnAllCount.Size = new System.Drawing.Size(101, 22);
            this.btnAllCount.TabIndex = 8;
            this.btnAllCount.Text = "全ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnAllCount, "全ｸﾗｽのﾄﾚｰｽｶｳﾝﾄを表示します。");
            this.btnAllCount.UseVisualStyleBackColor = true;
            this.btnAllCount.Click += new System.EventHandler(this.btnAllCount_Click);
            // 
            // btnCount
            // 
            this.btnCount.Location = new System.Drawing.Point(6, 128);
            this.btnCount.Name = "btnCount";
            this.btnCount.Size = new System.Drawing.Size(101, 23);
            this.btnCount.TabIndex = 7;
            this.btnCount.Text = "個別ｶｳﾝﾄ表示";
            this.toolTip1.SetToolTip(this.btnCount, "ｸﾗｽ名選択 で選択されたｸﾗｽのﾄﾚｰｽｶｳﾝﾄを表示します。");
            this.btnCount.UseVisualStyleBackColor = true;
            this.btnCount.Click += new System.EventHandler(this.btnCount_Click);
            // 
            // btnEnableAll
            // 
            this.btnEnableAll.Location = new System.Drawing.Point(6, 97);
            this.btnEnableAll.Name = "btnEnableAll";
            this.btnEnableAll.Size = new System.Drawing.Size(101, 23);
            this.btnEnableAll.TabIndex = 6;
            this.btnEnableAll.Text = "全ﾄﾚｰｽ表示On";
            this.toolTip1.SetToolTip(this.btnEnableAll, "全ｸﾗｽのﾄﾚｰｽを有効にします。");
            this.btnEnableAll.UseVisualStyleBackColor = true;
            this.btnEnableAll.Click += new System.EventHandler(this.btnEnableAll_Click);
            // 
            // btnDisableAll
            // 
            this.btnDisableAll.Location = new System.Drawing.Point(118, 97);
            this.btnDisableAll.Name = "btnDisableAll";
            this.btnDisableAll.Size = new System.Drawing.Size(101, 23);
            this.btnDisableAll.TabIndex = 5;
            this.btnDisableAll.Text = "全ﾄﾚｰｽ表示Off";
            this.toolTip1.SetToolTip(this.btnDisableAll, "全ｸﾗｽのﾄﾚｰｽを無効にします。");
            this.btnDisableAll.UseVisualStyleBackColor = true;
            this.btnDisableAll.Click += new System.EventHandler(this.btnDisableAll_Click);
            // 
            // btnSet
            // 
            this.btnSet.Location = new System.Drawing.Point(6, 65);
            this.btnSet.Name = "btnSet";
            this.btnSet.Size = new System.Drawing.Size(101, 23);
            this.btnSet.TabIndex = 3;
            this.btnSet.Text = "個別ﾄﾚｰｽ設定";
            this.toolTip1.SetToolTip(this.btnSet, "ｸﾗｽ名選択で選択されているｸﾗｽの有効/無効を設定します。");
            this.btnSet.UseVisualStyleBackColor = true;
            this.btnSet.Click += new System.EventHandler(this.btnSet_Click);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(15, 21);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(62, 12);
            this.label1.TabIndex = 2;
            this.label1.Text = "ｸﾗｽ名選択";
            // 
            // cbEnable
            // 
            this.cbEnable.FormattingEnabled = true;
            this.cbEnable.Items.AddRange(new object[] {"Disabled", "Enabled"});
            this.cbEnable.Location = new System.Drawing.Point(152, 36);
            this.cbEnable.Name = "cbEnable";
            this.cbEnable.Size = new System.Drawing.Size(68, 20);
            this.cbEnable.TabIndex = 1;
            // 
            // cbDbgX
            // 
            this.cbDbgX.FormattingEnabled = true;
            this.cbDbgX.Location = new System.Drawing.Point(6, 36);
            this.cbDbgX.Name = "cbDbgX";
            this.cbDbgX.Size = new System.Drawing.Size(140, 20);
            this.cbDbgX.TabIndex = 0;
            // 
            // btnErase
            // 
            this.btnErase.Location = new System.Drawing.Point(6, 237);
            this.btnErase.Name = "btnErase";
            this.btnErase.Size = new System.Drawing.Size(54, 23);
            this.btnErase.TabIndex = 13;
            this.btnErase.Text = "メモ消去";
            this.btnErase.UseVisualStyleBackColor = true;
            this.btnErase.Click += new System.EventHandler(this.btnErase_Click);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(361, 237);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(59, 23);
            this.btnClose.TabIndex = 9;
            this.btnClose.Text = "閉じる";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // ckClassLogN
            // 
            this.ckClassLogN.AutoSize = true;
            this.ckClassLogN.Location = new System.Drawing.Point(6, 21);
            this.ckClassLogN.Name = "ckClassLogN";
            this.ckClassLogN.Size = new System.Drawing.Size(126, 16);
            this.ckClassLogN.TabIndex = 5;
            this.ckClassLogN.Text = "ｸﾗｽ・ﾄﾚｰｽ・ﾛｸﾞ記録";
            this.ckClassLogN.UseVisualStyleBackColor = true;
            this.ckClassLogN.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(6, 200);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(59, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "確定";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Visible = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckGemLibSendQ
            // 
            this.ckGemLibSendQ.AutoSize = true;
            this.ckGemLibSendQ.Location = new System.Drawing.Point(6, 84);
            this.ckGemLibSendQ.Name = "ckGemLibSendQ";
            this.ckGemLibSendQ.Size = new System.Drawing.Size(172, 16);
            this.ckGemLibSendQ.TabIndex = 6;
            this.ckGemLibSendQ.Text = "DshGemLib 送信ｷｭｰﾛｸﾞ記録";
            this.ckGemLibSendQ.UseVisualStyleBackColor = true;
            this.ckGemLibSendQ.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.ckCommonLogMode);
            this.groupBox3.Controls.Add(this.ckClassLog);
            this.groupBox3.Controls.Add(this.ckEngineMemLeakCheck);
            this.groupBox3.Controls.Add(this.btnOK);
            this.groupBox3.Controls.Add(this.ckClassLogD);
            this.groupBox3.Controls.Add(this.ckDshdr2Socket);
            this.groupBox3.Controls.Add(this.ckGemLibRecvQ);
            this.groupBox3.Controls.Add(this.ckGemLibSendQ);
            this.groupBox3.Controls.Add(this.ckClassLogN);
            this.groupBox3.Location = new System.Drawing.Point(228, 2);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(194, 229);
            this.groupBox3.TabIndex = 10;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = " Debug Option Setting";
            this.toolTip1.SetToolTip(this.groupBox3, "ﾁｪｯｸされたものが有効です。");
            // 
            // ckCommonLogMode
            // 
            this.ckCommonLogMode.AutoSize = true;
            this.ckCommonLogMode.Location = new System.Drawing.Point(6, 150);
            this.ckCommonLogMode.Name = "ckCommonLogMode";
            this.ckCommonLogMode.Size = new System.Drawing.Size(166, 16);
            this.ckCommonLogMode.TabIndex = 12;
            this.ckCommonLogMode.Text = "commonログ収集ﾓｰﾄﾞ(Daily)";
            this.ckCommonLogMode.UseVisualStyleBackColor = true;
            // 
            // ckClassLog
            // 
            this.ckClassLog.AutoSize = true;
            this.ckClassLog.Location = new System.Drawing.Point(6, 62);
            this.ckClassLog.Name = "ckClassLog";
            this.ckClassLog.Size = new System.Drawing.Size(148, 16);
            this.ckClassLog.TabIndex = 11;
            this.ckClassLog.Text = "ｸﾗｽﾗｲﾌﾞﾗﾘ処理ログ表示";
            this.ckClassLog.UseVisualStyleBackColor = true;
            this.ckClassLog.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckEngineMemLeakCheck
            // 
            this.ckEngineMemLeakCheck.AutoSize = true;
            this.ckEngineMemLeakCheck.Location = new System.Drawing.Point(6, 172);
            this.ckEngineMemLeakCheck.Name = "ckEngineMemLeakCheck";
            this.ckEngineMemLeakCheck.Size = new System.Drawing.Size(161, 16);
            this.ckEngineMemLeakCheck.TabIndex = 10;
            this.ckEngineMemLeakCheck.Text = "ｴﾝｼﾞﾝ・ﾒﾓﾘ・ﾘｰｸ・ﾁｪｯｸﾓｰﾄﾞ";
            this.ckEngineMemLeakCheck.UseVisualStyleBackColor = true;
            this.ckEngineMemLeakCheck.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckClassLogD
            // 
            this.ckClassLogD.AutoSize = true;
            this.ckClassLogD.Location = new System.Drawing.Point(6, 43);
            this.ckClassLogD.Name = "ckClassLogD";
            this.ckClassLogD.Size = new System.Drawing.Size(126, 16);
            this.ckClassLogD.TabIndex = 9;
            this.ckClassLogD.Text = "ｸﾗｽ・ﾄﾚｰｽ・ﾛｸﾞ表示";
            this.ckClassLogD.UseVisualStyleBackColor = true;
            this.ckClassLogD.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckDshdr2Socket
            // 
            this.ckDshdr2Socket.AutoSize = true;
            this.ckDshdr2Socket.Location = new System.Drawing.Point(6, 128);
            this.ckDshdr2Socket.Name = "ckDshdr2Socket";
            this.ckDshdr2Socket.Size = new System.Drawing.Size(186, 16);
            this.ckDshdr2Socket.TabIndex = 8;
            this.ckDshdr2Socket.Text = "Dshdr2ｿｹｯﾄ送受信ﾃﾞｰﾀﾛｸﾞ記録";
            this.ckDshdr2Socket.UseVisualStyleBackColor = true;
            this.ckDshdr2Socket.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // ckGemLibRecvQ
            // 
            this.ckGemLibRecvQ.AutoSize = true;
            this.ckGemLibRecvQ.Location = new System.Drawing.Point(6, 106);
            this.ckGemLibRecvQ.Name = "ckGemLibRecvQ";
            this.ckGemLibRecvQ.Size = new System.Drawing.Size(172, 16);
            this.ckGemLibRecvQ.TabIndex = 7;
            this.ckGemLibRecvQ.Text = "DshGemLib 受信ｷｭｰﾛｸﾞ記録";
            this.ckGemLibRecvQ.UseVisualStyleBackColor = true;
            this.ckGemLibRecvQ.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // formDebug
            // 
            this.ClientSize = new System.Drawing.Size(423, 669);
            this.Controls.Add(this.btnResetFile);
            this.Controls.Add(this.txtLog);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnErase);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.groupBox3);
            this.Name = "formDebug";
            this.Text = "クラス・トレース情報の参照/設定とオプション設定";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.Load += new System.EventHandler(this.formDebug_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formDebug_FormClosing);
            this.Resize += new System.EventHandler(this.formDebug_Resize);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button btnClearAllCount;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Button btnNEQ;
        private System.Windows.Forms.Button btnResetFile;
        private System.Windows.Forms.TextBox txtLog;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button btnUse;
        private System.Windows.Forms.Button btnAllCount;
        private System.Windows.Forms.Button btnCount;
        private System.Windows.Forms.Button btnEnableAll;
        private System.Windows.Forms.Button btnDisableAll;
        private System.Windows.Forms.Button btnSet;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cbEnable;
        private System.Windows.Forms.ComboBox cbDbgX;
        private System.Windows.Forms.Button btnErase;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.CheckBox ckClassLogN;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.CheckBox ckGemLibSendQ;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.CheckBox ckEngineMemLeakCheck;
        private System.Windows.Forms.CheckBox ckClassLogD;
        private System.Windows.Forms.CheckBox ckDshdr2Socket;
        private System.Windows.Forms.CheckBox ckGemLibRecvQ;
        private System.Windows.Forms.CheckBox ckClassLog;
        private System.Windows.Forms.CheckBox ckCommonLogMode;
    }
}
