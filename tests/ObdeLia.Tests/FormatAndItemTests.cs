using System;
using System.Runtime.InteropServices;
using ObdeLia;
using Xunit;

/// <summary>The format conversions and the SECS-II item put that every form and reply rests on.</summary>
public class FormatAndItemTests
{
	[Fact]
	public void TextRoundTripsThroughEachFormat()
	{
		Assert.Equal("-5", DshLib.ptr_to_string(DshLib.StringToFormatData("-5", DshLib.FMT_INT8), DshLib.FMT_INT8));
		Assert.Equal("65535", DshLib.ptr_to_string(DshLib.StringToFormatData("65535", DshLib.FMT_UINT16), DshLib.FMT_UINT16));
		Assert.Equal("4294967295", DshLib.ptr_to_string(DshLib.StringToFormatData("4294967295", DshLib.FMT_UINT32), DshLib.FMT_UINT32));
		Assert.Equal("-9000000000", DshLib.ptr_to_string(DshLib.StringToFormatData("-9000000000", DshLib.FMT_INT64), DshLib.FMT_INT64));
		Assert.Equal("1.5", DshLib.ptr_to_string(DshLib.StringToFormatData("1.5", DshLib.FMT_FLOAT), DshLib.FMT_FLOAT));
		Assert.Equal("2.25", DshLib.ptr_to_string(DshLib.StringToFormatData("2.25", DshLib.FMT_DOUBLE), DshLib.FMT_DOUBLE));
		Assert.Equal("1", DshLib.ptr_to_string(DshLib.StringToFormatData("true", DshLib.FMT_BOOL), DshLib.FMT_BOOL));
		Assert.Equal("LOT-1", DshLib.ptr_to_string(DshLib.StringToFormatData("LOT-1", DshLib.FMT_STR), DshLib.FMT_STR));
		Assert.Equal(-5, DshLib.DshPtrFmtDataInt(DshLib.FMT_INT8, DshLib.StringToFormatData("-5", DshLib.FMT_INT8)));
	}

	[Fact]
	public void BadTextAndListsGiveNoData()
	{
		Assert.Equal(IntPtr.Zero, DshLib.StringToFormatData("abc", DshLib.FMT_INT32));
		Assert.Equal(IntPtr.Zero, DshLib.StringToFormatData("256", DshLib.FMT_UINT8));
		Assert.Equal(IntPtr.Zero, DshLib.StringToFormatData("-1", DshLib.FMT_UINT32));
		Assert.Equal(IntPtr.Zero, DshLib.StringToFormatData("1", DshLib.FMT_LIST));
		Assert.Equal(IntPtr.Zero, DshLib.PtrToFormatData(IntPtr.Zero, DshLib.FMT_INT32, 1));
		Assert.Equal("", DshLib.DshPtrToFmtDataString(DshLib.DataToPtr(1), DshLib.FMT_LIST, 1));
		Assert.Equal(0, DshLib.DshPtrFmtDataInt(DshLib.FMT_STR, DshLib.m_alostr("7")));
	}

	[Fact]
	public void FormatCheckMatchesIntegerUnitSizesOnly()
	{
		Assert.Equal(0, DshLib.num_format_check(DshLib.FMT_UINT16, 2));
		Assert.Equal(0, DshLib.num_format_check(DshLib.FMT_INT64, 8));
		Assert.NotEqual(0, DshLib.num_format_check(DshLib.FMT_INT32, 2));
		Assert.NotEqual(0, DshLib.num_format_check(DshLib.FMT_FLOAT, 4));
		Assert.NotEqual(0, DshLib.num_format_check(DshLib.FMT_STR, 1));
	}

	[Fact]
	public void ArraysAndTextAreCopiedWhole()
	{
		IntPtr src = Marshal.AllocCoTaskMem(6);
		Marshal.Copy(new byte[] { 1, 0, 2, 0, 3, 0 }, 0, src, 6);
		IntPtr copy = DshLib.PtrToFormatData(src, DshLib.FMT_UINT16, 3);
		Marshal.WriteInt16(src, 9);
		Assert.Equal("1 2 3", DshLib.DshPtrToFmtDataString(copy, DshLib.FMT_UINT16, 3));
		IntPtr text = DshLib.PtrToFormatData(DshLib.m_alostr("ABCDEF"), DshLib.FMT_STR, 3);
		Assert.Equal("ABC", Marshal.PtrToStringAnsi(text));
	}

	static DshMessage NewMessage(int size)
	{
		DshMessage m = new DshMessage();
		m.buffer = Marshal.AllocCoTaskMem(size);
		m.length = size;
		HSMS.D_InitItemPut(ref m);
		return m;
	}

	static byte[] Bytes(DshMessage m)
	{
		byte[] b = new byte[m.length];
		Marshal.Copy(m.buffer, b, 0, m.length);
		return b;
	}

	[Fact]
	public void PutItemEncodesListAckTextAndNumbers()
	{
		DshMessage m = NewMessage(64);
		Assert.Equal(0, HSMS.D_PutItem(ref m, HSMS.F_L, IntPtr.Zero, 2));
		int ack = 0;
		Assert.Equal(0, HSMS.D_PutItem(ref m, HSMS.F_B, ref ack, 1));
		Assert.Equal(0, HSMS.D_PutItem(ref m, HSMS.F_A, "OK", 4));
		int v = 258;
		Assert.Equal(0, HSMS.D_PutItem(ref m, HSMS.F_U2, ref v, 1));
		Assert.Equal(new byte[] { 0x01, 2, 0x21, 1, 0, 0x41, 4, (byte)'O', (byte)'K', (byte)' ', (byte)' ', 0xA9, 2, 1, 2 }, Bytes(m));
	}

	[Fact]
	public void PutItemUsesLongerLengthBytesAndRefusesOverflow()
	{
		DshMessage m = NewMessage(300);
		Assert.Equal(0, HSMS.D_PutItem(ref m, HSMS.F_A, new string('x', 256), 256));
		Assert.Equal(new byte[] { 0x42, 1, 0 }, new ArraySegment<byte>(Bytes(m), 0, 3));
		int before = m.length;
		Assert.Equal(-1, HSMS.D_PutItem(ref m, HSMS.F_A, "too long", 60));
		Assert.Equal(before, m.length);
	}
}
