/*
 * Handles an S1F15 offline request by reading the configured ack at index 0, switching the monitor
 * form to control mode 0 when the form exists, and replying with S1F16 carrying that ack.
 */
namespace PrinoRix
{
    internal class s1f15_proc
    {
        public static void s1f15(int eqid, uint trid, ref ObdeLia.DshMessage smsg)
        {
            DshLog.log(" S1F15 : Offline Request\n");
            int ack = formAckSet.get_ack_data(0);
            if (formMain.f_monitor != null)
            {
                formMain.f_monitor.change_control(0);
            }
            ObdeLia.PrilavelS1F16Response response = new ObdeLia.PrilavelS1F16Response(eqid);
            response.response(trid, ack);
            response.Dispose();
        }
    }
}
