/*
 * Modal dialog for choosing the text editor program. It shows editor_file, lets the user browse
 * for an .exe, and on OK passes the trimmed text box value to fm.set_editor_exe before closing. fm
 * must be set before the dialog is shown, since Load uses it.
 */
using System;
using System.Windows.Forms;

namespace DshTool {

public class formSelEditor:Form	{

	public formMain fm;
		private System.ComponentModel.IContainer components;
		private Button btnFile;
		private Label label1;
		private TextBox edtFile;
		private Button btnOK;
		public string editor_file = "";

		public formSelEditor()
		{
			// ----- Windows フォーム ﾃﾞｻﾞｲﾝﾅ ｻﾎﾟｰﾄ用のｺｰﾄﾞを記入 ----------------

			//この呼び出しは、Windows フォーム ﾃﾞｻﾞｲﾅで、必要とします。
			InitializeComponent();

			// ---------------------------------------------------------------

		}

		private void formSelEditor_Load(object sender, EventArgs e)
		{
			this.Top = 100;
			this.Left = 100;
			edtFile.Text = editor_file;
			fm.set_icon(this);
		}

		private void formSelEditor_FormClosing(object sender, FormClosingEventArgs e)
		{
		}

		private void btnFile_Click(object sender, EventArgs e)
		{
			string file = class_dialog.open_dlg("Text Editor Program", editor_file, "ｴﾃﾞｨﾀｰﾌﾟﾛｸﾞﾗﾑ(*.exe)", "ｴﾃﾞｨﾀｰﾌﾟﾛｸﾞﾗﾑﾌｧｲﾙ(*.exe)|*.exe|All files(*.*)|*.*");
			if (file != "")
			{
				// An empty dialog result leaves both the field and the text box unchanged.
				editor_file = edtFile.Text = file;
			}
		}

		private void btnOK_Click(object sender, EventArgs e)
		{
			// Only this button reports back; closing the window any other way leaves editor_exe as
			// it was.
			fm.set_editor_exe(edtFile.Text.Trim());
			Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			btnFile = new Button();
			label1 = new Label();
			edtFile = new TextBox();
			btnOK = new Button();
			this.SuspendLayout();
			//
			// btnFile
			//
			btnFile.BackColor = System.Drawing.Color.White;
			btnFile.Location = new System.Drawing.Point(477, 12);
			btnFile.Name = "btnFile";
			btnFile.Size = new System.Drawing.Size(44, 23);
			btnFile.TabIndex = 42;
			btnFile.Text = "参照";
			btnFile.UseVisualStyleBackColor = false;
			btnFile.Click += new EventHandler(btnFile_Click);
			//
			// label1
			//
			label1.AutoSize = true;
			label1.Location = new System.Drawing.Point(1, 16);
			label1.Name = "label1";
			label1.Size = new System.Drawing.Size(155, 12);
			label1.TabIndex = 44;
			label1.Text = "ﾃｷｽﾄｴﾃﾞｨﾀｰﾌﾟﾛｸﾞﾗﾑ ﾌｧｲﾙ名";
			//
			// edtFile
			//
			edtFile.BackColor = System.Drawing.Color.White;
			edtFile.Location = new System.Drawing.Point(159, 14);
			edtFile.Name = "edtFile";
			edtFile.Size = new System.Drawing.Size(312, 19);
			edtFile.TabIndex = 43;
			//
			// btnOK
			//
			btnOK.BackColor = System.Drawing.Color.White;
			btnOK.Location = new System.Drawing.Point(265, 39);
			btnOK.Name = "btnOK";
			btnOK.Size = new System.Drawing.Size(72, 23);
			btnOK.TabIndex = 45;
			btnOK.Text = "確\u3000定";
			btnOK.UseVisualStyleBackColor = false;
			btnOK.Click += new EventHandler(btnOK_Click);
			//
			// formSelEditor
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 12f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(524, 69);
			this.Controls.Add(btnOK);
			this.Controls.Add(btnFile);
			this.Controls.Add(label1);
			this.Controls.Add(edtFile);
			this.FormBorderStyle = FormBorderStyle.FixedSingle;
			this.MaximizeBox = false;
			this.Name = "formSelEditor";
			this.Text = "テキストエディターの選択";
			this.Load += new EventHandler(formSelEditor_Load);
			this.FormClosing += new FormClosingEventHandler(formSelEditor_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

}
}
