using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>
/// The simulator as Program.Main starts it, on one thread of its own that runs every test body:
/// formMain shown once, with the engine stand-in's data folder a temp copy of stubs/data. Ready()
/// brings engine, equipment and communication up on the side a test needs.
/// </summary>
public class Sim : IDisposable
{
	public static readonly string Dir = AppDomain.CurrentDomain.BaseDirectory;
	public readonly string Root;
	public formMain Main;
	readonly BlockingCollection<Action> jobs = new BlockingCollection<Action>();
	readonly List<Exception> thrown = new List<Exception>();
	long logMark, engineMark;

	public const int HOST = 0, EQUIP = 1;

	public Sim()
	{
		string repo = Dir;
		while (!Directory.Exists(Path.Combine(repo, "stubs", "data")))
		{
			repo = Path.GetDirectoryName(repo.TrimEnd('/'));
		}
		Root = Path.Combine(Path.GetTempPath(), "prinorix_tests_" + Guid.NewGuid().ToString("N"));
		Copy(Path.Combine(repo, "stubs", "data"), Root);
		File.Delete(Path.Combine(Root, "dshgem_standin.log"));
		File.Delete(EngineLogFile);
		Environment.SetEnvironmentVariable("DSHGEM_ROOT", Root);
		Environment.CurrentDirectory = Dir;

		Thread ui = new Thread(Loop);
		ui.SetApartmentState(ApartmentState.STA);
		ui.IsBackground = true;
		ui.Start();
		Run(() => {
			Application.ThreadException += (s, e) => thrown.Add(e.Exception);
			// another simulator holding the start-up mutex (/tmp/DSHGEMLIB_APP_MUTEX.lock): wait for it to end
			for (DateTime end = DateTime.Now.AddMinutes(3); ; )
			{
				// every try starts without saved choices: a refused start saves side.txt and backup.txt unselected (-1: backup on)
				File.Delete(Path.Combine(Dir, "side.txt"));
				File.Delete(Path.Combine(Dir, "backup.txt"));
				File.Delete(Path.Combine(Dir, "ack_list.txt"));
				Main = new formMain();
				if (FormDriver.AnswerBoxes(() => Main.Show()).Count == 0)
				{
					break;
				}
				Main.Close();
				FormDriver.Call(Main, "close_app_mutex");
				FormDriver.Set(typeof(formMain), "sys_err", 0);
				Assert.True(DateTime.Now < end, "another instance holds /tmp/DSHGEMLIB_APP_MUTEX.lock");
				Pump(1000);
			}
			Assert.True(FormDriver.PumpUntil(() => formid.fLog != null && formid.fLog.tag == 1, 10000));
		});
	}

	static void Copy(string from, string to)
	{
		Directory.CreateDirectory(to);
		foreach (string f in Directory.GetFiles(from))
		{
			File.Copy(f, Path.Combine(to, Path.GetFileName(f)));
		}
		foreach (string d in Directory.GetDirectories(from))
		{
			Copy(d, Path.Combine(to, Path.GetFileName(d)));
		}
	}

	void Loop()
	{
		for (;;)
		{
			Action a;
			if (jobs.TryTake(out a, 10))
			{
				a();
			}
			Application.DoEvents();
		}
	}

	/// <summary>
	/// Runs body on the simulator's thread, then closes the windows it left open; rethrows what
	/// the body or an event handler meanwhile threw.
	/// </summary>
	public void Run(Action body)
	{
		Exception ex = null;
		ManualResetEvent done = new ManualResetEvent(false);
		jobs.Add(() => {
			thrown.Clear();
			try
			{
				Mark();
				body();
				Pump(100);
			}
			catch (Exception e)
			{
				ex = e;
			}
			finally
			{
				foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
				{
					if (!(f is formMain || f is formLog || f is formDebug))
					{
						f.Close();
					}
				}
				done.Set();
			}
		});
		done.WaitOne();
		if (ex == null && thrown.Count > 0)
		{
			ex = thrown[0];
		}
		if (ex != null)
		{
			System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex).Throw();
		}
	}

	public static void Pump(int ms)
	{
		FormDriver.PumpUntil(() => false, ms);
	}

	public void Click(string button)
	{
		FormDriver.Click(Main, button);
	}

	public Button Btn(string name) { return FormDriver.Get<Button>(Main, name); }
	public ComboBox Combo(string name) { return FormDriver.Get<ComboBox>(Main, name); }

	public bool Running { get { return !Btn("btnStart").Enabled; } }

	public Color Lamp { get { return FormDriver.Get<Button>(Main, "lampGEMconnection").BackColor; } }

	/// <summary>Engine started on side, equipment eqid (0 unless named) started and communicating.</summary>
	public void Ready(int side, int eqid = 0)
	{
		if (Running && Main.SIDE == side && formMain.active_eq_tab[eqid] != 0 && Lamp == Color.Lime)
		{
			return;
		}
		if (Running)
		{
			Click("btnStop");
		}
		Combo("cbSide").SelectedIndex = side;
		Combo("cbEqid").SelectedIndex = eqid;
		Combo("cbBlock").SelectedIndex = 1;
		Click("btnStart");
		Click("btnEqStart");
		Click("btnEnable");
		Assert.True(FormDriver.PumpUntil(() => Lamp == Color.Lime, 5000), "communication enabled");
		Mark();
	}

	/// <summary>Opens a window through formMain's own button.</summary>
	public T Open<T>(string button) where T : Form
	{
		Click(button);
		T f = Application.OpenForms.OfType<T>().Last();
		Pump(50);
		return f;
	}

	/// <summary>Selects the item text of a window's combo box.</summary>
	public static void Pick(Form f, string combo, string text)
	{
		ComboBox c = FormDriver.Get<ComboBox>(f, combo);
		c.SelectedIndex = c.Items.IndexOf(text);
		Assert.True(c.SelectedIndex >= 0, combo + ": " + text);
	}

	public static void Type(Form f, string box, string text)
	{
		FormDriver.Get<TextBox>(f, box).Text = text;
	}

	/// <summary>Sets the send mode (cbBlock): 0 callback, 1 wait.</summary>
	public void SendMode(int mode)
	{
		Combo("cbBlock").SelectedIndex = mode;
	}

	public string EngineLogFile { get { return Path.Combine(Root, "dshgemlib-64", "logx", "common.log"); } }
	static string LogFile { get { return Path.Combine(Dir, "GemClassDemo.log"); } }

	static string Tail(string file, long from)
	{
		if (!File.Exists(file)) return "";
		using (FileStream s = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
		{
			s.Position = Math.Min(from, s.Length);
			return new StreamReader(s, Encoding.UTF8).ReadToEnd();
		}
	}

	static long Length(string file)
	{
		return File.Exists(file) ? new FileInfo(file).Length : 0;
	}

	/// <summary>From here on NewLog()/NewEngineLog() return what the log window and the stand-in write.</summary>
	public void Mark()
	{
		logMark = Length(LogFile);
		engineMark = Length(EngineLogFile);
	}

	/// <summary>Marks the log window alone.</summary>
	public void MarkLog()
	{
		logMark = Length(LogFile);
	}

	public string NewLog() { return Tail(LogFile, logMark); }
	public string NewEngineLog() { return Tail(EngineLogFile, engineMark); }

	/// <summary>Pumps until the log window (or the stand-in's log, engine=true) shows text since the mark.</summary>
	public string WaitLog(string text, bool engine = false)
	{
		Func<string> log = engine ? (Func<string>)NewEngineLog : NewLog;
		FormDriver.PumpUntil(() => log().Contains(text), 5000);
		Assert.Contains(text, log());
		return log();
	}

	/// <summary>
	/// Drops the other side's message ("SxFy W &lt;...&gt;") into the stand-in's folder for it, waits
	/// for the program's reply and returns the stand-in's log written meanwhile.
	/// </summary>
	public string Receive(string msg)
	{
		string dir = Path.Combine(Root, "recv", "eq0");
		Directory.CreateDirectory(dir);
		File.WriteAllText(Path.Combine(dir, ".new"), msg);
		int n = NewEngineLog().Length;
		File.Move(Path.Combine(dir, ".new"), Path.Combine(dir, Guid.NewGuid().ToString("N")));
		System.Text.RegularExpressions.Match sf = System.Text.RegularExpressions.Regex.Match(msg, @"^S(\d+)F(\d+)");
		string reply = "S" + sf.Groups[1].Value + "F" + (int.Parse(sf.Groups[2].Value) + 1) + " reply trid=";
		Assert.True(FormDriver.PumpUntil(() => NewEngineLog().Substring(n).Contains(reply), 5000), reply);
		return NewEngineLog().Substring(n);
	}

	/// <summary>Answers the next modal window of type T (formDLG, formDlgOkCancel, a message box) with answer while trigger runs.</summary>
	public static void Answer<T>(Action<T> answer, Action trigger) where T : Form
	{
		System.Windows.Forms.Timer t = new System.Windows.Forms.Timer();
		t.Interval = 50;
		t.Tick += delegate {
			T f = Application.OpenForms.OfType<T>().FirstOrDefault(x => x.Visible && x.Modal);
			if (f != null)
			{
				t.Stop();
				answer(f);
			}
		};
		t.Start();
		try { trigger(); } finally { t.Stop(); t.Dispose(); }
	}

	/// <summary>Answers Yes to the message box the trigger opens.</summary>
	public static void Yes(Action trigger)
	{
		Answer<Form>(f => f.DialogResult = DialogResult.Yes, trigger);
	}

	/// <summary>Types id into the formDLG the trigger opens and presses OK.</summary>
	public static void EnterId(string id, Action trigger)
	{
		Answer<formDLG>(d => { FormDriver.Get<TextBox>(d, "txtMsg").Text = id; FormDriver.Click(d, "btnOk"); }, trigger);
	}

	public void Dispose()
	{
		Run(() => {
			if (Running)
			{
				Click("btnStop");
			}
			Main.Close();
		});
		Directory.Delete(Root, true);
	}
}

[CollectionDefinition("engine")]
public class EngineCollection : ICollectionFixture<Sim> { }
