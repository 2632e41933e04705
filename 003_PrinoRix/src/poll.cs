/*
 * Moves incoming messages from the native callback onto a worker thread and dispatches them by
 * stream and function. poll_event_handler copies each message, header and payload, into CoTaskMem
 * blocks and queues an envelope pointer on the static mlist. poll_thread, started by start_poll,
 * takes envelopes off the list, calls do_poll_msg_proc, then frees all three blocks. The list and
 * abort_flag are static, so every poll instance shares them, and stop_poll ends the worker only at
 * its next loop check.
 */
using System;
using System.Threading;

using System.Runtime.InteropServices;

using ObdeLia;

namespace PrinoRix
{
    public class poll
    {
        public formMain fm;
        Thread thread;
        public int eqid = 0;

        /// <summary>
        /// Envelope queued on mlist; mmsg points to an unmanaged copy of the DshMessage, not to the
        /// caller's struct.
        /// </summary>
        public struct POLL_MSG
        {
            public int eqid;
            public UInt32 trid;
            public IntPtr mmsg;
        }

        public static DshList mlist = new DshList(128);
        /// <summary>
        /// Set to 1 by stop_poll and back to 0 by start_poll; being static, stopping any instance
        /// stops the worker of every instance.
        /// </summary>
        static int abort_flag = 0;

        /// <summary>
        /// Holding the delegate in a static field keeps it reachable, so the garbage collector
        /// cannot reclaim it while native code may still call it.
        /// </summary>
        public static PrilavelCallback.PrilavelMsgPollEventHandler poll_event = poll_event_handler;

        public poll()
        {
            fm = formMain.fm;
        }

        /// <summary>
        /// Each call starts a new thread and overwrites the thread field, so calling it twice
        /// leaves two workers draining the same list.
        /// </summary>
        public void start_poll()
        {
            abort_flag = 0;
            thread = new Thread(poll_thread);
            thread.Start();
        }

        /// <summary>
        /// Does not join the thread: the worker finishes its current message first, and envelopes
        /// still in mlist stay there unfreed until a worker runs again.
        /// </summary>
        public void stop_poll()
        {
            abort_flag = 1;
        }

        /// <summary>
        /// Runs on the thread that delivers the callback and must copy everything it keeps, because
        /// the original message may be freed at the end. Allocates an envelope block, a header
        /// block and, for non-empty messages, a payload block; poll_thread releases all three.
        /// </summary>
        static void poll_event_handler(int eqid, UInt32 trid, ref DshMessage mmsg)
        {
            POLL_MSG pmsg = new POLL_MSG();
            IntPtr ptr1 = Marshal.AllocCoTaskMem(Marshal.SizeOf(pmsg));
            IntPtr ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(mmsg));

            DshMessage mp_msg = mmsg;

            if (mmsg.length > 0)
            {
                // One byte more than the payload is allocated, but only length bytes are copied;
                // for length 10, 11 bytes are allocated and bytes 0 to 9 are filled.
                mp_msg.buffer = Marshal.AllocCoTaskMem(mmsg.length + 1);
                WinAPI.CopyMemory(mp_msg.buffer, mmsg.buffer, (uint)mmsg.length);
            }
            else
            {
                // With no payload the copy carries IntPtr.Zero, which poll_thread checks before
                // freeing.
                mp_msg.buffer = IntPtr.Zero;
            }

            pmsg.eqid = eqid;
            pmsg.trid = trid;
            // fDeleteOld is false because ptr is fresh memory with no earlier contents to release.
            Marshal.StructureToPtr(mp_msg, ptr, false);
            pmsg.mmsg = ptr;
            Marshal.StructureToPtr(pmsg, ptr1, false);
            // From here the worker owns the three blocks; this handler keeps no reference to them.
            mlist.put(ptr1);
            // The original is freed only when msg_free_mode is false, and only after its payload
            // has been copied.
            if (DshEquipment.msg_free_mode == false) { DshLib.DshFreeMessage(ref mmsg); }

        }

        /// <summary>
        /// Polls rather than blocks: an empty list, seen as IntPtr.Zero, costs a 10 ms sleep, so a
        /// message can wait up to about that long before dispatch.
        /// </summary>
        void poll_thread()
        {
            while (true)
            {
                if (abort_flag != 0) { return; }

                IntPtr ptr1 = mlist.get();
                if (ptr1 == IntPtr.Zero)
                {
                    Thread.Sleep(10);
                    continue;
                }

                POLL_MSG pmsg;
                DshMessage mmsg;
                // The envelope is read first because it holds the pointer to the header copy.
                pmsg = (POLL_MSG)Marshal.PtrToStructure((IntPtr)ptr1, typeof(POLL_MSG));
                mmsg = (DshMessage)Marshal.PtrToStructure((IntPtr)pmsg.mmsg, typeof(DshMessage));

                do_poll_msg_proc(pmsg.eqid, pmsg.trid, ref mmsg);

                // Frees payload, then header, then envelope, since each pointer is read from the
                // block freed after it. mmsg was passed by ref, so the payload freed is whatever
                // buffer the handler left in it.
                if (mmsg.buffer != IntPtr.Zero) Marshal.FreeCoTaskMem(mmsg.buffer);
                Marshal.FreeCoTaskMem(pmsg.mmsg);
                Marshal.FreeCoTaskMem(ptr1);
            }

        }

        /// <summary>
        /// Routes on stream and function to the matching sNfM_proc handler. Pairs not listed, such
        /// as S1F13 or any even function, are only logged and get no reply from here.
        /// </summary>
        void do_poll_msg_proc(int eqid, UInt32 trid, ref DshMessage mmsg)
        {

            int s = mmsg.stream;
            int f = mmsg.function;

            DshLog.log("-----> S" + s + "F" + f + " trid = " + trid + "----\n");

            switch (s)
            {
                case 1:
                    switch (f)
                    {
                        case 15: s1f15_proc.s1f15(eqid, trid, ref mmsg); break;
                        case 17: s1f17_proc.s1f17(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 2:
                    switch (f)
                    {
                        case 17: s2f17_proc.s2f17(eqid, trid, ref mmsg); break;
                        case 23: s2f23_proc.s2f23(eqid, trid, ref mmsg); break;
                        case 41: s2f41_proc.s2f41(eqid, trid, ref mmsg); break;
                        case 43: s2f43_proc.s2f43(eqid, trid, ref mmsg); break;
                        case 45: s2f45_proc.s2f45(eqid, trid, ref mmsg); break;
                        case 49: s2f49_proc.s2f49(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 3:
                    switch (f)
                    {
                        case 17: s3f17_proc.s3f17(eqid, trid, ref mmsg); break;
                        case 23: s3f23_proc.s3f23(eqid, trid, ref mmsg); break;
                        case 25: s3f25_proc.s3f25(eqid, trid, ref mmsg); break;
                        case 27: s3f27_proc.s3f27(eqid, trid, ref mmsg); break;
                        case 35: s3f35_proc.s3f35(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 5:
                    switch (f)
                    {
                        case 1: s5f1_proc.s5f1(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 6:
                    switch (f)
                    {
                        case 1: s6f1_proc.s6f1(eqid, trid, ref mmsg); break;
                        case 11: s6f11_proc.s6f11(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 7:
                    switch (f)
                    {
                        case 1: s7f1_proc.s7f1(eqid, trid, ref mmsg); break;
                        case 3: s7f3_proc.s7f3(eqid, trid, ref mmsg); break;
                        case 5: s7f5_proc.s7f5(eqid, trid, ref mmsg); break;
                        case 23: s7f23_proc.s7f23(eqid, trid, ref mmsg); break;
                        case 25: s7f25_proc.s7f25(eqid, trid, ref mmsg); break;
                        case 27: s7f27_proc.s7f27(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 10:
                    switch (f)
                    {
                        case 1: s10f1_proc.s10f1(eqid, trid, ref mmsg); break;
                        case 3: s10f3_proc.s10f3(eqid, trid, ref mmsg); break;
                        case 5: s10f5_proc.s10f5(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 14:
                    switch (f)
                    {
                        case 9: s14f9_proc.s14f9(eqid, trid, ref mmsg); break;
                        case 11: s14f11_proc.s14f11(eqid, trid, ref mmsg); break;
                        case 19: s14f19_proc.s14f19(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 15:
                    switch (f)
                    {
                        case 3: s15f3_proc.s15f3(eqid, trid, ref mmsg); break;
                        case 5: s15f5_proc.s15f5(eqid, trid, ref mmsg); break;
                        case 13: s15f13_proc.s15f13(eqid, trid, ref mmsg); break;
                        case 17: s15f17_proc.s15f17(eqid, trid, ref mmsg); break;
                    }
                    break;

                case 16:
                    switch (f)
                    {
                        case 5: s16f5_proc.s16f5(eqid, trid, ref mmsg); break;
                        case 11: s16f11_proc.s16f11(eqid, trid, ref mmsg); break;
                        case 15: s16f15_proc.s16f15(eqid, trid, ref mmsg); break;
                        case 17: s16f17_proc.s16f17(eqid, trid, ref mmsg); break;
                        case 27: s16f27_proc.s16f27(eqid, trid, ref mmsg); break;
                    }
                    break;

            }
        }

        /// <summary>
        /// Writes to the main form's log, whereas the message handlers write through DshLog.
        /// </summary>
        void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
    }
}
