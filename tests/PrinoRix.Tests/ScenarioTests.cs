using System.Drawing;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The wafer-processing scenario (WP開始 / WP停止) on the equipment side and the host side.</summary>
[Collection("engine")]
public class ScenarioTests
{
	readonly Sim sim;
	public ScenarioTests(Sim s) { sim = s; }

	[Fact]
	public void ScenarioLoadsUntilTheHostIsNeededAndStops()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			sim.Click("btnWpStart");
			Assert.True(formMain.f_monitor != null && formMain.f_monitor.Visible);
			Assert.True(!sim.Btn("btnWpStart").Enabled && sim.Btn("btnWpStop").Enabled && !sim.Btn("btnMonitor").Enabled);
			Button lamp = FormDriver.Get<Button>(sim.Main, "lampLoad");
			Assert.True(FormDriver.PumpUntil(() => lamp.BackColor == Color.Lime, 5000), "load lamp");
			string log = sim.WaitLog("s6f11 ceid=15794  LoadWaitingForHost");
			Assert.True(log.IndexOf("ReadyToLoad") < log.IndexOf("LoadTransferBlocked") && log.IndexOf("LoadTransferBlocked") < log.IndexOf("LoadMaterialArrived"), log);
			string eng = sim.NewEngineLog();
			Assert.Contains("S6F11 ceid=15600 rpid=10[8199=0 8200=1", eng);
			Assert.Contains("8201=\"CARID_01\"", eng);

			sim.MarkLog();
			sim.Click("btnState");
			Assert.Contains("  load    state    : 4", sim.NewLog());

			sim.Click("btnWpStop");
			Assert.True(sim.Btn("btnWpStart").Enabled && !sim.Btn("btnWpStop").Enabled);
			Sim.Pump(300);
			sim.Mark();
			sim.Click("btnEqStop");
			Assert.Contains("GemTerminateEquipment", sim.NewEngineLog());
		});
	}

	static void Until(System.Func<int> state, int value)
	{
		Assert.True(FormDriver.PumpUntil(() => state() == value, 10000), "state " + state() + ", not " + value);
	}

	[Fact]
	public void EquipmentCycleFromTheHostsMessagesReportsTheRecipeAndJobIdsAndReachesTheNextCarrier()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			sim.Click("btnWpStart");
			try
			{
				Until(DshWpInfo.get_load_state, 4);
				sim.Receive("S3F17 W <L[5] <U4 1> <A \"ProceedWithCarrier\"> <A \"CARID_01\"> <U1 1> <L[1] <L[2] <A \"ContentMap\"> <L[2] <L[2] <A \"LOT1\"> <A \"W01\">> <L[2] <A \"LOT1\"> <A \"W02\">>>>>>");
				Until(DshWpInfo.get_load_state, 8);
				sim.Receive("S3F17 W <L[5] <U4 2> <A \"ProceedWithCarrier\"> <A \"CARID_01\"> <U1 1> <L[1] <L[2] <A \"SlotMap\"> <L[2] <U1 3> <U1 3>>>>>");
				Until(DshWpInfo.get_proc_state, 101);
				sim.Receive("S15F13 W <L[5] <U4 3> <BOOL 0> <A \"RCP1\"> <L[0]> <A \"step1 step2\">>");
				Until(DshWpInfo.get_proc_state, 9);
				sim.Receive("S16F11 W <L[7] <U4 4> <A \"PRJ1\"> <B 13> <L[1] <L[2] <A \"CARID_01\"> <L[2] <U1 1> <U1 2>>>> <L[3] <U1 1> <A \"RCP1\"> <L[0]>> <BOOL 1> <L[0]>>");
				Until(DshWpInfo.get_proc_state, 10);
				sim.Receive("S14F9 W <L[3] <A \"CJ1\"> <A \"ControlJob\"> <L[2] <L[2] <A \"ObjID\"> <A \"CJ1\">> <L[2] <A \"ProcessingCtrlSpec\"> <L[1] <L[3] <A \"PRJ1\"> <L[0]> <L[0]>>>>>>");
				Until(DshWpInfo.get_proc_state, 16);
				sim.Receive("S14F11 W <L[2] <A \"CJ1\"> <L[0]>>");
				Assert.True(FormDriver.PumpUntil(() => DshWpInfo.get_load_state() == 4 && DshWpInfo.get_carid() == "CARID_02", 30000), "next carrier");
				string eng = sim.NewEngineLog();
				Assert.Contains("8226=\"RCP1\"", eng);
				Assert.Contains("8227=\"PRJ1\"", eng);
				Assert.Contains("8229=\"CJ1\"", eng);
			}
			finally
			{
				// the engine's variables keep this cycle's values; a new start sets them afresh
				sim.Click("btnWpStop");
				Sim.Pump(300);
				sim.Click("btnStop");
			}
		});
	}

	[Fact]
	public void HostWpStopWorksAfterTheLoadThreadEndedOnItsOwn()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			sim.Click("btnWpStart");
			try
			{
				// the equipment's load events, LoadPortReport (8199..8205) naming a carrier of the job list
				string rp = "<L[1] <L[2] <U4 10> <L[7] <U4 0> <U4 1> <A \"CARID_01\"> <U4 0> <U4 0> <U4 0> <U4 0>>>>";
				sim.Receive("S6F11 W <L[3] <U4 1> <U4 15792> " + rp + ">");
				Until(DshWpInfo.get_load_state, 1);
				sim.Receive("S6F11 W <L[3] <U4 2> <U4 15793> " + rp + ">");
				Until(DshWpInfo.get_load_state, 2);
				sim.Receive("S6F11 W <L[3] <U4 3> <U4 15794> " + rp + ">");
				// communication goes down before the thread sends its S3F17 ContentMap: it aborts and ends
				sim.Click("btnDisable");
				sim.WaitLog("!! S3F17 cmd_index = 0 send error");
				Assert.True(FormDriver.PumpUntil(() => WpLoad.active_flag == 0, 5000), "load thread ended");
				Sim.Pump(100);

				sim.Click("btnWpStop");
				Assert.True(sim.Btn("btnWpStart").Enabled && !sim.Btn("btnWpStop").Enabled);
			}
			finally
			{
				Sim.Pump(300);
				sim.Click("btnStop");
			}
		});
	}
}
