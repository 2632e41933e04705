using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using PrinoRix;
using Xunit;

/// <summary>
/// Float variables, minimums, list items, the S2F47 reply, process jobs of carriers and of
/// material ids, and the HSMS log monitor, as a new user meets them with the sample definitions.
/// </summary>
[Collection("engine")]
public class LimitAndJobTests
{
	readonly Sim sim;
	public LimitAndJobTests(Sim s) { sim = s; }

	[Fact]
	public void FloatVariableIsReadAfterASet()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formV f = sim.Open<formV>("btnV");
			Sim.Pick(f, "cbId", "LimitValue");
			Sim.Type(f, "txtVal", "2.5");
			FormDriver.Click(f, "btnSetVal");
			sim.MarkLog();
			FormDriver.Click(f, "btnGetVal");
			string log = sim.NewLog();
			Assert.Contains("    value   = 2.5", log);
			Assert.DoesNotContain("!!", log);
		});
	}

	[Fact]
	public void MinimumOfAConstantIsShown()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formEC f = sim.Open<formEC>("btnEc");
			Sim.Pick(f, "cbId", "T3Timeout");
			sim.MarkLog();
			FormDriver.Click(f, "btnGetMin");
			Assert.Contains("    min     = 1\n", sim.NewLog());
		});
	}

	[Fact]
	public void ListOfTheWindowsItemsIsRead()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formV f = sim.Open<formV>("btnV");
			Sim.Pick(f, "cbId", "PortList");
			FormDriver.Click(f, "btnVidListSize");
			FormDriver.Click(f, "btnSetListAll");
			Assert.Contains("set_L_VidList() OK", sim.NewLog());
			sim.MarkLog();
			FormDriver.Click(f, "btnGetVal");
			string log = sim.NewLog();
			Assert.Contains("ListItem7", log);
			Assert.DoesNotContain("invalid id", log);
		});
	}

	[Fact]
	public void LimitReplyHoldsEachLimitOnce()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			sim.SendMode(1);
			formLIMIT f = sim.Open<formLIMIT>("btnLimit");
			Sim.Pick(f, "cbId", "ChamberTemp");
			FormDriver.Click(f, "btnReset");
			FormDriver.Click(f, "btnAdd");
			FormDriver.Click(f, "btnS2F47");
			string log = sim.NewLog();
			Assert.Contains("  S2F47 send_wait() ei = 0", log);
			Assert.Contains("limitid count  = 2", log);
		});
	}

	[Fact]
	public void ProcessJobOfCarriersStoresEachOnceAndSendsItWhole()
	{
		sim.Run(() => {
			sim.Ready(Sim.HOST);
			sim.SendMode(1);
			formCAR car = sim.Open<formCAR>("btnCar");
			Sim.EnterId("CARID_B1", () => FormDriver.Click(car, "btnAlloc"));
			Sim.Type(car, "txtUsage", "DUMMY");
			Sim.Type(car, "txtLocation", "LP2");
			FormDriver.Click(car, "btnSetInfo");
			formPRJ f = sim.Open<formPRJ>("btnPrj");
			Sim.EnterId("PRJCARS", () => FormDriver.Click(f, "btnAlloc"));
			Sim.Type(f, "txtCarCount", "2");
			Sim.Pick(f, "cbRcpid", "RCPID_00");
			FormDriver.Click(f, "btnSetInfo");
			string log = sim.NewLog();
			Assert.Contains("    carid_count    = 2", log);
			Assert.Contains("       1. CARID_B1", log);
			sim.Mark();
			FormDriver.Click(f, "btnS16F11");
			string eng = sim.WaitLog("-> S16F12", true);
			Assert.Contains("car_count=2 car_list=[{carid=\"CARID_00\"", eng);
			Assert.Contains("usage=\"DUMMY\" map_status=0 id_status=0 acc_status=0 location=\"LP2\"", eng);
			Assert.Contains("rcpbody=\"rcp body 00\"", eng);
			FormDriver.Click(f, "btnDelIno");
			FormDriver.Click(car, "btnDelIno");
		});
	}

	[Fact]
	public void ProcessJobOfMaterialIdsStoresThem()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			formPRJ f = sim.Open<formPRJ>("btnPrj");
			Sim.EnterId("PRJMIDS", () => FormDriver.Click(f, "btnAlloc"));
			FormDriver.Get<ComboBox>(f, "cbMF").SelectedIndex = 1;
			Sim.Type(f, "txtMidCount", "3");
			Sim.Pick(f, "cbRcpid", "RCPID_00");
			FormDriver.Click(f, "btnSetInfo");
			string log = sim.NewLog();
			Assert.Contains("    mid_count      = 3", log);
			Assert.Contains("       2. MID-2", log);
			FormDriver.Click(f, "btnDelIno");
		});
	}

	/// <summary>
	/// The logmon2.exe processes this process has started, by id (Mono names a program it runs
	/// after itself, so GetProcessesByName does not find them).
	/// </summary>
	static List<Process> LogMonitors()
	{
		string me = Process.GetCurrentProcess().Id.ToString();
		return Process.GetProcesses().Where(p => {
			try
			{
				string stat = File.ReadAllText("/proc/" + p.Id + "/stat");
				return stat.Substring(stat.LastIndexOf(')') + 2).Split(' ')[1] == me
					&& File.ReadAllText("/proc/" + p.Id + "/cmdline").Contains("logmon2.exe");
			}
			catch (IOException)
			{
				return false;
			}
		}).ToList();
	}

	[Fact]
	public void HsmsLogMonitorStartsWithTheLocalAddress()
	{
		sim.Run(() => {
			sim.Ready(Sim.EQUIP);
			try
			{
				sim.Click("btnHSMSMon");
				string log = sim.NewLog();
				Assert.Contains(" ! logmon2.exeを起動しました。", log);
				string ip = log.Substring(log.IndexOf("    ip = ") + 9).Split('\n')[0];
				FormDriver.PumpUntil(() => LogMonitors().Count > 0, 3000);
				Process p = Assert.Single(LogMonitors());
				Assert.EndsWith("logmon2.exe\0" + ip + "\0", File.ReadAllText("/proc/" + p.Id + "/cmdline"));
			}
			finally
			{
				foreach (Process p in LogMonitors())
				{
					p.Kill();
				}
			}
		});
	}
}
