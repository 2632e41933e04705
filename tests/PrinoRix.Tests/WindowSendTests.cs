using System;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The request messages the data windows send (blocking mode), each ending in the stand-in's reply line.</summary>
[Collection("engine")]
public class WindowSendTests
{
	readonly Sim sim;
	public WindowSendTests(Sim s) { sim = s; }

	/// <summary>Opens the window, clicks the buttons in order and expects each message with its reply in the stand-in's log.</summary>
	void Sends(string open, string[] clicks, params string[] messages)
	{
		Sends(open, null, clicks, messages);
	}

	void Sends(string open, Action<Form> setup, string[] clicks, params string[] messages)
	{
		sim.Click(open);
		Form f = Application.OpenForms[Application.OpenForms.Count - 1];
		setup?.Invoke(f);
		sim.Mark();
		foreach (string b in clicks)
		{
			FormDriver.Click(f, b);
		}
		FormDriver.PumpUntil(() => messages.All(m => Regex.IsMatch(sim.NewEngineLog(), m + " .*-> ")), 3000);
		string eng = sim.NewEngineLog();
		foreach (string m in messages)
		{
			Assert.True(Regex.IsMatch(eng, "EQ0 " + m + " .*-> "), open + ": " + m + "\n" + eng);
		}
		Assert.DoesNotContain("not sent", eng);
		Sim.Pump(300);
		f.Close();
	}

	[Fact]
	public void HostWindowsSendTheirRequests()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			Sends("btnCe", new[] { "btnS2F37", "btnS6F15", "btnS2F35AllSend" }, "S2F37", "S6F15", "S2F35");
			Sends("btnAl", new[] { "btnS5F3", "btnAdd", "btnS5F5" }, "S5F3", "S5F5");
			Sends("btnRp", f => { FormDriver.Get<ComboBox>(f, "cbId").SelectedIndex = -1; FormDriver.Click(f, "btnS6F19"); FormDriver.Get<ComboBox>(f, "cbId").SelectedIndex = 0; }, new[] { "btnS6F19", "btnS2F33AllSend" }, "S6F19", "S2F33");
			Sends("btnEc", new[] { "btnAdd", "btnS2F13", "btnS2F15", "btnS2F29" }, "S2F13", "S2F15", "S2F29");
			Sends("btnPp", new[] { "btnSendS7F1", "btnSendS7F3", "btnSendS7F5", "btnAdd", "btnSendS7F17", "btnSendS7F19" }, "S7F1", "S7F3_Ext", "S7F5", "S7F17", "S7F19");
			Sends("btnRcp", f => { Sim.Type(f, "txtSecCode", ""); FormDriver.Click(f, "btnS15F17"); Sim.Type(f, "txtSecCode", "1"); }, new[] { "btnS15F3", "btnS15F7", "btnS15F9", "btnS15F13", "btnS15F17" }, "S15F3", "S15F7", "S15F9", "S15F13", "S15F17");
			Sends("btnPrj", new[] { "btnS16F19", "btnS16F21" }, "S16F19", "S16F21");
			Sends("btnSpool", new[] { "btnS2F43", "btnS6F23" }, "S2F43", "S6F23");
			Sends("btnTermMsg", new[] { "btnAdd", "btnSendS10F3", "btnSendS10F5" }, "S10F3", "S10F5");
		});
	
	}

	[Fact]
	public void JobAndFormattedProgramWindowsSendTheirRequestsForANewObject()
	{
		Action<Form> newJob = f => {
			Sim.EnterId(f.GetType().Name.Substring(4) + "H", () => FormDriver.Click(f, "btnAlloc"));
			FormDriver.Click(f, "btnSetInfo");
		};
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			Sends("btnPrj", newJob, new[] { "btnS16F5", "btnS16F11", "btnS16F15", "btnS16F17" }, "S16F5", "S16F11", "S16F15", "S16F17");
			Sends("btnCj", newJob, new[] { "btnS14F9", "btnS14F11", "btnS16F27" }, "S14F9", "S14F11", "S16F27");
			Sends("btnFpp", newJob, new[] { "btnS7F23", "btnS7F25" }, "S7F23Ext", "S7F25");
		});
	}
}
