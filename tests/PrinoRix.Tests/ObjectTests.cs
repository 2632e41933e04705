using System;
using System.Linq;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>The named objects: process programs, recipes, carriers, substrates, process and control jobs.</summary>
[Collection("engine")]
public class ObjectTests
{
	readonly Sim sim;
	public ObjectTests(Sim s) { sim = s; }

	/// <summary>
	/// Allocates id through the window's ID dialog, fills the window and sets the object, reads it
	/// back into the log, then deletes it; each step's log line ends with its result.
	/// </summary>
	void AllocSetGetDelete(Form f, string id, Action fill, string alloc, string set, string get, string delete, params string[] shown)
	{
		ComboBox ids = FormDriver.Get<ComboBox>(f, "cbId");
		Sim.EnterId(id, () => FormDriver.Click(f, "btnAlloc"));
		Assert.Contains(alloc, sim.NewLog());
		Assert.Equal(id, ids.Text);

		fill();
		FormDriver.Click(f, "btnSetInfo");
		Assert.Contains(set, sim.NewLog());

		sim.MarkLog();
		ids.SelectedIndex = 0;
		ids.SelectedIndex = ids.Items.IndexOf(id);
		FormDriver.Click(f, "btnGetInfo");
		string log = sim.NewLog();
		Assert.Contains(get, log);
		foreach (string s in shown)
		{
			Assert.Contains(s, log);
		}

		FormDriver.Click(f, "btnDelIno");
		Assert.Contains(delete, sim.NewLog());
		Assert.DoesNotContain(id, ids.Items.Cast<object>());
	}

	/// <summary>With a typed ID that is not in the list, Set, Get and Delete do nothing.</summary>
	void NoIdSelected(Form f)
	{
		FormDriver.Get<ComboBox>(f, "cbId").SelectedIndex = -1;
		sim.MarkLog();
		foreach (string b in new[] { "btnSetInfo", "btnGetInfo", "btnDelIno" }) FormDriver.Click(f, b);
		Assert.DoesNotContain("ei=", sim.NewLog());
	}

	[Fact]
	public void ProcessProgramIsAllocatedSetReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formPP f = sim.Open<formPP>("btnPp");
			AllocSetGetDelete(f, "PPTEST", () => Sim.Type(f, "txtPpbody", "pp body test"),
				"pp_class.alloc_id() ei = 0", "pp_class.set()  ei=0", "pp_class.get() ei = 0", "pp_class.delete() ei = 0",
				"    ppid    = PPTEST", "    ppbody  = pp body test");
		});
	}

	[Fact]
	public void RecipeIsAllocatedSetReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formRCP f = sim.Open<formRCP>("btnRcp");
			AllocSetGetDelete(f, "RCPTEST", () => { Sim.Type(f, "txtRcpBody", "rcp body test"); Sim.Type(f, "txtParaN1", "TEMP"); Sim.Type(f, "txtParaV1", "150"); },
				"rcp_class.alloc_id() ei = 0", "rcp_class.set() ei=0", "rcp_class.get() ei=0", "rcp_class.delete() ei=0",
				"    id        = RCPTEST", "    rcpbody   = rcp body test", "attr name  = TEMP", "        attr value = 150");
			NoIdSelected(f);
		});
	}

	[Fact]
	public void CarrierIsAllocatedSetReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formCAR f = sim.Open<formCAR>("btnCar");
			AllocSetGetDelete(f, "CARTEST", () => { Sim.Type(f, "txtUsage", "DUMMY"); Sim.Type(f, "txtLocation", "LP2"); Sim.Type(f, "txtSlotCount", "5"); },
				"obj_info.alloc_id() ei = 0", "obj_info.set() ei=0", "obj_info.get() carid = CARTEST ei=0", "obj_info.delete() ei=0",
				"    carid      = CARTEST", "    usage      = DUMMY", "    location   = LP2", "    slot count = 5");
		});
	}

	[Fact]
	public void SubstrateIsAllocatedSetReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formSUBST f = sim.Open<formSUBST>("btnSubst");
			AllocSetGetDelete(f, "SUBSTTEST", () => { Sim.Type(f, "txtAcqID", "ACQ-9"); Sim.Type(f, "txtLotId", "LOT-9"); },
				"obj_info.alloc_id() ei = 0", "obj_info.set() ei=0", "obj_info.get() ei=0", "obj_info.delete() ei=0",
				"   acquired_id     = ACQ-9", "   lot_id          = LOT-9");
		});
	}

	[Fact]
	public void ProcessJobIsAllocatedSetReadAndDeletedAndNeedsItsCarriers()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formPRJ f = sim.Open<formPRJ>("btnPrj");
			AllocSetGetDelete(f, "PRJTEST", () => {
					Sim.Type(f, "txtCarCount", "2");
					FormDriver.Click(f, "btnSetInfo");
					Assert.Contains(" !! carrier not set", sim.NewLog());
					FormDriver.Get<ComboBox>(f, "cbMF").SelectedIndex = 1;
					Sim.Type(f, "txtMidCount", "26");
					FormDriver.Click(f, "btnSetInfo");
					Assert.Contains(" !! material not set", sim.NewLog());
					FormDriver.Get<ComboBox>(f, "cbMF").SelectedIndex = 0;
					Sim.Type(f, "txtCarCount", "1");
					Sim.Pick(f, "cbRcpid", "RCPID_00");
				},
				"obj_info.alloc_id() ei = 0", "obj_info.set()  ei=0", "obj_info.get() ei=0", "obj_info.delete() ei=0",
				"    prjid          = PRJTEST", "    rcpid          = RCPID_00", "       0. CARID_00");
			NoIdSelected(f);

		});
	}

	[Fact]
	public void ControlJobIsAllocatedSetReadAndDeleted()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formCJ f = sim.Open<formCJ>("btnCj");
			AllocSetGetDelete(f, "CJTEST", () => Sim.Type(f, "txtObjspec", "equipment-test"),
				"obj_info.alloc_id() ei = 0", "obj_info.set() ei=0", "obj_info.get() ei=0", "obj_info.delete() ei=0",
				"    objspec    = equipment-test", "    objid      = CJTEST");
		});
	}
}
