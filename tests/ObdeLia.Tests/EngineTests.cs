using System;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;
using ObdeLia;
using Xunit;

/// <summary>
/// The engine stand-in reads its files under DSHGEM_ROOT: a copy of stubs/data, made once. Equipment 0
/// is started and communicating for every test of the collection.
/// </summary>
public class EngineFixture : IDisposable
{
	public const int EQ = 0;
	public readonly DshEngine engine = new DshEngine(4, @"c:\dshgemlib-64\cnf\comm_eq.def");
	public readonly DshEquipment eq = new DshEquipment(EQ, @"\dshgemlib-64\cnf\equip00.cnf", 0);
	readonly string root = Path.Combine(Path.GetTempPath(), "obdelia-tests-" + Guid.NewGuid().ToString("N"));

	public EngineFixture()
	{
		string dir = AppDomain.CurrentDomain.BaseDirectory;
		while (!Directory.Exists(Path.Combine(dir, "stubs", "data"))) dir = Path.GetDirectoryName(dir.TrimEnd(Path.DirectorySeparatorChar));
		Copy(Path.Combine(dir, "stubs", "data"), root);
		Environment.SetEnvironmentVariable("DSHGEM_ROOT", root);
		Assert.Equal(0, engine.start());
		Assert.Equal(0, eq.start(""));
		Assert.Equal(0, eq.enable(null, 0));
	}

	static void Copy(string from, string to)
	{
		Directory.CreateDirectory(to);
		foreach (string f in Directory.GetFiles(from)) File.Copy(f, Path.Combine(to, Path.GetFileName(f)));
		foreach (string d in Directory.GetDirectories(from)) Copy(d, Path.Combine(to, Path.GetFileName(d)));
	}

	public void Dispose()
	{
		eq.stop();
		engine.stop();
		Directory.Delete(root, true);
	}
}

[CollectionDefinition("engine")]
public class EngineCollection : ICollectionFixture<EngineFixture> { }

/// <summary>Starting and stopping the engine and an equipment session.</summary>
[Collection("engine")]
public class StartStopTests
{
	readonly EngineFixture fx;
	public StartStopTests(EngineFixture fx) { this.fx = fx; }

	[Fact]
	public void EngineStartsOnce()
	{
		Assert.Equal(-1, fx.engine.start());
	}

	[Fact]
	public void EquipmentStartAndStopAreRefusedOutOfTurn()
	{
		Assert.True(new DshEquipment(1, @"\dshgemlib-64\cnf\missing.cnf", 0).start("") < 0);
		DshEquipment eq = new DshEquipment(1, @"\dshgemlib-64\cnf\equip01.cnf", 0);
		Assert.Equal(-1, eq.stop());
		Assert.Equal(0, eq.start(""));
		Assert.Equal(-1, eq.start(""));
		Assert.Equal(0, eq.stop());
	}
}

/// <summary>A non-blocking send hands the caller's own objects to its completion callback.</summary>
[Collection("engine")]
public class AsyncSendTests
{
	public AsyncSendTests(EngineFixture fx) { }

	[Fact]
	public void CallbackFillsTheCallersResponse()
	{
		PrilavelV_ValueList mine = new PrilavelV_ValueList();
		PrilavelV_ValueList got = null;
		uint upara = 0;
		int status = -1;
		ManualResetEvent done = new ManualResetEvent(false);
		PrilavelS2F13Send s = new PrilavelS2F13Send(EngineFixture.EQ);
		s.add_vid(10);
		s.add_vid(11);
		int res = s.send(ref mine, (int eqid, int end_status, ref PrilavelV_ValueList vlist, uint u) =>
		{
			got = vlist; status = end_status; upara = u;
			done.Set();
			return 0;
		}, 77);
		Assert.Equal(0, res);
		Assert.True(done.WaitOne(5000));
		Assert.Equal(0, status);
		Assert.Equal(77u, upara);
		Assert.Same(mine, got);
		Assert.Equal(2, mine.count);
		Assert.Equal(11u, mine.list[1].vid);
		Assert.Equal(60, DshLib.DshPtrFmtDataInt(mine.list[1].format, mine.list[1].value));
	}

	[MethodImpl(MethodImplOptions.NoInlining)]
	static WeakReference FailedSend(ref int res, ref bool called)
	{
		bool[] flag = new bool[1];
		PrilavelV_ValueList rsp = new PrilavelV_ValueList();
		PrilavelS2F13Send s = new PrilavelS2F13Send(3);
		s.add_vid(10);
		res = s.send(ref rsp, (int eqid, int end_status, ref PrilavelV_ValueList vlist, uint u) => { flag[0] = true; return 0; }, 1);
		Thread.Sleep(300);
		called = flag[0];
		return new WeakReference(rsp);
	}

	[Fact]
	public void SendToAnEquipmentNeverStartedFailsAndReleasesTheSavedRequest()
	{
		int res = 0;
		bool called = false;
		WeakReference rsp = FailedSend(ref res, ref called);
		Assert.True(res < 0);
		Assert.False(called);
		GC.Collect();
		GC.WaitForPendingFinalizers();
		GC.Collect();
		Assert.False(rsp.IsAlive);
	}
}

/// <summary>A received message that lacks the items its decoder expects is refused.</summary>
[Collection("engine")]
public class DecodeErrorTests
{
	public DecodeErrorTests(EngineFixture fx) { }

	static DshMessage Message(params int[] u4)
	{
		DshMessage m = new DshMessage();
		m.buffer = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(64);
		m.length = 64;
		HSMS.D_InitItemPut(ref m);
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, u4.Length);
		for (int i = 0; i < u4.Length; i++) HSMS.D_PutItem(ref m, HSMS.F_U4, ref u4[i], 1);
		return m;
	}

	[Fact]
	public void EventReportWithoutReportsIsRefused()
	{
		DshMessage m = Message(1, 100);
		Assert.True(new PrilavelCeContent(EngineFixture.EQ).decode(ref m) < 0);
	}

	[Fact]
	public void RemoteCommandWithoutParameterListIsRefused()
	{
		DshMessage m = Message(5);
		Assert.True(new PrilavelRCmd().decode(ref m) < 0);
	}

	static DshMessage Body(int stream, int function)
	{
		DshMessage m = new DshMessage();
		m.stream = stream;
		m.function = function;
		m.buffer = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(256);
		m.length = 256;
		HSMS.D_InitItemPut(ref m);
		return m;
	}

	[Fact]
	public void RemoteCommandWithTwoParametersIsDecoded()
	{
		DshMessage m = Body(2, 41);
		int count = 25;
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2);
		HSMS.D_PutItem(ref m, HSMS.F_A, "START", 5);
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2);
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2);
		HSMS.D_PutItem(ref m, HSMS.F_A, "LOTID", 5);
		HSMS.D_PutItem(ref m, HSMS.F_A, "LOT-1", 5);
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2);
		HSMS.D_PutItem(ref m, HSMS.F_A, "COUNT", 5);
		HSMS.D_PutItem(ref m, HSMS.F_U4, ref count, 1);
		PrilavelRCmd r = new PrilavelRCmd();
		Assert.Equal(0, r.decode(ref m));
		Assert.Equal("START", r.cmd);
		Assert.Equal(2, r.count);
		Assert.Equal("LOTID", r.list[0].name);
		Assert.Equal("LOT-1", DshLib.DshPtrToFmtDataString(r.list[0].value, r.list[0].format, r.list[0].size));
		Assert.Equal("COUNT", r.list[1].name);
		Assert.Equal(HSMS.F_U4, r.list[1].format);
		Assert.Equal("25", DshLib.DshPtrToFmtDataString(r.list[1].value, r.list[1].format, r.list[1].size));
		Assert.Equal(0, r.decode(ref m));
		Assert.Equal(2, r.count);
		Assert.Equal("LOT-1", DshLib.DshPtrToFmtDataString(r.list[0].value, r.list[0].format, r.list[0].size));
	}

	[Fact]
	public void TerminalMessageIsDecoded()
	{
		DshMessage m = Body(10, 3);
		int tid = 7;
		HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2);
		HSMS.D_PutItem(ref m, HSMS.F_B, ref tid, 1);
		HSMS.D_PutItem(ref m, HSMS.F_A, "hello", 5);
		DshTermMsg t = new DshTermMsg();
		Assert.Equal(0, t.decode(ref m));
		Assert.Equal(7, t.tid);
		Assert.Equal("hello", t.text);
	}
}
