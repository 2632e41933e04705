using System;
using System.Drawing;
using System.Windows.Forms;

namespace PrinoRix
{
    partial class formSV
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
            this.btnGetAll = new Button();
            this.btnQuit = new Button();
            this.btnGetUnits = new Button();
            this.btnGetArraySize = new Button();
            this.btnGetMax = new Button();
            this.btnGetFormat = new Button();
            this.btnGetMin = new Button();
            this.btnGetName = new Button();
            this.btnGetNominal = new Button();
            this.btnGetVal = new Button();
            this.btnSetVal = new Button();
            this.btnGetList = new Button();
            this.txtVal = new TextBox();
            this.label2 = new Label();
            this.cbId = new ComboBox();
            this.label1 = new Label();
            this.btnShowDgv = new Button();
            this.SuspendLayout();
            this.btnGetAll.Location = new Point(128, 71);
            this.btnGetAll.Name = "btnGetAll";
            this.btnGetAll.Size = new Size(104, 24);
            this.btnGetAll.TabIndex = 67;
            this.btnGetAll.Text = "ID全情報取得";
            this.btnGetAll.Click += new EventHandler(this.btnGetAll_Click);
            this.btnQuit.Location = new Point(179, 303);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new Size(53, 23);
            this.btnQuit.TabIndex = 66;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new EventHandler(this.btnQuit_Click);
            this.btnGetUnits.Location = new Point(128, 239);
            this.btnGetUnits.Name = "btnGetUnits";
            this.btnGetUnits.Size = new Size(104, 23);
            this.btnGetUnits.TabIndex = 65;
            this.btnGetUnits.Text = "物理単位名取得";
            this.btnGetUnits.Click += new EventHandler(this.btnGetUnits_Click);
            this.btnGetArraySize.Location = new Point(128, 207);
            this.btnGetArraySize.Name = "btnGetArraySize";
            this.btnGetArraySize.Size = new Size(104, 23);
            this.btnGetArraySize.TabIndex = 63;
            this.btnGetArraySize.Text = "配列ｻｲｽﾞ取得";
            this.btnGetArraySize.Click += new EventHandler(this.btnGetArraySize_Click);
            this.btnGetMax.Location = new Point(8, 207);
            this.btnGetMax.Name = "btnGetMax";
            this.btnGetMax.Size = new Size(104, 23);
            this.btnGetMax.TabIndex = 62;
            this.btnGetMax.Text = "最大値取得";
            this.btnGetMax.Click += new EventHandler(this.btnGetMax_Click);
            this.btnGetFormat.Location = new Point(128, 175);
            this.btnGetFormat.Name = "btnGetFormat";
            this.btnGetFormat.Size = new Size(104, 23);
            this.btnGetFormat.TabIndex = 61;
            this.btnGetFormat.Text = "ﾃﾞｰﾀﾌｫｰﾏｯﾄ取得";
            this.btnGetFormat.Click += new EventHandler(this.btnGetFormat_Click);
            this.btnGetMin.Location = new Point(8, 175);
            this.btnGetMin.Name = "btnGetMin";
            this.btnGetMin.Size = new Size(104, 23);
            this.btnGetMin.TabIndex = 60;
            this.btnGetMin.Text = "最小値取得";
            this.btnGetMin.Click += new EventHandler(this.btnGetMin_Click);
            this.btnGetName.Location = new Point(128, 143);
            this.btnGetName.Name = "btnGetName";
            this.btnGetName.Size = new Size(104, 23);
            this.btnGetName.TabIndex = 59;
            this.btnGetName.Text = "変数名取得";
            this.btnGetName.Click += new EventHandler(this.btnGetName_Click);
            this.btnGetNominal.Location = new Point(8, 143);
            this.btnGetNominal.Name = "btnGetNominal";
            this.btnGetNominal.Size = new Size(104, 23);
            this.btnGetNominal.TabIndex = 58;
            this.btnGetNominal.Text = "ﾃﾞﾌｫﾙﾄ値取得";
            this.btnGetNominal.Click += new EventHandler(this.btnGetNominal_Click);
            this.btnGetVal.Location = new Point(128, 111);
            this.btnGetVal.Name = "btnGetVal";
            this.btnGetVal.Size = new Size(104, 23);
            this.btnGetVal.TabIndex = 57;
            this.btnGetVal.Text = "変数値取得";
            this.btnGetVal.Click += new EventHandler(this.btnGetVal_Click);
            this.btnSetVal.Location = new Point(8, 111);
            this.btnSetVal.Name = "btnSetVal";
            this.btnSetVal.Size = new Size(104, 23);
            this.btnSetVal.TabIndex = 56;
            this.btnSetVal.Text = "変数値設定";
            this.btnSetVal.Click += new EventHandler(this.btnSetVal_Click);
            this.btnGetList.Location = new Point(8, 71);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new Size(104, 23);
            this.btnGetList.TabIndex = 55;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new EventHandler(this.btnGetList_Click);
            this.txtVal.Location = new Point(64, 39);
            this.txtVal.Name = "txtVal";
            this.txtVal.Size = new Size(168, 19);
            this.txtVal.TabIndex = 54;
            this.label2.Location = new Point(8, 39);
            this.label2.Name = "label2";
            this.label2.Size = new Size(48, 16);
            this.label2.TabIndex = 53;
            this.label2.Text = "値入力";
            this.cbId.Location = new Point(64, 7);
            this.cbId.Name = "cbId";
            this.cbId.Size = new Size(168, 20);
            this.cbId.TabIndex = 52;
            this.cbId.Text = "comboBox1";
            this.cbId.SelectedIndexChanged += new EventHandler(this.cbId_SelectedIndexChanged);
            this.label1.Location = new Point(8, 7);
            this.label1.Name = "label1";
            this.label1.Size = new Size(56, 16);
            this.label1.TabIndex = 51;
            this.label1.Text = "SVID選択";
            this.btnShowDgv.BackColor = Color.FromArgb(192, 255, 192);
            this.btnShowDgv.Location = new Point(8, 271);
            this.btnShowDgv.Name = "btnShowDgv";
            this.btnShowDgv.Size = new Size(104, 23);
            this.btnShowDgv.TabIndex = 104;
            this.btnShowDgv.Text = "情報一覧表";
            this.btnShowDgv.UseVisualStyleBackColor = false;
            this.btnShowDgv.Click += new EventHandler(this.btnShowDgv_Click);
            this.AutoScaleDimensions = new SizeF(6F, 12F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(240, 331);
            this.Controls.Add(this.btnShowDgv);
            this.Controls.Add(this.btnGetAll);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnGetUnits);
            this.Controls.Add(this.btnGetArraySize);
            this.Controls.Add(this.btnGetMax);
            this.Controls.Add(this.btnGetFormat);
            this.Controls.Add(this.btnGetMin);
            this.Controls.Add(this.btnGetName);
            this.Controls.Add(this.btnGetNominal);
            this.Controls.Add(this.btnGetVal);
            this.Controls.Add(this.btnSetVal);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.txtVal);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.label1);
            this.Name = "formSV";
            this.Text = "formSV";
            this.Load += new EventHandler(this.formSV_Load);
            this.FormClosing += new FormClosingEventHandler(this.formSV_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal Button btnGetAll;
        internal Button btnQuit;
        internal Button btnGetUnits;
        internal Button btnGetArraySize;
        internal Button btnGetMax;
        internal Button btnGetFormat;
        internal Button btnGetMin;
        internal Button btnGetName;
        internal Button btnGetNominal;
        internal Button btnGetVal;
        internal Button btnSetVal;
        internal Button btnGetList;
        internal TextBox txtVal;
        internal Label label2;
        internal ComboBox cbId;
        internal Label label1;
        internal Button btnShowDgv;
    }
}
