using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>formMain: engine, equipment and communication control and the windows it opens.</summary>
[Collection("engine")]
public class MainTests
{
	readonly Sim sim;
	public MainTests(Sim s) { sim = s; }

	void Stop()
	{
		if (sim.Running)
		{
			sim.Click("btnStop");
		}
		sim.Mark();
	}

	[Fact]
	public void EngineStartsOnEitherSide()
	{
		sim.Run(() => {
			foreach (int side in new[] { Sim.HOST, Sim.EQUIP })
			{
				Stop();
				sim.Combo("cbSide").SelectedIndex = side;
				sim.Click("btnStart");
				Assert.Contains("gem_class.start() ei = 0", sim.NewLog());
				Assert.Contains("GemSetupLibrary max_tab=2 comm_file=c:\\dshgemlib-64\\cnf\\" + (side == Sim.HOST ? "comm_host.def" : "comm_eq.def"), sim.NewEngineLog());
				Assert.True(sim.Btn("btnEqStart").Enabled && sim.Btn("btnStop").Enabled && !sim.Btn("btnStart").Enabled);
			}
		});
	}

	[Fact]
	public void EquipmentStartLoadsTheSidesDefinitionAndRegistersMessages()
	{
		sim.Run(() => {
			foreach (int side in new[] { Sim.HOST, Sim.EQUIP })
			{
				Stop();
				sim.Combo("cbSide").SelectedIndex = side;
				sim.Click("btnStart");
				sim.Click("btnEqStart");
				string log = sim.NewLog(), eng = sim.NewEngineLog();
				Assert.Contains("eq_class[0].start = 0", log);
				Assert.Contains("setup_eq_start() result = 0", log);
				Assert.Contains("cnf/" + (side == Sim.HOST ? "host00.cnf" : "equip00.cnf") + " restore=0 -> 0", eng);
				Assert.Contains("GemSetReservedSvid index=9 id=8253", eng);
				Assert.Contains("GemRegSecsMsg S15F17", eng);
				Assert.Equal(side == Sim.HOST, log.Contains("* JobList setup"));
				Assert.True(sim.Btn("btnV").Enabled && sim.Btn("btnEqStop").Enabled && !sim.Btn("btnEqStart").Enabled);
				Assert.Equal(1, formMain.active_eq_tab[0]);
			}
		});
	}

	[Fact]
	public void CommunicationEnableCancelDisable()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			sim.Click("btnDisable");
			Assert.True(FormDriver.PumpUntil(() => sim.Lamp == Color.Black, 5000));
			sim.WaitLog("disable callback() end_status = 0");
			Assert.Contains("GemDisable", sim.NewEngineLog());
			Assert.True(sim.Btn("btnEnable").Enabled && !sim.Btn("btnDisable").Enabled && !sim.Btn("btnCancel").Enabled);

			sim.Mark();
			sim.Click("btnEnable");
			Assert.True(FormDriver.PumpUntil(() => sim.Lamp == Color.Lime, 5000));
			sim.WaitLog("enable callback() end_status = 0");
			Assert.Contains("GemEnable S1F13 -> S1F14 COMMACK=0, communicating", sim.NewEngineLog());
			Assert.True(!sim.Btn("btnEnable").Enabled && sim.Btn("btnDisable").Enabled && !sim.Btn("btnCancel").Enabled);

			sim.Mark();
			sim.Click("btnDisable");
			sim.Click("btnEnable");
			sim.Click("btnCancel");
			Assert.Contains("enbale cancel() ei=0", sim.NewLog());
			Assert.Contains("GemCancelEnable", sim.NewEngineLog());
			Assert.Equal(Color.Black, sim.Lamp);
			Assert.True(sim.Btn("btnEnable").Enabled);
		});
	}

	[Fact]
	public void EngineStopEndsTheEquipmentFirstAndClosesItsWindows()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formV v = sim.Open<formV>("btnV");
			sim.Click("btnStop");
			string eng = sim.NewEngineLog();
			Assert.True(eng.IndexOf("GemTerminateEquipment") >= 0 && eng.IndexOf("GemTerminateEquipment") < eng.IndexOf("GemTerminateLibrary"), eng);
			Assert.Contains("gem_class.stop() done", sim.NewLog());
			Assert.True(v.IsDisposed);
			Assert.Equal(0, formMain.active_eq_tab[0]);
			Assert.True(sim.Btn("btnStart").Enabled && !sim.Btn("btnEqStart").Enabled && !sim.Btn("btnV").Enabled);
		});
	}

	[Fact]
	public void RefusesWhatTheStateDoesNotAllow()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			FormDriver.Call(sim.Main, "btnEqStart_Click", sim.Main, EventArgs.Empty);
			Assert.Contains("!! EQ already active", sim.NewLog());

			sim.Combo("cbEqid").SelectedIndex = 1;
			sim.Click("btnEqStop");
			Assert.Contains("!! EQ not active", sim.NewLog());
			Sim.Pump(200);
			FormDriver.Call(sim.Main, "btnEnable_Click", sim.Main, EventArgs.Empty);
			Assert.Contains("装置が開始していません", sim.NewLog());
			sim.Combo("cbEqid").SelectedIndex = 0;
			sim.Main.eqid = 0;
			Assert.DoesNotContain("GemEnable", sim.NewEngineLog());

			Assert.Equal(new[] { "ｴﾝｼﾞﾝを停止してから終了してください。" }, FormDriver.AnswerBoxes(() => sim.Main.Close()));
			Assert.True(sim.Main.Visible);

			formMain second = new formMain();
			Assert.Equal(new[] { "DshEngine APP二重起動です。\nｴﾝｼﾞﾝを起動できません。終了させてください。" }, FormDriver.AnswerBoxes(() => second.Show()));
			sim.Mark();
			FormDriver.Click(second, "btnStart");
			Assert.Equal("", sim.NewEngineLog());
			second.Close();
			formMain.fm = sim.Main;
			formMain.h_main = sim.Main.Handle;
			FormDriver.Set(typeof(formMain), "sys_err", 0);

			sim.MarkLog();
			sim.Combo("cbEqid").SelectedIndex = 1;
			sim.Click("btnStop");
			Assert.Contains("GemTerminateEquipment() done", sim.NewLog());

			// equip02.cnf does not exist: the failed start leaves the slot free for the next one.
			sim.Click("btnStart");
			sim.Combo("cbEqid").SelectedIndex = 2;
			sim.Click("btnEqStart");
			Assert.Contains("eq_class[2].start = -", sim.NewLog());
			sim.MarkLog();
			sim.Combo("cbEqid").SelectedIndex = 0;
			sim.Click("btnEqStart");
			Assert.Contains("eq_class[0].start = 0", sim.NewLog());
			sim.Ready(Sim.EQUIP);
		});
	}

	[Fact]
	public void EveryWindowOpensFromItsButtonAndFreesItOnClose()
	{
		var windows = new (string, Type)[] {
			("btnV", typeof(formV)), ("btnEc", typeof(formEC)), ("btnSv", typeof(formSV)), ("btnDv", typeof(formDV)),
			("btnCe", typeof(formCE)), ("btnRp", typeof(formRP)), ("btnAl", typeof(formAL)), ("btnPp", typeof(formPP)),
			("btnFpp", typeof(formFPP)), ("btnTrace", typeof(formTRACE)), ("btnSpool", typeof(formSPOOL)), ("btnLimit", typeof(formLIMIT)),
			("btnCar", typeof(formCAR)), ("btnPrj", typeof(formPRJ)), ("btnCj", typeof(formCJ)), ("btnRcp", typeof(formRCP)),
			("btnTermMsg", typeof(formS10F1)), ("btnSubst", typeof(formSUBST)), ("btnS2F41", typeof(formS2F41)), ("btnS2F49", typeof(formS2F49)),
			("btnS3F17", typeof(formS3F17)), ("btnPort", typeof(formPort)), ("btnMsgSend", typeof(formSendReq)), ("btnAck", typeof(formAckSet)),
			("btnMonitor", typeof(formMonitor)) };
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			foreach (var (button, type) in windows)
			{
				Button b = sim.Btn(button);
				Assert.True(b.Enabled, button);
				sim.Click(button);
				Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.GetType() == type);
				Assert.True(f != null && f.Visible, type.Name);
				Assert.False(b.Enabled, button);
				if (type != typeof(formMonitor))
				{
					f.Close();
					Assert.True(b.Enabled, button + " after close");
				}
			}
			sim.Click("btnDebug");
			Assert.True(sim.Main.f_debug.Visible);
		});
	}

	[Fact]
	public void ProductInfoAndBackupCheckAreLogged()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			sim.Click("btnSN");
			sim.Combo("cbInfo").SelectedIndex = 0;
			sim.Click("btnCkBackup");
			sim.Combo("cbInfo").SelectedIndex = 1;
			sim.Click("btnCkBackup");
			string log = sim.NewLog();
			Assert.Contains("----- 製品情報 ---------------------", log);
			Assert.Contains("  STANDIN-", log);
			Assert.Contains(" Backup File Check Result = -1", log);
			Assert.Contains("   error backup file = " + sim.Root + "/dshgemlib/backup0", log);
			Assert.Contains("  check_backup_EC  : result = -1", log);
		});
	}

	[Fact]
	public void AckSettingsAreSetSavedRestoredAndReset()
	{
		sim.Run(() => {
			formAckSet f = sim.Open<formAckSet>("btnAck");
			FormDriver.Get<ComboBox>(f, "cbS2F41").SelectedIndex = 2;
			FormDriver.Click(f, "btnSet");
			Assert.Equal(2, formAckSet.get_ack_data(formAckSet.ACK_S2F41));
			f.Close();
			Assert.Equal("2", File.ReadAllLines(Path.Combine(Sim.Dir, "ack_list.txt"))[formAckSet.ACK_S2F41]);

			f = sim.Open<formAckSet>("btnAck");
			Assert.Equal(2, FormDriver.Get<ComboBox>(f, "cbS2F41").SelectedIndex);
			FormDriver.Click(f, "btnDefault");
			Assert.Equal(0, formAckSet.get_ack_data(formAckSet.ACK_S2F41));
			Assert.Equal(1, formAckSet.get_ack_data(formAckSet.ACK_S16F5));
		});
	}

	[Fact]
	public void ReceivedRemoteCommandIsAnsweredWithTheAckChosenInTheAckWindow()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formAckSet f = sim.Open<formAckSet>("btnAck");
			FormDriver.Get<ComboBox>(f, "cbS2F41").SelectedIndex = 2;
			FormDriver.Click(f, "btnSet");
			try
			{
				// the other side's message, dropped into the engine stand-in's folder for it
				string eng = sim.Receive("S2F41 W <L[2] <A \"PP-Start\"> <L[1] <L[2] <A \"CARRIERID\"> <A \"CAR_R1\">>>>");
				string trid = System.Text.RegularExpressions.Regex.Match(eng, @"received S2F41 W trid=(\d+)").Groups[1].Value;
				Assert.Contains("S2F42 reply trid=" + trid + " <L[4] <I4 2>", eng);
				sim.WaitLog("-----> S2F41 trid = " + trid);

				FormDriver.Get<ComboBox>(f, "cbS16F5").SelectedIndex = 0;
				FormDriver.Click(f, "btnSet");
				eng = sim.Receive("S16F5 W <L[4] <U4 1> <A \"PRJ1\"> <A \"START\"> <L[0]>>");
				Assert.Contains(" reply trid=" + System.Text.RegularExpressions.Regex.Match(eng, @"received S16F5 W trid=(\d+)").Groups[1].Value + " <L[4] <A \"PRJ1\"> <I4 0>", eng);
			}
			finally
			{
				FormDriver.Click(f, "btnDefault");
			}
		});
	}

	[Fact]
	public void ReceivedReticleTransferJobIsAnswered()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			string eng = sim.Receive("S3F35 W <L[7] <A \"PodIn\"> <A \"POD1\"> <U1 1> <U1 2> <L[0]> <L[0]> <L[0]>>");
			Assert.Contains("S3F36 reply trid=", eng);
		});
	}

	[Fact]
	public void LogWindowShowsErasesAndCanBeTurnedOff()
	{
		sim.Run(() => {
			TextBox text = FormDriver.Get<TextBox>(formid.fLog, "txtLog");
			ComboBox onOff = FormDriver.Get<ComboBox>(formid.fLog, "cbLogOnOff");
			sim.Main.OutLog("line one");
			Assert.EndsWith("line one\n", text.Text);
			FormDriver.Click(formid.fLog, "btnErase");
			Assert.Equal("", text.Text);
			onOff.SelectedIndex = 0;
			sim.Main.OutLog("line two");
			onOff.SelectedIndex = 1;
			Assert.Equal("", text.Text);
			Assert.Contains(" line two\n", sim.NewLog());
		});
	}
}
