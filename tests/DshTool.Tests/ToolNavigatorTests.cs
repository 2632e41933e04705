using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DshTool;
using Xunit;

public class ToolNavigatorTests
{
	static readonly string Dir = AppDomain.CurrentDomain.BaseDirectory;

	/// <summary>Starts the navigator as Program.Main does, in the folder that holds the tools.</summary>
	static formMain StartMain()
	{
		Environment.CurrentDirectory = Dir;
		FormDriver.Set(typeof(formMain), "DSH_EDITOR", "dsh_editor.txt");
		formMain fm = new formMain();
		fm.Show();
		return fm;
	}

	static formCompile OpenCompile(formMain fm)
	{
		FormDriver.Click(fm, "btnCompile");
		return Application.OpenForms.OfType<formCompile>().Last();
	}

	static string[] CommandLines()
	{
		return Directory.GetDirectories("/proc").Select(d => {
			try { return File.ReadAllText(d + "/cmdline").Replace('\0', ' '); } catch { return ""; }
		}).ToArray();
	}

	[Fact]
	public void ToolButtonsStartEachTool()
	{
		formMain fm = StartMain();
		foreach (string b in new[] { "btnEqInfo", "btnDSHDR2", "btnBackup" })
		{
			FormDriver.Click(fm, b);
		}
		foreach (string exe in new[] { "DshGemSet.exe", "DshSetCommDef.exe", "DshSeeBackup.exe" })
		{
			Assert.True(FormDriver.PumpUntil(() => CommandLines().Any(c => c.Contains(exe)), 10000), exe);
		}
		Process.Start("pkill", "-f DshGemSet.exe|DshSetCommDef.exe|DshSeeBackup.exe").WaitForExit();
		fm.Close();
	}

	[Fact]
	public void CompileShowsTheCompilersResult()
	{
		formMain fm = StartMain();
		formCompile fc = OpenCompile(fm);
		string src = Path.Combine(Dir, "eq_test.cnf");
		File.WriteAllLines(src, new[] { "# sample", "SV 8199 TransferStatus U1 0", "bad line", "CE", "" });
		FormDriver.Get<TextBox>(fc, "edtFile").Text = src;
		FormDriver.Click(fc, "btnGo");
		TextBox memo = FormDriver.Get<TextBox>(fc, "Memo");
		Assert.True(FormDriver.PumpUntil(() => memo.Text.Contains("result"), 20000), memo.Text);
		Assert.Contains("==== Compile end ===", memo.Text);
		Assert.Contains("result = 2", memo.Text);
		Assert.Contains("line 3: cannot read: bad line", File.ReadAllText(fc.LOGFILE.Replace('\\', '/')));
		fm.Close();
	}

	[Fact]
	public void CompileRefusesEmptyOrMissingFileAndTimesOut()
	{
		formMain fm = StartMain();
		formCompile fc = OpenCompile(fm);
		TextBox file = FormDriver.Get<TextBox>(fc, "edtFile");
		file.Text = "  ";
		Assert.Equal(new[] { "ﾌｧｲﾙ名を指定してください。" }, FormDriver.AnswerBoxes(() => FormDriver.Click(fc, "btnGo")));
		file.Text = Path.Combine(Dir, "no_such.cnf");
		Assert.Equal(new[] { file.Text + " ﾌｧｲﾙが見つかりません" }, FormDriver.AnswerBoxes(() => FormDriver.Click(fc, "btnGo")));

		fc.LOGFLAG = Path.Combine(Dir, "never.end");
		for (int i = 0; i < 100; i++)
		{
			FormDriver.Call(fc, "timer1_Tick", fc, EventArgs.Empty);
		}
		Assert.EndsWith("  !! -- Compile time out\r\n", FormDriver.Get<TextBox>(fc, "Memo").Text);
		fm.Close();
	}

	[Fact]
	public void ChosenEditorIsSavedRestoredAndOpensTheFile()
	{
		string editor = Path.Combine(Dir, "test_editor.sh");
		string opened = Path.Combine(Dir, "opened.txt");
		File.Delete(opened);
		File.WriteAllText(editor, "#!/bin/sh\necho \"$1\" > '" + opened + "'\n");
		Process.Start("chmod", "+x " + editor).WaitForExit();

		formMain fm = StartMain();
		Timer t = new Timer();
		t.Interval = 100;
		t.Tick += delegate {
			formSelEditor sel = Application.OpenForms.OfType<formSelEditor>().FirstOrDefault();
			if (sel != null)
			{
				t.Stop();
				FormDriver.Get<TextBox>(sel, "edtFile").Text = editor;
				FormDriver.Click(sel, "btnOK");
			}
		};
		t.Start();
		FormDriver.Click(fm, "btnEditor");
		Assert.Equal(editor, File.ReadAllLines(Path.Combine(Dir, "dsh_editor.txt"))[0]);
		fm.Close();

		formMain.editor_exe = "";
		fm = StartMain();
		Assert.Equal(editor, formMain.editor_exe);
		formCompile fc = OpenCompile(fm);
		FormDriver.Get<TextBox>(fc, "edtFile").Text = "/tmp/eq00.cnf";
		FormDriver.Click(fc, "btnEditor");
		Assert.True(FormDriver.PumpUntil(() => File.Exists(opened), 10000));
		Assert.Equal("/tmp/eq00.cnf", File.ReadAllText(opened).Trim());
		fm.Close();
	}
}
