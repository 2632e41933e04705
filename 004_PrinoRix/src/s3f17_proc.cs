/*
 * Handles S3F17 carrier actions by choosing a carrier or pod handler from the action object index.
 * The carrier path decodes the action, applies proceed-with-carrier attributes to the stored
 * carrier and its substrates, replies with S3F18, and may then post a follow-up message to the
 * DshWpInfo load workflow. DoS3F17Proc applies the attributes through DoProceedWithCarrier.
 * S3F17_ProceedWithCarrier then writes the content map into substrate records, slot ids and status
 * variables.
 */
namespace PrinoRix
{
    using System;

    internal class s3f17_proc
    {
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        public static void s3f17(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            // Index 0 selects the carrier action; every other value goes to the pod handler.
            int action_obj = ObdeLia.dsh_lib.DshGetS3F17ActionObjectIndex(ref smsg);
            OutLog(" action_obj=" + action_obj.ToString());
            if (action_obj == 0)
            {
                s3f17_CarrierAction(eqid, trid, ref smsg);
            }
            else
            {
                s3f17_PodAction(eqid, trid, ref smsg);
            }
        }

        public static void s3f17_CarrierAction(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            OutLog("  S3F17 : Carrier Action Control");
            int ack = 0;
            int err_count = 0;
            ObdeLia.DshCarActionRsp sdata = new ObdeLia.DshCarActionRsp(eqid);
            ObdeLia.PrilavelCarAction info = new ObdeLia.PrilavelCarAction(eqid);
            int ei = info.decode(ref smsg);
            if (ei == 0)
            {
                // The ack is read from setting index 7 before the switch. Case 11 therefore
                // updates the carrier even when that setting makes the reply negative.
                ack = formAckSet.get_ack_data(7);
                // Actions 0 to 10 are accepted with no further work. Only action 11 changes
                // carrier data, and an index outside 0 to 11 forces ack 1.
                switch (info.caction_index)
                {
                    case 0:
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                    case 5:
                    case 6:
                    case 7:
                    case 8:
                    case 9:
                    case 10:
                        break;

                    case 11:
                        OutLog("  CA_ProcessWithCarrier()");
                        S3F17_ProceedWithCarrier(eqid, ref info);
                        break;

                    default:
                        OutLog("  ??? action 不明");
                        sdata.caack = 1;
                        ack = 1;
                        break;
                }
                // Any nonzero ack sends three errors with codes 1, 3 and 5 (2i + 1).
                if (ack != 0)
                {
                    err_count = 3;
                }
                sdata = new ObdeLia.DshCarActionRsp(ack);
                int i = 0;
                while (i < err_count)
                {
                    sdata.add_error((2 * i) + 1, "err_text" + i.ToString());
                    i++;
                }
            }
            else
            {
                ack = 1;
                err_count = 1;
                sdata = new ObdeLia.DshCarActionRsp(ack);
                sdata.add_error(0x63, "Msg Format Error");
            }
            ObdeLia.PrilavelS3F18Response response = new ObdeLia.PrilavelS3F18Response(eqid);
            ei = response.response(trid, ref sdata);
            // The follow-up runs only after the reply and only for ack 0. With a load workflow
            // present, the S3F17 request is posted in the port-associated or slot-map-verify-end
            // states. Without a load workflow, the action is only displayed.
            if (ack == 0)
            {
                if (DshWpInfo.wp_load != null)
                {
                    int state = DshWpInfo.get_load_state();
                    if ((state == DshWpInfo.SOPE_PORT_ASSOCIATED) || (state == DshWpInfo.SOPE_SLOTMAP_VERIFY_END))
                    {
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_MSG_S3F17, 0, 0, IntPtr.Zero, IntPtr.Zero);
                    }
                }
                else
                {
                    disp_car_act_info.disp_DshCardAction(ref info);
                }
            }
            info.Dispose();
            sdata.Dispose();
            response.Dispose();
        }

        /// <summary>
        /// Loads the named carrier, seeds its capacity from default_capacity, and applies every
        /// attribute through DoS3F17Proc. When content map attribute 5 is present, each mapped slot
        /// has its substrate record created or updated with its lot id, and the carrier slot takes
        /// that substrate id. The first lot and substrate ids, plus the usage and location
        /// attributes, go to status variables. The carrier is then saved again.
        /// </summary>
        public static void S3F17_ProceedWithCarrier(int eqid, ref ObdeLia.PrilavelCarAction info)
        {
            int ei = 0;
            int count = 0;
            string carid = info.carid;
            int port_associated = 0;
            int read_slotmap = 0;
            ObdeLia.DshCar car = new ObdeLia.DshCar(eqid, carid);
            ObdeLia.DshSubst subst = new ObdeLia.DshSubst(eqid);
            car.get(carid);
            car.capacity = info.default_capacity;
            OutLog("   s3f17 carid=" + carid);
            ei = DoS3F17Proc(eqid, ref info, ref car);
            count = car.slot_count;
            if (DshWpInfo.wp_load != null)
            {
                int state = DshWpInfo.get_load_state();
                if (state == DshWpInfo.SOPE_PORT_ASSOCIATED)
                {
                    port_associated = 1;
                }
                if (state == DshWpInfo.SOPE_READ_SLOTMAP)
                {
                    read_slotmap = 1;
                }
                // The shared DshWpInfo values are set only in the port-associated state.
                // read_slotmap is used only for the log line at the end.
                if (port_associated == 1)
                {
                    port_associated = 1;
                    DshWpInfo.v_slot_count = count;
                    DshWpInfo.v_location = car.location;
                    DshWpInfo.v_usage = car.usage;
                }
            }
            int map_pos = info.get_attr_pos(5);
            OutLog(" info.get_attr_pos(dsh_const.CA_ContentMap)=" + map_pos.ToString());
            // Without a content map the method returns here. The carrier stays as DoS3F17Proc
            // saved it, and no status variables are written.
            if (map_pos < 0)
            {
                return;
            }
            ObdeLia.DshSV sv;
            DshWpInfo.v_subst_count = 0;
            // ListCount treats a null list as empty. For example, 3 substrate ids and 5 lot ids
            // with a 25-slot carrier process 3 slots.
            int mapCount = Math.Min(ListCount(info.list[map_pos].content_map.subst_list), ListCount(info.list[map_pos].content_map.lotid_list));
            int i = 0;
            while ((i < count) && (i < mapCount))
            {
                string subst_id = info.list[map_pos].content_map.subst_list[i];
                subst = new ObdeLia.DshSubst(eqid, subst_id);
                ei = subst.get(subst_id);
                // A nonzero get result leads to alloc_id before the lot id is assigned and the
                // record is saved.
                if (ei != 0)
                {
                    subst.alloc_id(subst_id);
                }
                subst.lot_id = info.list[map_pos].content_map.lotid_list[i];
                if (port_associated == 1)
                {
                    DshWpInfo.v_subst_count++;
                }
                subst.set();
                // slot_list uses the same index as the map, so the car.set() call below stores
                // these substrate ids.
                car.slot_list[i].mid = subst_id;
                i++;
            }
            ObdeLia.DshSV map_sv = new ObdeLia.DshSV(eqid, 0x200f);
            // Only the first lot id and the first substrate id are published. Each write is
            // guarded so that an empty list writes nothing.
            if (ListCount(info.list[map_pos].content_map.lotid_list) > 0)
            {
                map_sv.set_value(info.list[map_pos].content_map.lotid_list[0]);
            }
            map_sv = new ObdeLia.DshSV(eqid, 0x2010);
            if (ListCount(info.list[map_pos].content_map.subst_list) > 0)
            {
                map_sv.set_value(info.list[map_pos].content_map.subst_list[0]);
            }
            // Attributes 10 and 6 are the ones DoProceedWithCarrier reads usage and location from.
            // Each is written to its status variable only when present.
            int attr_pos = info.get_attr_pos(10);
            if (attr_pos >= 0)
            {
                sv = new ObdeLia.DshSV(eqid, 0x2013);
                sv.set_value(info.list[attr_pos].usage);
            }
            attr_pos = info.get_attr_pos(6);
            if (attr_pos >= 0)
            {
                sv = new ObdeLia.DshSV(eqid, 0x2014);
                sv.set_value(info.list[attr_pos].location);
            }
            car.set();
            OutLog("  check_sim_state-1 ");
            if (port_associated == 1)
            {
                DshWpInfo.v_slot_count = count;
            }
            if (read_slotmap == 1)
            {
                OutLog("  check_sim_state-SOPE_READ_SLOTMAP ");
            }
        }

        /// <summary>
        /// Applies the attributes in order, stops at the first nonzero result, and saves the
        /// carrier only if every result was 0. DoProceedWithCarrier returns 0 on every path, so
        /// every attribute is applied and the carrier is saved.
        /// </summary>
        public static int DoS3F17Proc(int eqid, ref ObdeLia.PrilavelCarAction info, ref ObdeLia.DshCar car_class)
        {
            int ret = 0;
            int i = 0;
            while ((ret == 0) && (i < info.count))
            {
                ret |= DoProceedWithCarrier(eqid, ref info, ref info.list[i], ref car_class);
                i++;
            }
            if (ret == 0)
            {
                car_class.set();
            }
            return ret;
        }

        /// <summary>
        /// Copies one attribute into the carrier, chosen by attr_index: 2 capacity, 3 access
        /// status, 4 id status, 5 capacity plus slots, 6 location, 8 map status and 10 usage.
        /// Indexes 1, 7, 9 and any unlisted value change nothing.
        /// </summary>
        public static int DoProceedWithCarrier(int eqid, ref ObdeLia.PrilavelCarAction info, ref ObdeLia.PrilavelCarActionPara pinfo, ref ObdeLia.DshCar car_class)
        {
            int ret = 0;
            switch (pinfo.attr_index)
            {
                case 1:
                    return ret;

                case 2:
                    car_class.capacity = pinfo.capacity;
                    break;

                case 3:
                    car_class.acc_status = pinfo.access_status;
                    break;

                case 4:
                    car_class.id_status = pinfo.id_status;
                    break;

                case 5:
                {
                    car_class.capacity = pinfo.capacity;
                    OutLog("Do_ProceedWithCarrier capacity=" + car_class.capacity.ToString());
                    // Slots are added up to the capacity and the shortest of the slot id, lot id
                    // and substrate id lists. For example, capacity 25 with 25 slot ids, 25 lot
                    // ids and 10 substrate ids adds 10 slots, each with its state set to its slot
                    // id value.
                    int slotLimit = Math.Min(ListCount(pinfo.slot_map.slotid_list), Math.Min(ListCount(pinfo.content_map.lotid_list), ListCount(pinfo.content_map.subst_list)));
                    int i = 0;
                    while ((i < pinfo.capacity) && (i < slotLimit))
                    {
                        ObdeLia.PrilavelCarSlot slot = new ObdeLia.PrilavelCarSlot(pinfo.slot_map.slotid_list[i], pinfo.content_map.lotid_list[i], pinfo.content_map.subst_list[i], pinfo.location) {
                            state = pinfo.slot_map.slotid_list[i]
                        };
                        car_class.add(slot);
                        i++;
                    }
                    break;
                }
                case 6:
                    car_class.location = pinfo.location;
                    break;

                case 7:
                    return ret;

                case 8:
                    car_class.map_status = pinfo.map_status;
                    break;

                case 9:
                    break;

                case 10:
                    car_class.usage = pinfo.usage;
                    break;
            }
            return ret;
        }

        public static void s3f17_PodAction(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
        }

        private static int PodActionProc(int eqid, ref ObdeLia.TPACT_INFO info)
        {
            return 0;
        }

        /// <summary>
        /// Returns 0 for a null collection, so decoded lists that are missing act as empty.
        /// </summary>
        private static int ListCount(System.Collections.ICollection items)
        {
            return (items == null) ? 0 : items.Count;
        }
    }
}
