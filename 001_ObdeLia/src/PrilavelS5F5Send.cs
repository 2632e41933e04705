/*
 * Requests the text of a list of alarm ids from one equipment id with prilavel_api.GemSendS5F5 and
 * fills a PrilavelAlarmList with the reply. Callers build the list with clear and add_alid, which
 * keep count equal to the length of alid_list. The asynchronous send stores the target list,
 * callback, upara and an unmanaged reply buffer through DshLib.save_attr. The static callback_S5F5
 * loads them back, decodes the native reply, calls the user callback and frees both. send_wait
 * performs the same decode inline after a blocking call.
 */
using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /////////////////////////////////////////////////////////
    //  DSHAX_S5F5_SEND
    /////////////////////////////////////////////////////////
    /// <summary>
    /// The C# version of DSHAX_S5F5_SEND.
    /// </summary>
    public class PrilavelS5F5Send : IDisposable
    {
        /// <summary>
        /// Saved whole through DshLib.save_attr. erptr is the reply buffer that callback_S5F5 or
        /// the failure path must free.
        /// </summary>
        public struct TS5F5_attr_save
        {
            public PrilavelAlarmList al_list;
            public UInt32 upara;
            public IntPtr erptr;
            public PrilavelCallback.callback_s5f5 callback;
        }
        //  attribute
        public int count;
        /// <summary>
        /// Grows one element per add_alid call; count is the number of valid entries passed to the
        /// native call.
        /// </summary>
        public UInt32[] alid_list;
        public int eqid = 0;

        private bool disposed = false;

        public PrilavelS5F5Send()
        {
            new_up();
        }

        public PrilavelS5F5Send(int eqid)
        {
            this.eqid = eqid;
            new_up();
        }

        ~PrilavelS5F5Send()
        {
            Dispose();
            PrilavelDebug.OutLogN(141, -1);
        }

        public void Dispose()
        {
            if (!this.disposed)
            {
                GC.SuppressFinalize(this);
                this.disposed = true;
                PrilavelDebug.OutLogN(141, 0);
            }
        }

        private void new_up()
        {
            PrilavelDebug.OutLogN(141, 1);
        }

        static public void reset_count()
        {
            PrilavelDebug.reset_trace_count(141);
        }

        static public int get_trace_count(ref int nc, ref int dc, ref int fc)
        {
            return PrilavelDebug.get_trace_count(141, ref nc, ref dc, ref fc);
        }

        /// <summary>
        /// Resets the id list to empty so the next send covers none of the previously added ids.
        /// </summary>
        public void clear()
        {
            this.count = 0;
            Array.Resize(ref this.alid_list, 0);
        }

        public void add_alid(UInt32 alid)
        {
            // Resizes to exactly count + 1, so adding n ids performs n reallocations.
            Array.Resize(ref alid_list, count + 1);
            alid_list[count++] = alid;
        }

        public int send(ref PrilavelAlarmList rsp_info,
            PrilavelCallback.callback_s5f5 callback, UInt32 upara)
        {
            return send_s5f5(ref rsp_info, callback, upara);
        }

        public int send_s5f5(ref PrilavelAlarmList rsp_info,
            PrilavelCallback.callback_s5f5 callback, UInt32 upara)
        {
            // The target list is cleared before sending, so earlier results never mix with the
            // reply.
            rsp_info.clear();

            TS5F5_attr_save save = new TS5F5_attr_save();
            save.callback = callback;
            save.upara = upara;
            save.al_list = rsp_info;

            TAL_S5F6_LIST erinfo = new TAL_S5F6_LIST();
            // The zeroed TAL_S5F6_LIST is copied into unmanaged memory so the native side has a
            // reply buffer that outlives this method.
            save.erptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(erinfo));
            Marshal.StructureToPtr(erinfo, save.erptr, false);
             

            //  send
            IntPtr saveptr = DshLib.save_attr(save);

            int rt = prilavel_api.GemSendS5F5(this.eqid, this.alid_list, this.count,
                        save.erptr, cback_s5f5, saveptr);

            // On a negative result neither erptr nor the save_attr entry will reach the callback,
            // so both are freed here.
            if (rt < 0)
            {
                Marshal.FreeCoTaskMem(save.erptr);
                DshLib.free_attr(saveptr);
            }
            return rt;
        }



        /// <summary>
        /// Static field that keeps the native-facing delegate referenced.
        /// </summary>
        private static prilavel_api.CallbackS5F5Ptr cback_s5f5 = new prilavel_api.CallbackS5F5Ptr(callback_S5F5);
        private static int callback_S5F5(int eqid, int end_status,
            ref TAL_S5F6_LIST allist, IntPtr save_ptr)
        {
            TS5F5_attr_save save = (TS5F5_attr_save)DshLib.load_attr(save_ptr);

            // The reply list is decoded and freed only on status 0; for other statuses the
            // callback still runs with the empty cleared list.
            if (end_status == 0)
            {
                if (allist.count > 0)
                {
                    IntPtr[] ptrdata = new IntPtr[allist.count];
                    // al_list points to allist.count pointers, one per TAL_S5F1_INFO entry.
                    Marshal.Copy(allist.al_list, ptrdata, 0, allist.count);
                    for (int i = 0; i < allist.count; i++)
                    {
                        TAL_S5F1_INFO info = (TAL_S5F1_INFO)Marshal.PtrToStructure(
                            ptrdata[i], typeof(TAL_S5F1_INFO));
                        // alarm_text
                        string at = Marshal.PtrToStringAnsi(info.altx);

                        // alcd is masked to its low 7 bits, so an alcd of 133 is stored as 5.
                        save.al_list.add(
                                  (info.alcd & 127),
                                  info.alid, at);
                    }
                }

                dsh_lib.DshFreeTAL_S5F6_LIST(ref allist);
            }

            // The callback runs before erptr and the saved attribute are freed.
            save.callback(eqid, end_status, ref save.al_list, save.upara);
            Marshal.FreeCoTaskMem(save.erptr);
            DshLib.free_attr(save_ptr);
            return 0;
        }



        /// <summary>
        /// Blocking form: the native call fills erinfo directly, and a result of exactly 0 triggers
        /// the same decode and free as the callback.
        /// </summary>
        public int send_wait(ref PrilavelAlarmList rsp_info)
        {
            rsp_info.clear();
            TAL_S5F6_LIST erinfo = new TAL_S5F6_LIST();


            int rt = prilavel_api.GemSendS5F5(this.eqid, this.alid_list, this.count,
                        ref erinfo, null, System.IntPtr.Zero);

            if (rt == 0)
            {
                if (erinfo.count > 0)
                {
                    IntPtr[] ptrdata = new IntPtr[erinfo.count];
                    Marshal.Copy(erinfo.al_list, ptrdata, 0, erinfo.count);
                    for (int i = 0; i < erinfo.count; i++)
                    {
                        TAL_S5F1_INFO info = (TAL_S5F1_INFO)Marshal.PtrToStructure(
                            ptrdata[i], typeof(TAL_S5F1_INFO));
                        // alarm_text
                        string at = Marshal.PtrToStringAnsi(info.altx);

                        rsp_info.add(
                                  (info.alcd & 127),
                                  info.alid, at);
                    }
                }

                dsh_lib.DshFreeTAL_S5F6_LIST(ref erinfo);
            }
            return rt;
        }
    }
}
