using System;
using System.IO;
using System.Runtime.InteropServices;
using ObdeLia;
using Xunit;

/// <summary>Values of each format, on an equipment of their own, the attributes that replies carry, and a carrier's states.</summary>
[Collection("engine")]
public class ValueTests
{
	const int EQ2 = 2;
	static DshEquipment eq2;

	public ValueTests(EngineFixture fx)
	{
		if (eq2 != null) return;
		string cnf = Path.Combine(Environment.GetEnvironmentVariable("DSHGEM_ROOT"), "dshgemlib-64", "cnf", "formats.cnf");
		File.WriteAllLines(cnf, new[] {
			"EC 100 Flag  BOOL 1 - - - - 0", "EC 101 Big  U8 1 - 0 10 0 0",
			"DV 200 DFlag BOOL 1 - - - - 0", "DV 201 DBig U8 1 - 0 10 0 0",
			"V 300 Only U4 1 - - - - 42", "RP 30 OnlyReport 300",
			"EC 102 Name A 8 - - - - abc", "DV 202 DName A 8 - - - - abc" });
		eq2 = new DshEquipment(EQ2, @"\dshgemlib-64\cnf\formats.cnf", 0);
		Assert.Equal(0, eq2.start(""));
	}

	[Fact]
	public void BooleanAndU8ValuesAreCheckedAndSetInTheirOwnFormat()
	{
		ulong u8 = 0;
		DshEC ec = new DshEC(EQ2, 100);
		Assert.Equal(0, ec.check_value(true));
		ec = new DshEC(EQ2, 101);
		Assert.Equal(0, ec.check_value((ulong)5));
		Assert.Equal(0, ec.set_value((ulong)7));
		ec.get_value(ref u8);
		Assert.Equal(7UL, u8);

		DshDV dv = new DshDV(EQ2, 200);
		Assert.Equal(0, dv.check_value(true));
		dv = new DshDV(EQ2, 201);
		Assert.Equal(0, dv.check_value((ulong)5));
		Assert.Equal(0, dv.set_value((ulong)7));
		dv.get_value(ref u8);
		Assert.Equal(7UL, u8);
	}

	[Fact]
	public void TextIsCheckedAtItsOwnLengthNotTheHeldValues()
	{
		Assert.Equal(0, new DshEC(EQ2, 102).check_value("abcdefgh"));
		Assert.Equal(-1, new DshEC(EQ2, 102).check_value("abcdefghi"));
		Assert.Equal(0, new DshDV(EQ2, 202).check_value("abcdefgh"));
		Assert.Equal(-1, new DshDV(EQ2, 202).check_value("abcdefghi"));
	}

	[Fact]
	public void ReportContentReadsTheVariablesOfItsOwnEquipment()
	{
		PrilavelRpContent rp = new PrilavelRpContent(EQ2, 30);
		Assert.Equal(1, rp.count);
		Assert.Equal(new DshV(EQ2, 300).format, rp.v_list[0].format);
		Assert.Equal(42, Marshal.ReadInt32(rp.v_list[0].value));
	}

	[Fact]
	public void RecipeAttributesReachTheCaller()
	{
		DshRecipe rcp = new DshRecipe(EQ2, "RCP1");
		rcp.add_attr("TEMP", "150");
		string name = "";
		int format = 0, size = 0;
		IntPtr value = IntPtr.Zero;
		Assert.Equal(0, rcp.get_attr(0, ref name, ref format, ref size, ref value));
		Assert.Equal("TEMP", name);
		Assert.Equal("150", Marshal.PtrToStringAnsi(value));

		RecipeSectionResponse rsp = new RecipeSectionResponse();
		rsp.set_m_secnm("MAIN");
		foreach (string n in new[] { "A", "B", "C" })
		{
			Assert.Equal(0, rsp.add_m_secnm_attr(n, format, size, value));
		}
		Assert.Equal(3, rsp.m_secnm.attr_count);
	}

	[Fact]
	public void CarrierStateAndAccessStatusAreSetApart()
	{
		DshCar car = new DshCar(EQ2);
		Assert.True(car.alloc_id("CAR1") >= 0);
		Assert.Equal(0, car.set_acc_status(1));
		Assert.Equal(0, car.set_state(2));
		Assert.Equal(0, car.get("CAR1"));
		Assert.Equal(new[] { 2, 1 }, new[] { car.state, car.acc_status });
	}
}
