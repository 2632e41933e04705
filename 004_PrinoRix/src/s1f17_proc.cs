/*
 * Handles an S1F17 online request by switching the monitor form to control mode 1 when the form
 * exists, then replying with S1F18 using the configured ack at index 1.
 */
namespace PrinoRix
{
    internal class s1f17_proc
    {
        public static void s1f17(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            DshLog.log(" S1F17 : Online Request\n");
            if (formMain.f_monitor != null)
            {
                formMain.f_monitor.change_control(1);
            }
            int ack = formAckSet.get_ack_data(1);
            ObdeLia.PrilavelS1F18Response response = new ObdeLia.PrilavelS1F18Response(eqid);
            response.response(trid, ack);
            response.Dispose();
        }
    }
}
