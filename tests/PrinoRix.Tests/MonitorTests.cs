using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The scenario monitor formMonitor: the modes WP開始 sets, OFFLINE (S1F15) and MANUAL (S3F27).</summary>
[Collection("engine")]
public class MonitorTests
{
	readonly Sim sim;
	public MonitorTests(Sim s) { sim = s; }

	[Fact]
	public void MonitorShowsTheScenarioModesAndSendsOfflineAndManual()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			sim.Click("btnWpStart");
			sim.Click("btnWpStop");
			formMonitor f = formMain.f_monitor;
			Assert.Equal("ONLINE, LOCAL", FormDriver.Get<TextBox>(f, "txtControl").Text);
			Assert.False(FormDriver.Get<Button>(f, "btnOnline").Enabled);

			FormDriver.Click(f, "btnOffline");
			Assert.Contains("  s1f15_send() ei = 0", sim.NewLog());
			Assert.Contains("S1F15 request offline -> S1F16 OFLACK=0", sim.NewEngineLog());
			Assert.Equal(0, DshWpInfo.get_control_mode());

			FormDriver.Click(f, "btnManual");
			Assert.Contains("  s3f27_send() ei = 0", sim.NewLog());
			Assert.Contains("S3F27 ", sim.NewEngineLog());
			Assert.Equal(0, DshWpInfo.get_access_mode());
			sim.WaitLog("  ! send_s3f27 callback end_status = 0");
		});
	}
}
