using System.Linq;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>Traces (formTRACE), variable limits (formLIMIT) and spooling (formSPOOL).</summary>
[Collection("engine")]
public class SettingTests
{
	readonly Sim sim;
	public SettingTests(Sim s) { sim = s; }

	[Fact]
	public void TraceIsAllocatedSetReadEnabledAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formTRACE f = sim.Open<formTRACE>("btnTrace");
			Sim.EnterId("TRTEST", () => FormDriver.Click(f, "btnAlloc"));
			Assert.Contains("trace_class.alloc_id() ei = 0", sim.NewLog());
			Assert.Equal("TRTEST", FormDriver.Get<ComboBox>(f, "cbId").Text);
			foreach (string sv in new[] { "ControlState", "CtrlJobState" })
			{
				Sim.Pick(f, "cbSvId", sv);
				FormDriver.Click(f, "btnAddSvid");
			}
			Sim.Type(f, "txtDsper", "500");
			Sim.Type(f, "txtTotSmp", "6");
			Sim.Type(f, "txtRepgsz", "2");
			Sim.Type(f, "txtSvCount", "2");
			FormDriver.Click(f, "btnSet");
			Assert.Contains("trace_class.set()  ei=0", sim.NewLog());

			sim.MarkLog();
			FormDriver.Click(f, "btnGet");
			string log = sim.NewLog();
			Assert.Contains("trace_class.get() ei = 0", log);
			Assert.Contains("    dsper        = 00000500", log);
			Assert.Contains("    total_sample = 6", log);
			Assert.Contains("    svid_count   = 2", log);

			FormDriver.Click(f, "btnEnable");
			Assert.Contains("trace_class.enable() ei = 0", sim.NewLog());
			Assert.Contains("trace TRTEST enabled", sim.NewEngineLog());

			Sim.Type(f, "txtSvCount", "3");
			FormDriver.Click(f, "btnSet");
			Assert.Contains(" !!-2 設定した情報を確認してください。 x=5", sim.NewLog());
			Sim.Type(f, "txtRepgsz", " ");
			FormDriver.Click(f, "btnSet");
			Assert.Contains(" !!-1  設定した情報を確認してください。", sim.NewLog());
			sim.MarkLog();
			Sim.Type(f, "txtRepgsz", "abc");
			FormDriver.Click(f, "btnSet");
			Assert.Contains(" !!-1  設定した情報を確認してください。", sim.NewLog());

			Sim.EnterId("TRTEST2", () => FormDriver.Click(f, "btnAlloc"));
			FormDriver.Click(f, "btnDel");
			FormDriver.Click(f, "btnGet");
			Assert.Contains("trace_class.get() ei = 0", sim.NewLog());
			Assert.Equal("TRTEST", FormDriver.Get<ComboBox>(f, "cbId").Text);

			FormDriver.Click(f, "btnDel");
			Assert.Contains("trace_class.delete() ei = 0", sim.NewLog());
			FormDriver.Click(f, "btnGetList");
			FormDriver.Click(f, "btnDel");
			sim.MarkLog();
			foreach (string b in new[] { "btnGet", "btnSet", "btnDel" }) FormDriver.Click(f, b);
			Assert.Empty(FormDriver.Get<ComboBox>(f, "cbId").Items);
			Assert.DoesNotContain("trace_class", sim.NewLog());
		});
	}

	[Fact]
	public void LimitIsSetShownOnSelectionReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formLIMIT f = sim.Open<formLIMIT>("btnLimit");
			ComboBox count = FormDriver.Get<ComboBox>(f, "cbCount");
			TextBox id = FormDriver.Get<TextBox[]>(f, "txtIdList")[0], upper = FormDriver.Get<TextBox[]>(f, "txtUppList")[0];
			Sim.Pick(f, "cbId", "ProcessTime");
			count.SelectedIndex = 0;
			FormDriver.Click(f, "btnSetVLimit");
			Assert.Contains("  !! set error", sim.NewLog());
			count.SelectedIndex = 4;
			sim.MarkLog();
			FormDriver.Click(f, "btnSetVLimit");
			Assert.Contains("  !! set error", sim.NewLog());

			count.SelectedIndex = 1;
			id.Text = "7";
			upper.Text = "3000";
			FormDriver.Get<TextBox[]>(f, "txtLowList")[0].Text = "2000";
			FormDriver.Click(f, "btnSetVLimit");
			Assert.Contains(" obj_info.set() ei = 0", sim.NewLog());

			Sim.Pick(f, "cbId", "WaferID");
			Sim.Pick(f, "cbId", "ProcessTime");
			Assert.Equal(1, count.SelectedIndex);
			Assert.Equal(new[] { "7", "3000" }, new[] { id.Text, upper.Text });
			sim.MarkLog();
			FormDriver.Click(f, "btnGetVLimt");
			Assert.Contains("  ojb_info.get() ei = 0", sim.NewLog());

			FormDriver.Click(f, "btnDeVLimit");
			Assert.Contains("  obj_info.delete() ei = 0", sim.NewLog());
			Sim.Pick(f, "cbId", "WaferID");
			Sim.Pick(f, "cbId", "ProcessTime");
			Assert.Equal(0, count.SelectedIndex);
		});
	}

	[Fact]
	public void SpoolFunctionsOfAStreamAreSetReadAndReset()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formSPOOL f = sim.Open<formSPOOL>("btnSpool");
			ListBox funcs = FormDriver.Get<ListBox>(f, "lstFunction");
			Sim.Pick(f, "cbStream", "6");
			FormDriver.Click(f, "btnErase");
			foreach (string fn in new[] { "3", "9" })
			{
				Sim.Pick(f, "cbFunction", fn);
				FormDriver.Click(f, "btnAdd");
			}
			FormDriver.Click(f, "btnSet");
			Assert.Contains("  req_class.set() OK", sim.NewLog());

			FormDriver.Click(f, "btnErase");
			Assert.Empty(funcs.Items);
			sim.MarkLog();
			FormDriver.Click(f, "btnGet");
			string log = sim.NewLog();
			Assert.Contains("  req_class.get() OK", log);
			Assert.Contains("    f count   = 2", log);
			Assert.Equal(new[] { "3", "9" }, funcs.Items.Cast<string>());

			FormDriver.Click(f, "btnReset");
			Assert.Contains("  req_class.reset() S=6", sim.NewLog());
			sim.MarkLog();
			FormDriver.Click(f, "btnGet");
			Assert.Contains("    f count   = 0", sim.NewLog());
			Assert.Empty(funcs.Items);

			for (int i = 0; i < 17; i++) FormDriver.Click(f, "btnAdd");
			Assert.Contains("  !! function list full S=6", sim.NewLog());
			Assert.Equal(16, funcs.Items.Count);

			FormDriver.Click(f, "btnSetAll");
			FormDriver.Click(f, "btnErase");
			sim.MarkLog();
			FormDriver.Click(f, "btnGet");
			Assert.Contains("    f count   = 16", sim.NewLog());
			FormDriver.Click(f, "btnReset");
		});
	}
}
