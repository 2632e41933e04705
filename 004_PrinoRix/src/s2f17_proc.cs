/*
 * Answers an S2F17 request: it builds an S2F18 reply holding a 16-character timestamp of the
 * current local time, sends it as the response to transaction trid and then calls
 * DshEngine.wait_rsp_sent for that transaction.
 */
using System;
using ObdeLia;

namespace PrinoRix
{
  class s2f17_proc
  {      
    public static void s2f17(int eqid, UInt32 trid, ref DshMessage smsg)
    {
      DateTime t = DateTime.Now;
      
      // Year (4 digits), then month, day, hour, minute and second (2 each), then hundredths from
      // Millisecond/10 (987 ms gives "98"): 4 + 10 + 2 = 16 characters.
      string tstr = t.Year.ToString("D4") + t.Month.ToString("D2") + t.Day.ToString("D2")
                  + t.Hour.ToString("D2") + t.Minute.ToString("D2") + t.Second.ToString("D2")
                  + (t.Millisecond/10).ToString("D2");

      DshMessage smsg2 = new DshMessage();

      smsg2.stream = 2;
      smsg2.function = 18;
      smsg2.wbit = 0;
      IntPtr smbuf = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(64);
      smsg2.buffer = smbuf;
      smsg2.length = 64;
      HSMS.D_InitItemPut(ref smsg2);

      int r2 ;
      // The trailing 16 is the timestamp's character count.
      r2 = HSMS.D_PutItem(ref smsg2, 16, tstr, 16);

      int rcode;

      rcode = dsh_lib.DshResponseSxFy(eqid, trid, ref smsg2, callback_def.cback_rsp);
      DshEngine.wait_rsp_sent(trid);
      
    }
  }
}
