using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>
/// Window jobs run from the program's start: the step-by-step S2F35, formV's array sizes, the grid
/// windows of formEC and formAL, a refused S2F23, formSV's values of other formats, formPort's S3F27.
/// </summary>
[Collection("engine")]
public class WindowFaultTests
{
	readonly Sim sim;
	public WindowFaultTests(Sim s) { sim = s; }

	[Fact]
	public void EventLinkS2F35IsBuiltStepByStepSentAndStored()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formCE f = sim.Open<formCE>("btnCe");
			Sim.Type(f, "txtCount", "2");
			FormDriver.Click(f, "btnInit");
			foreach (var (ce, rp) in new[] { ("ReadyToLoad", "LoadPortReport"), ("ProcessStart", "WaferReport") })
			{
				Sim.Pick(f, "cbId", ce);
				Sim.Type(f, "txtRpidCount", "1");
				FormDriver.Click(f, "btnInitLink");
				Sim.Pick(f, "cbRpId", rp);
				FormDriver.Click(f, "btnAddRpid");
			}
			FormDriver.Click(f, "btnS2F35");
			Assert.Contains("  S2F35 send_wait() ei = 0", sim.NewLog());
			Assert.Equal(2, Regex.Matches(sim.NewLog(), @"ce_obj\.set_rp_link\(\) ei=0").Count);
			Assert.Contains("S2F35 {count=2 ce_list=[{ceid=15600 count=1 rpid_list=[10]},{ceid=15824 count=1 rpid_list=[50]}]}", sim.NewEngineLog());

			sim.Mark();
			Sim.Type(f, "txtCount", "1");
			FormDriver.Click(f, "btnInit");
			Sim.Pick(f, "cbId", "SpoolEnd");
			Sim.Type(f, "txtRpidCount", "0");
			FormDriver.Click(f, "btnInitLink");
			FormDriver.Click(f, "btnS2F35");
			Assert.Contains("S2F35 {count=1 ce_list=[{ceid=999 count=0 rpid_list=[]}]}", sim.NewEngineLog());
		});
	}

	[Fact]
	public void VariableArraySizeButtonsResizeTo100AndToZero()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formV f = sim.Open<formV>("btnV");
			Sim.Pick(f, "cbId", "SpoolTotal");
			foreach (var (button, size) in new[] { ("btnChangeSize", "100"), ("btnChangeSizeZero", "0") })
			{
				FormDriver.Click(f, button);
				sim.MarkLog();
				FormDriver.Click(f, "btnGetArraySize");
				Assert.Contains("    size    = " + size + "\n", sim.NewLog());
			}
		});
	}

	[Fact]
	public void GridWindowsOfEquipmentConstantsAndAlarmsOpenAgainAfterClosing()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			foreach (string open in new[] { "btnEc", "btnAl" })
			{
				sim.Click(open);
				Form f = Application.OpenForms[Application.OpenForms.Count - 1];
				Button show = FormDriver.Get<Button>(f, "btnShowDgv");
				for (int i = 0; i < 2; i++)
				{
					show.PerformClick();
					formDgv g = Application.OpenForms.OfType<formDgv>().Last();
					Sim.Pump(100);
					Assert.False(show.Enabled);
					if (open == "btnAl")
					{
						Assert.Equal("Alarm - アラーム情報一覧表", g.Text);
					}
					g.Close();
					Assert.True(show.Enabled, open);
				}
				f.Close();
			}
		});
	}

	[Fact]
	public void TraceS2F23IsNotSentWhenTheSettingsAreRefused()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formTRACE f = sim.Open<formTRACE>("btnTrace");
			Sim.Type(f, "txtSvCount", "5");
			Sim.Yes(() => FormDriver.Click(f, "btnS2F23"));
			Assert.Contains(" !!-2 設定した情報を確認してください。 x=5", sim.NewLog());
			Assert.DoesNotContain("S2F23", sim.NewEngineLog());
		});
	}

	[Fact]
	public void StatusVariableOfFormatF8IsSetAndReadBack()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formSV f = sim.Open<formSV>("btnSv");
			Sim.Pick(f, "cbId", "LimitValue");
			foreach (string value in new[] { "1.5", "2", "0" })
			{
				Sim.Type(f, "txtVal", value);
				sim.MarkLog();
				FormDriver.Click(f, "btnSetVal");
				FormDriver.Click(f, "btnGetVal");
				Assert.Contains("  set OK", sim.NewLog());
				Assert.Contains("    value   = " + value + "\n", sim.NewLog());
			}
		});
	}

	[Fact]
	public void PortAccessS3F27CarriesTheListedPort()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formPort f = sim.Open<formPort>("btnPort");
			FormDriver.Click(f, "btnInitA");
			Sim.Pick(f, "cbPortA", "Port-2");
			FormDriver.Click(f, "btnAddPort");
			FormDriver.Click(f, "btnSendA");
			sim.WaitLog(" ! send_s3f27() callback() end_status = 0");
			Assert.Contains("port_count=1 port_list=[2]} -> S3F28", sim.NewEngineLog());
		});
	}
}
