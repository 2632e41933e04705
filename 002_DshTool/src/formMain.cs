/*
 * Navigator window: three buttons start separate tool programs, one opens formCompile and one
 * opens formSelEditor. The editor path is kept in the static editor_exe, which formCompile also
 * reads. Load sets it to notepad.exe in the system directory, and read_editor_name then replaces
 * it with the first line of dsh_editor.txt when that line names an existing file. formSelEditor
 * reports its choice through set_editor_exe, and write_editor_name saves the choice back to the
 * file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace DshTool {

public class formMain:Form	{

	private const string DSH_GEMSET = "DshGemSet.exe";
		private const string DSH_COMPILE = "DshCompile.exe";
		private const string DSH_SET_COMMDEF = "DshSetCommDef.exe";
		private const string DSH_SEE_BACKUP = "DshSeeBackup.exe";

		private System.ComponentModel.IContainer components;
		private Button btnEqInfo;
		private TextBox Memo;
		private Button btnCompile;
		private Button btnDSHDR2;
		private Button btnBackup;
		private Button btnEditor;

		public string base_dir = "";
		private static string DSH_EDITOR = "dsh_editor.txt";
		public static string editor_exe = "";

		public formMain()
		{
			// ----- Windows フォーム ﾃﾞｻﾞｲﾝﾅ ｻﾎﾟｰﾄ用のｺｰﾄﾞを記入 ----------------

			//この呼び出しは、Windows フォーム ﾃﾞｻﾞｲﾅで、必要とします。
			InitializeComponent();

			// ---------------------------------------------------------------

		}

		private void formMain_Load(object sender, EventArgs e)
		{
			this.Top = 0;
			this.Left = 0;
			base_dir = Environment.CurrentDirectory;
			// Makes the editor settings path absolute under the working directory.
			DSH_EDITOR = base_dir + "\\" + DSH_EDITOR;
			string sysdir = Environment.SystemDirectory;
			editor_exe = sysdir + "\\notepad.exe";
			read_editor_name();
		}

		private void formMain_FormClosing(object sender, FormClosingEventArgs e)
		{
		}

		public void set_icon(Form f)
		{
			f.Icon = Icon;
		}

		public string read_editor_name()
		{
			string fname = DSH_EDITOR;
			string editor = "";
			if (!File.Exists(fname))
			{
				// With no settings file, the current editor_exe, normally the notepad default, is
				// kept.
				return editor_exe;
			}
			StreamReader sr = new StreamReader(fname);
			string line = sr.ReadLine();
			editor = line;
			// A null line, or a path that does not exist, leaves editor_exe unchanged.
			if (line != null && File.Exists(editor))
			{
				editor_exe = editor;
			}
			sr.Close();
			return editor_exe;
		}

		public void write_editor_name()
		{
			StreamWriter sw = new StreamWriter(DSH_EDITOR);
			sw.WriteLine(editor_exe);
			sw.Close();
		}

		private void btnEqInfo_Click(object sender, EventArgs e)
		{
			Process.Start(DSH_GEMSET, "");
		}

		private void btnCompile_Click(object sender, EventArgs e)
		{
			formCompile f = new formCompile();
			// fm must be set before Show, because the Load handler of formCompile reads it.
			f.fm = this;
			f.Show();
		}

		private void btnDSHDR2_Click(object sender, EventArgs e)
		{
			Process.Start(DSH_SET_COMMDEF, "");
		}

		private void btnBackup_Click(object sender, EventArgs e)
		{
			Process.Start(DSH_SEE_BACKUP, "");
		}

		private void btnEditor_Click(object sender, EventArgs e)
		{
			formSelEditor f = new formSelEditor();
			f.fm = this;
			f.editor_file = editor_exe;
			f.ShowDialog();
			// Saves editor_exe whenever it is non-empty, whether or not the dialog changed it.
			if (editor_exe != "")
			{
				write_editor_name();
			}
		}

		public void set_editor_exe(string editor_file)
		{
			// An empty choice is ignored, so the previous editor stays in use.
			if (editor_file == "")
			{
				return;
			}
			editor_exe = editor_file;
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formMain));
			btnEqInfo = new Button();
			Memo = new TextBox();
			btnCompile = new Button();
			btnDSHDR2 = new Button();
			btnBackup = new Button();
			btnEditor = new Button();
			this.SuspendLayout();
			//
			// btnEqInfo
			//
			btnEqInfo.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
			btnEqInfo.Location = new System.Drawing.Point(17, 105);
			btnEqInfo.Name = "btnEqInfo";
			btnEqInfo.Size = new System.Drawing.Size(246, 23);
			btnEqInfo.TabIndex = 40;
			btnEqInfo.Text = "装置変数定義ﾌｧｲﾙ参照・編集";
			btnEqInfo.UseVisualStyleBackColor = false;
			btnEqInfo.Click += new EventHandler(btnEqInfo_Click);
			//
			// Memo
			//
			Memo.BackColor = System.Drawing.SystemColors.Control;
			Memo.BorderStyle = BorderStyle.None;
			Memo.CausesValidation = false;
			Memo.Font = new System.Drawing.Font("ＭＳ 明朝", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)128);
			Memo.Location = new System.Drawing.Point(17, 11);
			Memo.Multiline = true;
			Memo.Name = "Memo";
			Memo.ReadOnly = true;
			Memo.Size = new System.Drawing.Size(246, 93);
			Memo.TabIndex = 46;
			Memo.Text = "DSHｴﾝｼﾞﾝ (DSHEng3, DSHEng4, DSHGemLib) \r\nのためのﾂｰﾙ・ﾅﾋﾞｹﾞｰﾀです。\r\n\r\n\u3000・装置変数定義ﾌｧｲﾙ参照・編集\r\n\u3000・装置変数定義ﾌｧｲﾙのｺﾝﾊﾟｲﾙ\r\n\u3000・DSHDR2 HSMS通信定義ﾌｧｲﾙ参照・編集\r\n\u3000・変数情報ﾊﾞｯｸｱｯﾌﾟ・ﾌｧｲﾙの参照";
			//
			// btnCompile
			//
			btnCompile.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
			btnCompile.Location = new System.Drawing.Point(17, 134);
			btnCompile.Name = "btnCompile";
			btnCompile.Size = new System.Drawing.Size(246, 23);
			btnCompile.TabIndex = 47;
			btnCompile.Text = "装置変数定義ﾌｧｲﾙのｺﾝﾊﾟｲﾙ";
			btnCompile.UseVisualStyleBackColor = false;
			btnCompile.Click += new EventHandler(btnCompile_Click);
			//
			// btnDSHDR2
			//
			btnDSHDR2.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
			btnDSHDR2.Location = new System.Drawing.Point(17, 163);
			btnDSHDR2.Name = "btnDSHDR2";
			btnDSHDR2.Size = new System.Drawing.Size(246, 23);
			btnDSHDR2.TabIndex = 48;
			btnDSHDR2.Text = "DSHDR2 HSMS通信定義ﾌｧｲﾙの参照・編集";
			btnDSHDR2.UseVisualStyleBackColor = false;
			btnDSHDR2.Click += new EventHandler(btnDSHDR2_Click);
			//
			// btnBackup
			//
			btnBackup.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
			btnBackup.Location = new System.Drawing.Point(17, 192);
			btnBackup.Name = "btnBackup";
			btnBackup.Size = new System.Drawing.Size(246, 23);
			btnBackup.TabIndex = 49;
			btnBackup.Text = "変数情報ﾊﾞｯｸｱｯﾌﾟ・ﾌｧｲﾙの参照";
			btnBackup.UseVisualStyleBackColor = false;
			btnBackup.Click += new EventHandler(btnBackup_Click);
			//
			// btnEditor
			//
			btnEditor.BackColor = System.Drawing.Color.FromArgb(255, 224, 192);
			btnEditor.Location = new System.Drawing.Point(91, 224);
			btnEditor.Name = "btnEditor";
			btnEditor.Size = new System.Drawing.Size(172, 23);
			btnEditor.TabIndex = 50;
			btnEditor.Text = "使用するﾃｷｽﾄ・ｴﾃﾞｨﾀｰの設定";
			btnEditor.UseVisualStyleBackColor = false;
			btnEditor.Click += new EventHandler(btnEditor_Click);
			//
			// formMain
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 12f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(280, 254);
			this.Controls.Add(btnEditor);
			this.Controls.Add(btnBackup);
			this.Controls.Add(btnDSHDR2);
			this.Controls.Add(btnCompile);
			this.Controls.Add(Memo);
			this.Controls.Add(btnEqInfo);
			this.FormBorderStyle = FormBorderStyle.FixedSingle;
			this.Icon = (System.Drawing.Icon)resources.GetObject("$this.Icon");
			this.MaximizeBox = false;
			this.Name = "formMain";
			this.Text = "DSHエンジン・ツール・ナビゲータ";
			this.Load += new EventHandler(formMain_Load);
			this.FormClosing += new FormClosingEventHandler(formMain_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

}
}
