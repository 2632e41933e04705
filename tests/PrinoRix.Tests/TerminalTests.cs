using PrinoRix;
using Xunit;

/// <summary>The terminal message window formS10F1 on the equipment side.</summary>
[Collection("engine")]
public class TerminalTests
{
	readonly Sim sim;
	public TerminalTests(Sim s) { sim = s; }

	[Fact]
	public void TerminalMessageS10F1IsSent()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formS10F1 f = sim.Open<formS10F1>("btnTermMsg");
			Sim.Type(f, "txtMsg", "hello host");
			FormDriver.Click(f, "btnSendS10F1");
			string log = sim.NewLog();
			Assert.Contains("  S10F1 send_wait() ei = 0", log);
			Assert.Contains("    [text] = hello host", log);
			Assert.Contains("S10F1 ", sim.NewEngineLog());
			Assert.Contains("hello host", sim.NewEngineLog());
		});
	}
}
