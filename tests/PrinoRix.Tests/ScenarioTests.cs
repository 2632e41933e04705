using System.Drawing;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The wafer-processing scenario (WP開始 / WP停止) on the equipment side.</summary>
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
}
