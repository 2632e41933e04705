/*
 * Runs the external DshCompile.exe on a chosen text file and shows its progress in the Memo log.
 * btnGo_Click saves the file name for next time, writes this form's window handle to pass_file,
 * and starts the compiler hidden. It then polls once a second with timer1 until the end-flag file
 * appears or 100 ticks pass. Each WM_LOG message that reaches WndProc appends the first line of
 * the file AAZZ to the log.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace DshTool {

public class formCompile:Form	{

	/// <summary>
	/// Window message number that WndProc answers by reading one line from AAZZ into the log.
	/// </summary>
	public const int WM_LOG = 5000;

	private System.ComponentModel.IContainer components;
	private Button btnFile;
	private Label label1;
	private TextBox edtFile;
	private Button btnGo;
	private Timer timer1;
	private Button btnClear;
	private TextBox Memo;
	private Button btnEditor;

	public formMain fm;
		public string COMOPILER;
		public string LOGFILE;
		public string LOGFLAG;
		public IntPtr error;
		public string base_dir;
		private int timer_count;
		public string pass_file = "pass_file";
		private string eqinfo_txt = "";
		private string FILE_NAME_EQINFO = "eqinfo_name.his";

		public formCompile()
		{
			// ----- Windows フォーム ﾃﾞｻﾞｲﾝﾅ ｻﾎﾟｰﾄ用のｺｰﾄﾞを記入 ----------------

			//この呼び出しは、Windows フォーム ﾃﾞｻﾞｲﾅで、必要とします。
			InitializeComponent();

			// ---------------------------------------------------------------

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
			components = new System.ComponentModel.Container();
			btnFile = new Button();
			label1 = new Label();
			edtFile = new TextBox();
			btnGo = new Button();
			timer1 = new Timer(components);
			btnClear = new Button();
			Memo = new TextBox();
			btnEditor = new Button();
			this.SuspendLayout();
			//
			// btnFile
			//
			btnFile.BackColor = System.Drawing.Color.White;
			btnFile.Location = new System.Drawing.Point(453, 5);
			btnFile.Name = "btnFile";
			btnFile.Size = new System.Drawing.Size(44, 23);
			btnFile.TabIndex = 39;
			btnFile.Text = "参照";
			btnFile.UseVisualStyleBackColor = false;
			btnFile.Click += new EventHandler(btnFile_Click);
			//
			// label1
			//
			label1.AutoSize = true;
			label1.Location = new System.Drawing.Point(12, 9);
			label1.Name = "label1";
			label1.Size = new System.Drawing.Size(117, 12);
			label1.TabIndex = 41;
			label1.Text = "通信環境定義ﾌｧｲﾙ名";
			//
			// edtFile
			//
			edtFile.BackColor = System.Drawing.Color.White;
			edtFile.Location = new System.Drawing.Point(135, 7);
			edtFile.Name = "edtFile";
			edtFile.Size = new System.Drawing.Size(312, 19);
			edtFile.TabIndex = 40;
			//
			// btnGo
			//
			btnGo.BackColor = System.Drawing.Color.FromArgb(192, 255, 192);
			btnGo.Location = new System.Drawing.Point(352, 32);
			btnGo.Name = "btnGo";
			btnGo.Size = new System.Drawing.Size(95, 36);
			btnGo.TabIndex = 42;
			btnGo.Text = "ｺﾝﾊﾟｲﾙ実行";
			btnGo.UseVisualStyleBackColor = false;
			btnGo.Click += new EventHandler(btnGo_Click);
			//
			// timer1
			//
			timer1.Tick += new EventHandler(timer1_Tick);
			//
			// btnClear
			//
			btnClear.BackColor = System.Drawing.SystemColors.Control;
			btnClear.Location = new System.Drawing.Point(12, 45);
			btnClear.Name = "btnClear";
			btnClear.Size = new System.Drawing.Size(85, 23);
			btnClear.TabIndex = 52;
			btnClear.Text = "ﾛｸﾞ表示ｸﾘｱ";
			btnClear.UseVisualStyleBackColor = false;
			btnClear.Click += new EventHandler(btnClear_Click);
			//
			// Memo
			//
			Memo.BackColor = System.Drawing.Color.FromArgb(255, 255, 230);
			Memo.Font = new System.Drawing.Font("ＭＳ 明朝", 9f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, (byte)128);
			Memo.Location = new System.Drawing.Point(2, 74);
			Memo.Multiline = true;
			Memo.Name = "Memo";
			Memo.ScrollBars = ScrollBars.Both;
			Memo.Size = new System.Drawing.Size(749, 278);
			Memo.TabIndex = 51;
			//
			// btnEditor
			//
			btnEditor.BackColor = System.Drawing.Color.FromArgb(192, 255, 255);
			btnEditor.Location = new System.Drawing.Point(538, 5);
			btnEditor.Name = "btnEditor";
			btnEditor.Size = new System.Drawing.Size(95, 23);
			btnEditor.TabIndex = 53;
			btnEditor.Text = "ｴﾃﾞｨﾀｰで確認";
			btnEditor.UseVisualStyleBackColor = false;
			btnEditor.Click += new EventHandler(btnEditor_Click);
			//
			// formCompile
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 12f);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(752, 355);
			this.Controls.Add(btnEditor);
			this.Controls.Add(btnClear);
			this.Controls.Add(Memo);
			this.Controls.Add(btnGo);
			this.Controls.Add(btnFile);
			this.Controls.Add(label1);
			this.Controls.Add(edtFile);
			this.Name = "formCompile";
			this.Text = "装置変数定義ﾌｧｲﾙのｺﾝﾊﾟｲﾙ";
			this.Load += new EventHandler(formCompile_Load);
			this.FormClosing += new FormClosingEventHandler(formCompile_FormClosing);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		private void formCompile_Load(object sender, EventArgs e)
		{
			this.Top = 0;
			// Places this form directly to the right of the main form, so fm must already be set
			// before the form loads.
			this.Left = fm.Left + fm.Width;
			fm.set_icon(this);
			edtFile.Text = "";
			restore_eqinfo_name();
			// The log, end-flag and compiler paths are fixed from the working directory at load
			// time.
			base_dir = Environment.CurrentDirectory;
			LOGFILE = base_dir + "\\dsh_conf.log";
			LOGFLAG = base_dir + "\\dsh_conf.end";
			COMOPILER = base_dir + "\\DshCompile.exe";
			// The editor button stays usable only when the main form has an editor path.
			if (formMain.editor_exe == "")
			{
				btnEditor.Enabled = false;
			}
		}

		private void formCompile_FormClosing(object sender, FormClosingEventArgs e)
		{
		}

		private void btnFile_Click(object sender, EventArgs e)
		{
			string file = class_dialog.open_dlg("", eqinfo_txt, "変数定義ﾌｧｲﾙ(*.txt)", "変数定義ﾌｧｲﾙ(*.txt)|*.txt|All files(*.*)|*.*");
			if (file != "")
			{
				edtFile.Text = eqinfo_txt = file;
			}
		}

		private void btnGo_Click(object sender, EventArgs e)
		{
			string fname = edtFile.Text.Trim();
			if (fname == "")
			{
				MessageBox.Show("ﾌｧｲﾙ名を指定してください。");
				return;
			}
			if (!File.Exists(fname))
			{
				MessageBox.Show(fname + " ﾌｧｲﾙが見つかりません");
				return;
			}
			// The name is saved and the handle file is written before the compiler process is
			// started.
			save_eqinfo_name();
			write_form_handle(this.Handle);
			int ret = compile_file(fname);
			if (ret == 0)
			{
				timer_count = 0;
				// Ticks of 1000 ms, together with the 100-tick limit in timer1_Tick, give about
				// 100 seconds before a timeout is logged.
				timer1.Interval = 1000;
				timer1.Enabled = true;
				return;
			}
			MessageBox.Show("Compile ei = " + ret.ToString());
			Console.Beep();
		}

		private int compile_file(string fname)
		{
			if (File.Exists("AAZZ"))
			{
				File.Delete("AAZZ");
			}
			ProcessStartInfo psi = new ProcessStartInfo();
			psi.FileName = COMOPILER;
			// Each path is quoted so spaces survive; for example, C:\my defs.txt is passed as
			// "C:\my defs.txt", followed by the quoted log and end-flag paths.
			psi.Arguments = "\"" + fname + "\" \"" + LOGFILE + "\" \"" + LOGFLAG + "\"";
			psi.WindowStyle = ProcessWindowStyle.Hidden;
			Process proc = Process.Start(psi);
			if (proc == null)
			{
				return -1;
			}
			// Returns as soon as the process has started, because completion is detected only by
			// timer1_Tick.
			return 0;
		}

		private void write_form_handle(IntPtr h)
		{
			StreamWriter sw = new StreamWriter(pass_file);
			sw.WriteLine(h.ToString());
			sw.Close();
		}

		/// <summary>
		/// Returns -1 when the history file is missing or empty, and 0 after its first line has
		/// been put into edtFile.
		/// </summary>
		private int restore_eqinfo_name()
		{
			int ret = 0;
			if (!File.Exists(FILE_NAME_EQINFO))
			{
				return -1;
			}
			StreamReader sr = new StreamReader(FILE_NAME_EQINFO);
			string line;
			if ((line = sr.ReadLine()) != null)
			{
				edtFile.Text = line;
			}
			else
			{
				ret = -1;
			}
			sr.Close();
			return ret;
		}

		private void save_eqinfo_name()
		{
			StreamWriter sw = new StreamWriter(FILE_NAME_EQINFO);
			sw.WriteLine(edtFile.Text);
			sw.Close();
		}

		private void out_log(string str)
		{
			// Moves the caret to the end after appending, so the newest line stays in view.
			Memo.Text = Memo.Text + str + "\r\n";
			Memo.SelectionStart = Memo.TextLength;
			Memo.ScrollToCaret();
		}

		[System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
		protected override void WndProc(ref Message m)
		{
			int msg = m.Msg;


			switch (msg)
			{
			case	WM_LOG:

				StreamReader sr = new StreamReader("AAZZ");
				string line = sr.ReadLine();
				sr.Close();
				out_log(line);
				break;

			}

			// Every message, WM_LOG included, still goes on to the base handler.
			base.WndProc(ref m);
		}

		private void timer1_Tick(object sender, EventArgs e)
		{
			if (File.Exists(LOGFLAG))
			{
				out_log("==== Compile end ===");
				timer1.Enabled = false;
				StreamReader sr = new StreamReader(LOGFLAG);
				string line = sr.ReadLine();
				sr.Close();
				// The first line of the end-flag file is read as the result; a missing line gives
				// 0, and non-numeric text throws.
				int result = Convert.ToInt32(line);
				out_log("    result = " + result.ToString());
				return;
			}
			timer_count++;
			if (timer_count >= 100)
			{
				timer1.Enabled = false;
				out_log("  !! -- Compile time out");
			}
		}

		private void btnEditor_Click(object sender, EventArgs e)
		{
			if (edtFile.Text.Trim() == "")
			{
				MessageBox.Show("ﾌｧｲﾙ名が設定されていません。");
				return;
			}
			Process.Start(formMain.editor_exe, "\"" + edtFile.Text.Trim() + "\"");
		}

		private void btnClear_Click(object sender, EventArgs e)
		{
			Memo.Text = "";
		}

}
}
