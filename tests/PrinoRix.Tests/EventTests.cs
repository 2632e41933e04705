using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>Collection events (formCE), alarms (formAL) and reports (formRP).</summary>
[Collection("engine")]
public class EventTests
{
	readonly Sim sim;
	public EventTests(Sim s) { sim = s; }

	[Fact]
	public void EventEnableDisableIsSetAndReadBack()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formCE f = sim.Open<formCE>("btnCe");
			Sim.Pick(f, "cbId", "ReadyToLoad");
			foreach (var (index, text) in new[] { (0, "    OFF"), (1, "    ON") })
			{
				FormDriver.Get<ComboBox>(f, "cbOnOff").SelectedIndex = index;
				FormDriver.Click(f, "btnSetEnable");
				sim.MarkLog();
				FormDriver.Click(f, "btnGetEnabled");
				Assert.Contains(text + "\n", sim.NewLog());
			}
			Assert.Contains("GemSetCeEnabled ceid=15600 on=0", sim.NewEngineLog());
		});
	}

	[Fact]
	public void EventNotifySendsS6F11InEitherSendMode()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formCE f = sim.Open<formCE>("btnCe");
			Sim.Pick(f, "cbId", "ReadyToLoad");
			TextBox count = FormDriver.Get<TextBox>(f, "txtS6F11Count");
			count.Text = "";

			sim.SendMode(1);
			FormDriver.Click(f, "btnNEvent");
			sim.WaitLog("S6F11 send_wait() ceid =15600  ReadyToLoad");
			Assert.True(FormDriver.PumpUntil(() => count.Text != "", 5000));
			Assert.Contains("S6F11 ceid=15600", sim.NewEngineLog());

			sim.Mark();
			sim.SendMode(0);
			FormDriver.Click(f, "btnNEvent");
			Assert.Contains("send_s6f11() ceid  = 15600  ReadyToLoad", sim.NewLog());
			Assert.Contains("    ei = 0", sim.NewLog());
			sim.WaitLog("GemNotifyEventCallback() end_status = 0");
			Assert.Contains("S6F11 ceid=15600", sim.NewEngineLog());
			sim.SendMode(1);

			sim.Ready(Sim.EQUIP, 1);
			f = sim.Open<formCE>("btnCe");
			Sim.Pick(f, "cbId", "ReadyToLoad");
			FormDriver.Click(f, "btnNEvent");
			sim.WaitLog("S6F11 send_wait() ceid =15600  ReadyToLoad");
		});
	}

	[Fact]
	public void AlarmNotifySendsS5F1InEitherSendMode()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formAL f = sim.Open<formAL>("btnAl");
			Sim.Pick(f, "cbId", "TempHigh");
			FormDriver.Get<ComboBox>(f, "cbAlFlag").SelectedIndex = 1;

			sim.SendMode(1);
			FormDriver.Click(f, "btnNAlarm");
			Assert.Contains("S5F1 send_wait() alid = 1  TempHigh", sim.NewLog());
			Assert.Contains("    ei = 0", sim.NewLog());
			Assert.Contains("S5F1 alid=1 alcd=132 set altx=\"Chamber temperature high\" -> S5F2 ACKC5=0", sim.NewEngineLog());

			sim.Mark();
			sim.SendMode(0);
			FormDriver.Get<ComboBox>(f, "cbAlFlag").SelectedIndex = 0;
			FormDriver.Click(f, "btnNAlarm");
			Assert.Contains("send_s5f1() alid = 1  TempHigh", sim.NewLog());
			sim.WaitLog("GemNotifyAlarmCallback() end_status = 0");
			Assert.Contains("S5F1 alid=1 alcd=4 clear", sim.NewEngineLog());
			sim.SendMode(1);
		});
	}

	[Fact]
	public void ReportLinkIsBuiltSentWithS2F33AndStored()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formRP f = sim.Open<formRP>("btnRp");
			FormDriver.Click(f, "btnS2F33");
			Assert.Contains("!! not set all yet", sim.NewLog());

			Sim.Type(f, "txtNewRpid", "60");
			Sim.Type(f, "txtCount", "1");
			FormDriver.Click(f, "btnNewRpid");
			FormDriver.Click(f, "btnAddVid");
			Assert.Contains("!! do Link init", sim.NewLog());
			Sim.Type(f, "txtVidCount", "2");
			FormDriver.Click(f, "btnInitLink");
			foreach (string v in new[] { "ProcessTime", "WaferID" })
			{
				Sim.Pick(f, "cbVid", v);
				FormDriver.Click(f, "btnAddVid");
			}
			sim.Mark();
			FormDriver.Click(f, "btnS2F33");
			string log = sim.NewLog();
			Assert.Contains("S2F33 send_wait() ei = 0", log);
			Assert.Contains(" report.set_rp_link() ei=0", log);
			Assert.Contains("S2F33", sim.NewEngineLog());

			sim.Mark();
			FormDriver.Click(f, "getAllRpid");
			log = sim.NewLog();
			Assert.Contains("** rpid = 60", log);
			Assert.Contains("   vcount = 2", log);
			Assert.Contains("vid= 9002 ProcessTime", log);
			Assert.Contains("vid= 9001 WaferID", log);

			// two reports: each link init takes the RPID selected then, and its VIDs go to it
			Sim.Type(f, "txtNewRpid", "61");
			FormDriver.Click(f, "btnNewRpid");
			Sim.Type(f, "txtVidCount", "1");
			FormDriver.Click(f, "btnInitLink");
			FormDriver.Click(f, "btnAddVid");
			FormDriver.Click(f, "btnS2F33");
			ComboBox ids = FormDriver.Get<ComboBox>(f, "cbId");
			uint[] idList = FormDriver.Get<uint[]>(f, "id_list");
			Sim.Type(f, "txtCount", "2");
			Sim.Type(f, "txtVidCount", "1");
			foreach (var (rpid, v) in new[] { (60u, "WaferID"), (61u, "ProcessTime") })
			{
				ids.SelectedIndex = System.Array.IndexOf(idList, rpid);
				if (rpid == 60u) FormDriver.Click(f, "btnInit");
				FormDriver.Click(f, "btnInitLink");
				Sim.Pick(f, "cbVid", v);
				FormDriver.Click(f, "btnAddVid");
			}
			sim.Mark();
			FormDriver.Click(f, "btnS2F33");
			Assert.Contains("S2F33 {count=2 rp_list=[{rpid=60 count=1 vid_list=[9001]},{rpid=61 count=1 vid_list=[9002]}]}", sim.NewEngineLog());
		});
	}
}
