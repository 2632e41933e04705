using System;
using System.Runtime.InteropServices;

namespace ObdeLia
{
    /// <summary>
    /// Control job: id, object spec and type, state and the attribute list (S14F9 / S14F11).
    /// </summary>
    public class ControlJob : IDisposable
    {
        public int eqid = 0;
        public string cjid = "";
        public string objspec = "";
        public string objtype = "";
        public int state = 0;
        public bool valid = false;
        public int attr_count = 0;
        public DshCjAttrInfo[] attr_list = new DshCjAttrInfo[0];

        private bool disposed = false;

        public ControlJob() { new_up(); }
        public ControlJob(int eqid) { this.eqid = eqid; new_up(); }
        public ControlJob(string cjid) { this.cjid = cjid; new_up(); }
        public ControlJob(int eqid, string cjid) { this.eqid = eqid; this.cjid = cjid; new_up(); }
        ~ControlJob() { Dispose(); PrilavelDebug.OutLogN(12, -1); }
        public void Dispose()
        {
            if (!disposed)
            {
                clear();
                GC.SuppressFinalize(this);
                disposed = true;
                PrilavelDebug.OutLogN(12, 0);
            }
        }
        private void new_up() { PrilavelDebug.OutLogN(12, 1); }
        public static void reset_count() { PrilavelDebug.reset_trace_count(12); }
        public static int get_trace_count(ref int nc, ref int dc, ref int fc) { return PrilavelDebug.get_trace_count(12, ref nc, ref dc, ref fc); }

        /// <summary>
        /// Setting id empties the job and gives it the new id.
        /// </summary>
        public string id
        {
            get { return cjid; }
            set { clear(); objspec = objtype = ""; valid = false; cjid = value; }
        }

        /// <summary>
        /// Drops the attributes only.
        /// </summary>
        public void clear()
        {
            for (int i = 0; i < attr_count && i < attr_list.Length; i++) attr_list[i].Dispose();
            attr_count = 0;
            attr_list = new DshCjAttrInfo[0];
        }

        public int alloc_id(string cjid)
        {
            int index = 0;
            int ret = prilavel_api.GemAllocCjInfo(eqid, cjid, ref index);
            if (ret >= 0)
            {
                id = cjid;
                valid = true;
            }
            return ret;
        }

        public int get_id_list(string[] id_list, string[] name_list, int list_size)
        {
            IntPtr dlist = IntPtr.Zero;
            int ret = prilavel_api.GemGetCjList(eqid, ref dlist);
            if (ret == 0) ret = PrilavelIdList.StoreText_DLIST(dlist, id_list, name_list, list_size);
            return ret;
        }

        public int get() { return get(cjid); }

        /// <summary>
        /// Reads the job and its state from the engine; -1 when it is not there.
        /// </summary>
        public int get(string cjid)
        {
            TOBJ_INFO info = new TOBJ_INFO();
            id = cjid;
            if (prilavel_api.GemGetCjInfo(eqid, cjid, ref info) < 0) return -1;
            setup_info(ref info);
            dsh_lib.DshFreeTOBJ_INFO(ref info);
            prilavel_api.GemGetCjState(eqid, cjid, ref state);
            valid = true;
            return 0;
        }

        /// <summary>
        /// Writes the job, then its state, to the engine.
        /// </summary>
        public int set()
        {
            if (string.IsNullOrEmpty(cjid)) return -1;
            TOBJ_INFO info = new TOBJ_INFO();
            if (prepare_set(ref info) < 0) return -1;
            int ret = prilavel_api.GemSetCjInfo(eqid, ref info);
            dsh_lib.DshFreeTOBJ_INFO(ref info);
            if (ret < 0) return ret;
            return prilavel_api.GemSetCjState(eqid, cjid, state);
        }

        public int delete(string cjid)
        {
            return prilavel_api.GemDelCjInfo(eqid, cjid);
        }

        /// <summary>
        /// Reads an S14F9 or S14F11 request; 0 on success, -1 when the engine cannot decode it.
        /// </summary>
        public int decode(ref DshMessage smsg)
        {
            TOBJ_INFO info = new TOBJ_INFO();
            id = "";
            if (dsh_lib.DshDecodeObject(ref smsg, ref info) < 0) return -1;
            setup_info(ref info);
            dsh_lib.DshFreeTOBJ_INFO(ref info);
            return 0;
        }

        /// <summary>
        /// dst gets a deep copy, made by encoding this job and decoding it into dst.
        /// </summary>
        public void copy(ref ControlJob dst)
        {
            TOBJ_INFO info = new TOBJ_INFO();
            prepare_set(ref info);
            dst.id = "";
            dst.setup_info(ref info);
            dsh_lib.DshFreeTOBJ_INFO(ref info);
            dst.eqid = eqid;
            dst.state = state;
            dst.valid = valid;
        }

        private void setup_info(ref TOBJ_INFO info)
        {
            cjid = Marshal.PtrToStringAnsi(info.objid) ?? "";
            objspec = Marshal.PtrToStringAnsi(info.objspec) ?? "";
            objtype = Marshal.PtrToStringAnsi(info.objtype) ?? "";
            setup_attr_list(info.attr_list, info.attr_count);
        }

        /// <summary>
        /// Fills info for the engine; the caller frees it with DshFreeTOBJ_INFO. Returns -1 when
        /// an attribute cannot be put.
        /// </summary>
        public int prepare_set(ref TOBJ_INFO info)
        {
            dsh_lib.DshInitCjInfo(ref info, cjid, objspec, objtype, attr_count);
            for (int i = 0; i < attr_count; i++)
            {
                if (put_attr(ref info, attr_list[i]) < 0) return -1;
            }
            return 0;
        }

        private static int put_attr(ref TOBJ_INFO info, DshCjAttrInfo a)
        {
            int ret;
            TVOID_LIST vl = new TVOID_LIST();
            switch (a.attr_index)
            {
                case (int)DshCjAttr.ctrl_job_id:
                case (int)DshCjAttr.process_program_id:
                    return dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, a.str_data);
                case (int)DshCjAttr.carr_id_list:
                case (int)DshCjAttr.slot_list:
                    TCJ_TEXT_INFO t = new TCJ_TEXT_INFO();
                    dsh_lib.DshInitCjTextInfo(ref t, a.text_list.count);
                    for (int i = 0; i < a.text_list.count; i++) dsh_lib.DshPutCjTextInfo(ref t, a.text_list.text_list[i]);
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref t);
                    dsh_lib.DshFreeTCJ_TEXT_INFO(ref t);
                    return ret;
                case (int)DshCjAttr.material_out_status:
                    dsh_lib.DshInitCjVoidList(ref vl, a.status_count);
                    for (int i = 0; i < a.status_count; i++)
                    {
                        DshCjCarSlotList cs = a.mtrl_out_status[i].car_slot;
                        TMTRL_OUT_STAT s = new TMTRL_OUT_STAT();
                        dsh_lib.DshInitCjMtrlOutByStatus(ref s, a.mtrl_out_status[i].status, cs.carid, cs.slot_count);
                        for (int j = 0; j < cs.slot_count; j++) dsh_lib.DshPutCjMtrlOutByStatus(ref s, cs.slotid_list[j]);
                        dsh_lib.DshPutCjVoidList_TMTRL_OUT_STAT(ref vl, ref s);
                        dsh_lib.DshFreeTMTRL_OUT_STAT(ref s);
                    }
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref vl);
                    dsh_lib.DshFreeMtrlOutByStatus(ref vl);
                    return ret;
                case (int)DshCjAttr.material_out_spec:
                    dsh_lib.DshInitCjVoidList(ref vl, a.spec_count);
                    for (int i = 0; i < a.spec_count; i++)
                    {
                        DshCjCarSlotList src = a.mtrl_out_spec[i].src_car_slot, dst = a.mtrl_out_spec[i].dst_car_slot;
                        TMTRL_OUT_SPEC s = new TMTRL_OUT_SPEC();
                        dsh_lib.DshInitCjMtrlOutSpec(ref s, src.carid, src.slot_count, dst.carid, dst.slot_count);
                        for (int j = 0; j < src.slot_count; j++) dsh_lib.DshPutCjMtrlOutSpecSrc(ref s, src.slotid_list[j]);
                        for (int j = 0; j < dst.slot_count; j++) dsh_lib.DshPutCjMtrlOutSpecDst(ref s, dst.slotid_list[j]);
                        dsh_lib.DshPutCjVoidList_TMTRL_OUT_SPEC(ref vl, ref s);
                        dsh_lib.DshFreeTMTRL_OUT_SPEC(ref s);
                    }
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref vl);
                    dsh_lib.DshFreeMtrlOutSpec(ref vl);
                    return ret;
                case (int)DshCjAttr.pause_event:
                    TPAUSE_EVENT p = new TPAUSE_EVENT();
                    dsh_lib.DshInitCjPauseEvent(ref p, a.pause_event.count);
                    for (int i = 0; i < a.pause_event.count; i++) dsh_lib.DshPutCjPauseEvent(ref p, (int)a.pause_event.ceid_list[i]);
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref p);
                    dsh_lib.DshFreeTPAUSE_EVENT(ref p);
                    return ret;
                case (int)DshCjAttr.proc_control_spec:
                    dsh_lib.DshInitCjVoidList(ref vl, a.proc_count);
                    for (int i = 0; i < a.proc_count; i++)
                    {
                        DshProcControlSpec ps = a.proc_control_spec[i];
                        TCTRL_SPEC c = new TCTRL_SPEC();
                        dsh_lib.DshInitCjProcessCtrlSpec(ref c, ps.prjobid, ps.control_rule_list.count, ps.output_rule_list.count);
                        for (int j = 0; j < ps.control_rule_list.count; j++)
                        {
                            DshObjPara r = ps.control_rule_list.control_list[j];
                            dsh_lib.DshPutCjCtrlRuleInfo(ref c, r.name, r.format, r.size, r.value);
                        }
                        for (int j = 0; j < ps.output_rule_list.count; j++)
                        {
                            DshStatusPara r = ps.output_rule_list.output_list[j];
                            dsh_lib.DshPutCjOutRuleInfo(ref c, r.status, r.format, r.size, r.value);
                        }
                        dsh_lib.DshPutCjVoidList_TCTRL_SPEC(ref vl, ref c);
                        dsh_lib.DshFreeTCTRL_SPEC(ref c);
                    }
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref vl);
                    dsh_lib.DshFreeProcessingCtrlSpec(ref vl);
                    return ret;
                case (int)DshCjAttr.prj_state_list:
                    TPRJ_STATE_LIST l = new TPRJ_STATE_LIST();
                    dsh_lib.DshInitCjPRJobStatusList(ref l, a.prj_state_list.count);
                    for (int i = 0; i < a.prj_state_list.count; i++)
                        dsh_lib.DshPutCjPRJobStatus(ref l, a.prj_state_list.prj_list[i], a.prj_state_list.state_list[i]);
                    ret = dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, ref l);
                    dsh_lib.DshFreeTPRJ_STATE_LIST(ref l);
                    return ret;
                default:
                    return dsh_lib.DshPutCjAttrInfo(ref info, a.attr_index, a.num_data);
            }
        }

        /// <summary>
        /// Replaces the attributes with attr_count native TOBJ_ATTR_INFO records (attr_list is an
        /// array of pointers to them). Numbers are held in attrdata itself, the rest point to
        /// their structures.
        /// </summary>
        public void setup_attr_list(IntPtr attr_list, int attr_count)
        {
            clear();
            if (attr_count <= 0) return;
            IntPtr[] ptr = new IntPtr[attr_count];
            Marshal.Copy(attr_list, ptr, 0, attr_count);
            this.attr_list = new DshCjAttrInfo[attr_count];
            for (int i = 0; i < attr_count; i++)
            {
                TOBJ_ATTR_INFO ai = (TOBJ_ATTR_INFO)Marshal.PtrToStructure(ptr[i], typeof(TOBJ_ATTR_INFO));
                DshCjAttrInfo a = new DshCjAttrInfo();
                a.attrid = Marshal.PtrToStringAnsi(ai.attrid) ?? "";
                a.attr_index = ai.attr_index;
                get_attr(a, ai.attrdata);
                this.attr_list[this.attr_count++] = a;
            }
        }

        private static IntPtr[] ptr_list(IntPtr list, int count)
        {
            IntPtr[] ptr = new IntPtr[count];
            if (count > 0) Marshal.Copy(list, ptr, 0, count);
            return ptr;
        }

        private static void get_attr(DshCjAttrInfo a, IntPtr data)
        {
            switch (a.attr_index)
            {
                case (int)DshCjAttr.ctrl_job_id:
                case (int)DshCjAttr.process_program_id:
                    a.str_data = Marshal.PtrToStringAnsi(data) ?? "";
                    break;
                case (int)DshCjAttr.carr_id_list:
                case (int)DshCjAttr.slot_list:
                    TCJ_TEXT_INFO t = (TCJ_TEXT_INFO)Marshal.PtrToStructure(data, typeof(TCJ_TEXT_INFO));
                    a.text_list = new DshTextList();
                    foreach (IntPtr p in ptr_list(t.text_list, t.text_count)) a.text_list.add(Marshal.PtrToStringAnsi(p));
                    break;
                case (int)DshCjAttr.material_out_status:
                    TVOID_LIST vs = (TVOID_LIST)Marshal.PtrToStructure(data, typeof(TVOID_LIST));
                    a.mtrl_out_status = new DshMaterialOutStatus[vs.void_count];
                    foreach (IntPtr p in ptr_list(vs.void_list, vs.void_count))
                    {
                        TMTRL_OUT_STAT s = (TMTRL_OUT_STAT)Marshal.PtrToStructure(p, typeof(TMTRL_OUT_STAT));
                        DshMaterialOutStatus m = new DshMaterialOutStatus();
                        m.status = s.mtrl_status;
                        m.car_slot.set_info(s.carid, s.slot_count, s.slot_list);
                        a.mtrl_out_status[a.status_count++] = m;
                    }
                    break;
                case (int)DshCjAttr.material_out_spec:
                    TVOID_LIST vp = (TVOID_LIST)Marshal.PtrToStructure(data, typeof(TVOID_LIST));
                    a.mtrl_out_spec = new DshMaterialOutSpec[vp.void_count];
                    foreach (IntPtr p in ptr_list(vp.void_list, vp.void_count))
                    {
                        TMTRL_OUT_SPEC s = (TMTRL_OUT_SPEC)Marshal.PtrToStructure(p, typeof(TMTRL_OUT_SPEC));
                        DshMaterialOutSpec m = new DshMaterialOutSpec();
                        m.src_car_slot.set_info(s.src_carid, s.src_slot_count, s.src_slot_list);
                        m.dst_car_slot.set_info(s.dst_carid, s.dst_slot_count, s.dst_slot_list);
                        a.mtrl_out_spec[a.spec_count++] = m;
                    }
                    break;
                case (int)DshCjAttr.pause_event:
                    TPAUSE_EVENT pe = (TPAUSE_EVENT)Marshal.PtrToStructure(data, typeof(TPAUSE_EVENT));
                    int[] ceid = new int[pe.ce_count];
                    if (pe.ce_count > 0) Marshal.Copy(pe.ceid_list, ceid, 0, pe.ce_count);
                    a.pause_event = new DshPauseEvent();
                    a.pause_event.count = pe.ce_count;
                    a.pause_event.ceid_list = Array.ConvertAll(ceid, x => (uint)x);
                    break;
                case (int)DshCjAttr.proc_control_spec:
                    TVOID_LIST vc = (TVOID_LIST)Marshal.PtrToStructure(data, typeof(TVOID_LIST));
                    a.proc_control_spec = new DshProcControlSpec[vc.void_count];
                    foreach (IntPtr p in ptr_list(vc.void_list, vc.void_count))
                    {
                        TCTRL_SPEC c = (TCTRL_SPEC)Marshal.PtrToStructure(p, typeof(TCTRL_SPEC));
                        DshProcControlSpec ps = new DshProcControlSpec();
                        ps.prjobid = Marshal.PtrToStringAnsi(c.prjobid) ?? "";
                        ps.control_rule_list.control_list = new DshObjPara[c.ctrl_rule_count];
                        foreach (IntPtr q in ptr_list(c.ctrl_rule_list, c.ctrl_rule_count))
                        {
                            TCTRL_RULE r = (TCTRL_RULE)Marshal.PtrToStructure(q, typeof(TCTRL_RULE));
                            ps.control_rule_list.control_list[ps.control_rule_list.count++] =
                                new DshObjPara(Marshal.PtrToStringAnsi(r.name), r.fmt, r.asize, r.value);
                        }
                        ps.output_rule_list.output_list = new DshStatusPara[c.out_rule_count];
                        foreach (IntPtr q in ptr_list(c.out_rule_list, c.out_rule_count))
                        {
                            TOUT_RULE r = (TOUT_RULE)Marshal.PtrToStructure(q, typeof(TOUT_RULE));
                            DshStatusPara sp = new DshStatusPara();
                            sp.status = r.status;
                            sp.format = r.fmt;
                            sp.size = r.asize;
                            if (r.value != IntPtr.Zero) sp.value = DshLib.PtrToFormatData(r.value, r.fmt, r.asize);
                            ps.output_rule_list.output_list[ps.output_rule_list.count++] = sp;
                        }
                        a.proc_control_spec[a.proc_count++] = ps;
                    }
                    break;
                case (int)DshCjAttr.prj_state_list:
                    TPRJ_STATE_LIST l = (TPRJ_STATE_LIST)Marshal.PtrToStructure(data, typeof(TPRJ_STATE_LIST));
                    int[] st = new int[l.prj_count];
                    if (l.prj_count > 0) Marshal.Copy(l.state_list, st, 0, l.prj_count);
                    a.prj_state_list = new DshPrjStateList();
                    IntPtr[] prj = ptr_list(l.prj_list, l.prj_count);
                    for (int i = 0; i < l.prj_count; i++) a.prj_state_list.add_prj_state(prj[i], st[i]);
                    break;
                default:
                    a.num_data = (int)(long)data;
                    break;
            }
        }
    }
}
