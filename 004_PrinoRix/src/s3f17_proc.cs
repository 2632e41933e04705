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
            int num = ObdeLia.dsh_lib.DshGetS3F17ActionObjectIndex(ref smsg);
            OutLog(" action_obj=" + num.ToString());
            if (num == 0)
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
            int num2 = 0;
            ObdeLia.DshCarActionRsp sdata = new ObdeLia.DshCarActionRsp(eqid);
            ObdeLia.PrilavelCarAction info = new ObdeLia.PrilavelCarAction(eqid);
            int num3 = info.decode(ref smsg);
            if (num3 == 0)
            {
                ack = formAckSet.get_ack_data(7);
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
                        break;
                }
                if (ack != 0)
                {
                    num2 = 3;
                }
                sdata = new ObdeLia.DshCarActionRsp(ack);
                int index = 0;
                while (index < num2)
                {
                    sdata.add_error((2 * index) + 1, "err_text" + index.ToString());
                    index++;
                }
            }
            else
            {
                ack = 1;
                num2 = 1;
                sdata = new ObdeLia.DshCarActionRsp(ack);
                sdata.add_error(0x63, "Msg Format Error");
            }
            ObdeLia.PrilavelS3F18Response response = new ObdeLia.PrilavelS3F18Response(eqid);
            num3 = response.response(trid, ref sdata);
            if (ack == 0)
            {
                if (DshWpInfo.wp_load != null)
                {
                    int num4 = DshWpInfo.get_load_state();
                    if ((num4 == 4) || (num4 == 8))
                    {
                        DshWpInfo.send_wp_msg(1, 0x311, 0, 0, IntPtr.Zero, IntPtr.Zero);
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

        public static void S3F17_ProceedWithCarrier(int eqid, ref ObdeLia.PrilavelCarAction info)
        {
            int num = 0;
            int count = 0;
            string carid = info.carid;
            int num3 = 0;
            int num4 = 0;
            ObdeLia.DshCar car = new ObdeLia.DshCar(eqid, carid);
            ObdeLia.DshSubst subst = new ObdeLia.DshSubst(eqid);
            car.get(carid);
            car.capacity = info.default_capacity;
            OutLog("   s3f17 carid=" + carid);
            num = DoS3F17Proc(eqid, ref info, ref car);
            count = car.slot_count;
            if (DshWpInfo.wp_load != null)
            {
                int num5 = DshWpInfo.get_load_state();
                if (num5 == 4)
                {
                    num3 = 1;
                }
                if (num5 == 7)
                {
                    num4 = 1;
                }
                if (num3 == 1)
                {
                    num3 = 1;
                    DshWpInfo.v_slot_count = count;
                    DshWpInfo.v_location = car.location;
                    DshWpInfo.v_usage = car.usage;
                }
            }
            int index = info.get_attr_pos(5);
            OutLog(" info.get_attr_pos(dsh_const.CA_ContentMap)=" + index.ToString());
            if (index < 0)
            {
                return;
            }
            ObdeLia.DshSV sv;
            DshWpInfo.v_subst_count = 0;
            int mapCount = Math.Min(ListCount(info.list[index].content_map.subst_list), ListCount(info.list[index].content_map.lotid_list));
            int num7 = 0;
            while ((num7 < count) && (num7 < mapCount))
            {
                string str = info.list[index].content_map.subst_list[num7];
                subst = new ObdeLia.DshSubst(eqid, str);
                num = subst.get(str);
                if (num != 0)
                {
                    subst.alloc_id(str);
                }
                subst.lot_id = info.list[index].content_map.lotid_list[num7];
                if (num3 == 1)
                {
                    DshWpInfo.v_subst_count++;
                }
                subst.set();
                car.slot_list[num7].mid = str;
                num7++;
            }
            ObdeLia.DshSV sv2 = new ObdeLia.DshSV(eqid, 0x200f);
            if (ListCount(info.list[index].content_map.lotid_list) > 0)
            {
                sv2.set_value(info.list[index].content_map.lotid_list[0]);
            }
            sv2 = new ObdeLia.DshSV(eqid, 0x2010);
            if (ListCount(info.list[index].content_map.subst_list) > 0)
            {
                sv2.set_value(info.list[index].content_map.subst_list[0]);
            }
            int num8 = info.get_attr_pos(10);
            if (num8 >= 0)
            {
                sv = new ObdeLia.DshSV(eqid, 0x2013);
                sv.set_value(info.list[num8].usage);
            }
            num8 = info.get_attr_pos(6);
            if (num8 >= 0)
            {
                sv = new ObdeLia.DshSV(eqid, 0x2014);
                sv.set_value(info.list[num8].location);
            }
            car.set();
            OutLog("  check_sim_state-1 ");
            if (num3 == 1)
            {
                DshWpInfo.v_slot_count = count;
            }
            if (num4 == 1)
            {
                OutLog("  check_sim_state-SOPE_READ_SLOTMAP ");
            }
        }

        public static int DoS3F17Proc(int eqid, ref ObdeLia.PrilavelCarAction info, ref ObdeLia.DshCar car_class)
        {
            int num = 0;
            int num2 = 0;
            while ((num == 0) && (num2 < info.count))
            {
                num |= DoProceedWithCarrier(eqid, ref info, ref info.list[num2], ref car_class);
                num2++;
            }
            if (num == 0)
            {
                car_class.set();
            }
            return num;
        }

        public static int DoProceedWithCarrier(int eqid, ref ObdeLia.PrilavelCarAction info, ref ObdeLia.PrilavelCarActionPara pinfo, ref ObdeLia.DshCar car_class)
        {
            int num = 0;
            switch (pinfo.attr_index)
            {
                case 1:
                    return num;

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
                    int slotLimit = Math.Min(ListCount(pinfo.slot_map.slotid_list), Math.Min(ListCount(pinfo.content_map.lotid_list), ListCount(pinfo.content_map.subst_list)));
                    int index = 0;
                    while ((index < pinfo.capacity) && (index < slotLimit))
                    {
                        ObdeLia.PrilavelCarSlot slot = new ObdeLia.PrilavelCarSlot(pinfo.slot_map.slotid_list[index], pinfo.content_map.lotid_list[index], pinfo.content_map.subst_list[index], pinfo.location) {
                            state = pinfo.slot_map.slotid_list[index]
                        };
                        car_class.add(slot);
                        index++;
                    }
                    break;
                }
                case 6:
                    car_class.location = pinfo.location;
                    break;

                case 7:
                    return num;

                case 8:
                    car_class.map_status = pinfo.map_status;
                    break;

                case 9:
                    break;

                case 10:
                    car_class.usage = pinfo.usage;
                    break;
            }
            return num;
        }

        public static void s3f17_PodAction(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
        }

        private static int PodActionProc(int eqid, ref ObdeLia.TPACT_INFO info)
        {
            return 0;
        }

        private static int ListCount(System.Collections.ICollection items)
        {
            return (items == null) ? 0 : items.Count;
        }
    }
}
