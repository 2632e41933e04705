using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The variable windows: formV (all), formDV, formEC, formSV.</summary>
[Collection("engine")]
public class VariableTests
{
	readonly Sim sim;
	public VariableTests(Sim s) { sim = s; }

	static void Select(Form f, string name)
	{
		ComboBox id = FormDriver.Get<ComboBox>(f, "cbId");
		id.SelectedIndex = id.Items.IndexOf(name);
		Assert.True(id.SelectedIndex >= 0, name);
	}

	/// <summary>Sets value of name and reads it back (the combo's refresh and 変数値取得); then, where the window checks it, the refusal without a selection.</summary>
	void SetRead(Form f, string name, string value, string noSelection)
	{
		TextBox val = FormDriver.Get<TextBox>(f, "txtVal");
		Select(f, name);
		val.Text = value;
		FormDriver.Click(f, "btnSetVal");
		Assert.Contains("  set OK", sim.NewLog());
		val.Text = "";
		FormDriver.Get<ComboBox>(f, "cbId").SelectedIndex = 0;
		Select(f, name);
		Assert.Equal(value, val.Text);
		sim.MarkLog();
		FormDriver.Click(f, "btnGetVal");
		Assert.Contains("    value   = " + value, sim.NewLog());

		if (noSelection == null)
		{
			return;
		}
		FormDriver.Get<ComboBox>(f, "cbId").SelectedIndex = -1;
		sim.MarkLog();
		FormDriver.Click(f, "btnGetName");
		Assert.Contains(noSelection, sim.NewLog());
	}

	[Fact]
	public void AllVariablesWindowSetsAndReadsAValue()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			SetRead(sim.Open<formV>("btnV"), "ProcessTime", "120", "!! vid invalid");
		});
	}

	[Fact]
	public void DataVariableWindowSetsAndReadsAValue()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formDV f = sim.Open<formDV>("btnDv");
			SetRead(f, "ProcessTime", "300", null);

			// The window has 8 VIDs to put into a list, whatever size the list is given.
			Select(f, "WaferList");
			Sim.Type(f, "txtListSize", "10");
			FormDriver.Click(f, "btnVidListSize");
			Sim.Type(f, "txtVidCount", "9");
			sim.MarkLog();
			FormDriver.Click(f, "btnSetListOne");
			FormDriver.Click(f, "btnSetListAll");
			Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(sim.NewLog(), "error  count=9").Count);
		});
	}

	[Fact]
	public void EquipmentConstantWindowSetsAndReadsAValue()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			SetRead(sim.Open<formEC>("btnEc"), "T3Timeout", "90", null);
			Assert.Contains("GemSetEcVal ecid=10 value=90", sim.NewEngineLog());
		});
	}

	[Fact]
	public void StatusVariableWindowSetsAndReadsAValue()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			SetRead(sim.Open<formSV>("btnSv"), "ControlState", "4", "!! svid invalid");
		});
	}

	[Fact]
	public void ValueCheckTellsBelowAboveAndWithinTheLimits()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			foreach (var (button, name, low, inside, high) in new[] {
				("btnV", "ProcessTime", "0", "60", "3601"), ("btnDv", "ProcessTime", "0", "60", "3601"), ("btnEc", "T3Timeout", "0", "45", "121") })
			{
				sim.Click(button);
				Form f = Application.OpenForms[Application.OpenForms.Count - 1];
				Select(f, name);
				foreach (var (text, result) in new[] { (low, "min < val"), (high, "val > max"), (inside, "min >= val <= max") })
				{
					sim.MarkLog();
					FormDriver.Get<TextBox>(f, "txtVal").Text = text;
					FormDriver.Click(f, "btnCheckVal");
					Assert.Contains(result, sim.NewLog());
				}
			}
		});
	}
}
