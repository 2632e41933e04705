using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ObdeLia;

namespace PrinoRix
{
    /// <summary>
    /// 1次Msg送信: sends SxFy (W-bit as checked) with an optional ASCII item to formMain's current
    /// eqid through GemSendPrimary, and logs the reply.
    /// </summary>
    public partial class formSendReq : Form
    {
        private static prilavel_api.CallbackSendPrimary cback_send = new prilavel_api.CallbackSendPrimary(callback_send);

        public formSendReq()
        {
            InitializeComponent();
        }

        private void formSendReq_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;
        }

        private void formSendReq_FormClosing(object sender, FormClosingEventArgs e)
        {
            formMain.fm.btnMsgSend.Enabled = true;
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }

        private void btnSend_Click(object sender, EventArgs e)
        {
            DshMessage smsg = new DshMessage();
            smsg.stream = Convert.ToInt32(txtStream.Text);
            smsg.function = Convert.ToInt32(txtFunction.Text);
            smsg.wbit = chkWbit.Checked ? 1 : 0;
            string text = txtData.Text;
            smsg.length = 16 + text.Length;
            smsg.buffer = Marshal.AllocCoTaskMem(smsg.length);
            HSMS.D_InitItemPut(ref smsg);
            if (text != "") HSMS.D_PutItem(ref smsg, HSMS.F_A, text, text.Length);

            int eqid = formMain.fm.eqid;
            int ei;
            OutLog("  S" + smsg.stream + "F" + smsg.function + " W=" + smsg.wbit + " send");
            if (formMain.fm.get_send_mode() == 0)
            {
                IntPtr rptr = IntPtr.Zero;
                ei = prilavel_api.GemSendPrimary(eqid, ref smsg, ref rptr, cback_send, 18);
                OutLog("  GemSendPrimary() ei = " + ei);
            }
            else
            {
                DshMessage rmsg = new DshMessage();
                ei = prilavel_api.GemSendPrimary(eqid, ref smsg, ref rmsg, (prilavel_api.CallbackSendPrimary)null, 0);
                OutLog("  GemSendPrimary() send_wait ei = " + ei);
                if (ei == 0 && rmsg.buffer != IntPtr.Zero)
                {
                    disp_reply(ref rmsg);
                    DshLib.DshFreeMessage(ref rmsg);
                }
            }
            Marshal.FreeCoTaskMem(smsg.buffer);
        }

        private static void disp_reply(ref DshMessage rmsg)
        {
            OutLog("  reply S" + rmsg.stream + "F" + rmsg.function + " length = " + rmsg.length);
        }

        private static int callback_send(int eqid, int end_status, IntPtr rmsg, uint upara)
        {
            OutLog("  ! send primary callback() end_status = " + end_status);
            if (end_status == 0 && rmsg != IntPtr.Zero)
            {
                DshMessage m = (DshMessage)Marshal.PtrToStructure(rmsg, typeof(DshMessage));
                disp_reply(ref m);
            }
            return 0;
        }
    }
}
