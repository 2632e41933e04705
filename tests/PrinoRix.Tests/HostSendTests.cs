using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The host's sends: remote commands, carrier and port actions, the primary message, trace and limit definitions.</summary>
[Collection("engine")]
public class HostSendTests
{
	readonly Sim sim;
	public HostSendTests(Sim s) { sim = s; }

	[Fact]
	public void RemoteCommandS2F41InEitherSendMode()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formS2F41 f = sim.Open<formS2F41>("btnS2F41");
			sim.SendMode(1);
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  S2F41 send_wait() ei = 0", sim.NewLog());
			Assert.Contains("S2F41 ", sim.NewEngineLog());
			Assert.Contains("CARID_00", sim.NewEngineLog());

			sim.Mark();
			sim.SendMode(0);
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  s2f41_info.sends2f41() ei = 0", sim.NewLog());
			sim.WaitLog("! s2f41_info.send_S2f41 end_status = 0");
			Assert.Contains("-> S2F42", sim.NewEngineLog());
			sim.SendMode(1);
		});
	}

	[Fact]
	public void EnhancedRemoteCommandS2F49()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formS2F49 f = sim.Open<formS2F49>("btnS2F49");
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  S2F49 send_wait() ei = 0", sim.NewLog());
			Assert.Contains("S2F49 {objspec=\"OBJ:EQP\"", sim.NewEngineLog());
			Assert.Contains("-> S2F50 HCACK=0", sim.NewEngineLog());
		});
	}

	[Fact]
	public void RemoteCommandsNeedACarrier()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formCAR car = sim.Open<formCAR>("btnCar");
			Sim.Pick(car, "cbId", "CARID_00");
			FormDriver.Click(car, "btnDelIno");
			foreach (string button in new[] { "btnS2F41", "btnS2F49" })
			{
				sim.Click(button);
				Form f = Application.OpenForms[Application.OpenForms.Count - 1];
				Assert.Equal(new[] { "!! ｷｬﾘｱが登録されていません。" }, FormDriver.AnswerBoxes(() => FormDriver.Click(f, "btnSend")));
			}
			Assert.DoesNotContain("S2F", sim.NewEngineLog());
			sim.Click("btnStop");
		});
	}

	[Fact]
	public void CarrierActionS3F17IsBuiltAndSent()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formS3F17 f = sim.Open<formS3F17>("btnS3F17");
			FormDriver.Click(f, "btnSend");
			Assert.Contains(" !! no data setting", sim.NewLog());
			FormDriver.Click(f, "btnSetAll");
			Assert.Equal(11, FormDriver.Get<ListBox>(f, "lstAttr").Items.Count);
			FormDriver.Click(f, "btnAdd");
			Assert.Contains("  !! all attr set already", sim.NewLog());
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  S3F17 send_wait() ei = 0", sim.NewLog());
			Assert.Contains("S3F17 ", sim.NewEngineLog());

			Sim.Pick(f, "cbAction", "CancelCarrierOut");
			FormDriver.Click(f, "btnInit");
			FormDriver.Click(f, "btnSend");
			Assert.Contains("caction=\"CancelCarrierOut\"", sim.NewEngineLog());

			FormDriver.Get<ComboBox>(f, "cbInterval").SelectedIndex = 3;
			TextBox count = FormDriver.Get<TextBox>(f, "txtCount");
			FormDriver.Click(f, "btnCont");
			Assert.True(FormDriver.PumpUntil(() => int.Parse(count.Text) >= 2, 5000), "block mode sends again");
			FormDriver.Click(f, "btnCont");
		});
	}

	[Fact]
	public void PortControlSendsS3F25S3F27AndS3F23()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formPort f = sim.Open<formPort>("btnPort");
			FormDriver.Click(f, "btnSetAll");
			Assert.Equal(3, FormDriver.Get<ListBox>(f, "lstPara").Items.Count);
			FormDriver.Click(f, "btnSend");
			Assert.Contains(" s3f25_info.send_s3f25() ei = 0", sim.NewLog());
			sim.WaitLog(" ! callback_s3f25() callback end_status = 0");
			FormDriver.Click(f, "btnAddAllPort");
			FormDriver.Click(f, "btnSendA");
			Assert.Contains(" s3f27_info.send_s3f27() ei = 0", sim.NewLog());
			sim.WaitLog(" ! send_s3f27() callback() end_status = 0");
			FormDriver.Click(f, "btnGSetAll");
			FormDriver.Click(f, "btnGSend");
			Assert.Contains("  S3F23 send_wait() ei = 0", sim.NewLog());
			string eng = sim.NewEngineLog();
			Assert.Contains("S3F25 ", eng);
			Assert.Contains("S3F27 ", eng);
			Assert.Contains("S3F23 {portgrpaction=", eng);
		});
	}

	[Fact]
	public void PrimaryMessageInEitherSendMode()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formSendReq f = sim.Open<formSendReq>("btnMsgSend");
			Sim.Type(f, "txtStream", "1");
			Sim.Type(f, "txtFunction", "1");
			FormDriver.Get<CheckBox>(f, "chkWbit").Checked = true;
			sim.SendMode(1);
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  S1F1 W=1 send", sim.NewLog());
			Assert.Contains("  GemSendPrimary() send_wait ei = 0", sim.NewLog());
			Assert.Contains("  reply S1F2", sim.NewLog());
			Assert.Contains("S1F1 W=1", sim.NewEngineLog());

			sim.Mark();
			sim.SendMode(0);
			FormDriver.Click(f, "btnSend");
			Assert.Contains("  GemSendPrimary() ei = 0", sim.NewLog());
			sim.WaitLog("  ! send primary callback() end_status = 0");
			sim.WaitLog("  reply S1F2");
			sim.SendMode(1);
		});
	}

	[Fact]
	public void TraceDefinitionS2F23IsSentAfterConfirmation()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formTRACE f = sim.Open<formTRACE>("btnTrace");
			FormDriver.Click(f, "btn_AllSet");
			Sim.Yes(() => FormDriver.Click(f, "btnS2F23"));
			Assert.Contains("  send_S2F23 send_TIA() ei = 0", sim.NewLog());
			Assert.Contains("S2F23 {trid=\"TR001\"", sim.NewEngineLog());
		});
	}

	[Fact]
	public void LimitDefinitionS2F45IsSentForTheListedVariables()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			formLIMIT f = sim.Open<formLIMIT>("btnLimit");
			Sim.Pick(f, "cbId", "ChamberTemp");
			FormDriver.Click(f, "btnReset");
			FormDriver.Click(f, "btnAdd");
			FormDriver.Click(f, "btnS2F45");
			Assert.Contains("  S2F45 send_wait() ei = 0", sim.NewLog());
			Assert.Contains("S2F45 {count=1 limit_list=[{vid=9003", sim.NewEngineLog());
			Assert.Contains("-> S2F46 VLAACK=0", sim.NewEngineLog());
		});
	}
}
