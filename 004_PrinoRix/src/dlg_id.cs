/*
 * Shows two modal dialogs and returns what the user entered after each form closes.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class dlg_id
    {
        public static int DlgBox(string tit, string inst, string msg, ref string newmsg)
        {
            using (formDLG box = new formDLG())
            {
                box.setCaption(tit);
                box.setLabCap(inst);
                box.setMsg(msg);
                box.ShowDialog();
                // newmsg and result are read after ShowDialog returns but before the using block
                // disposes the form.
                newmsg = box.newmsg;
                return box.result;
            }
        }

        public static bool DlgConfirm(string tit, string inst)
        {
            using (formDlgOkCancel cfm = new formDlgOkCancel())
            {
                cfm.caption = tit;
                cfm.message = inst;
                cfm.ShowDialog();
            }
            // The confirm result is a static field of formDlgOkCancel, so it can be read after
            // disposal and holds the outcome of the last dialog shown.
            return formDlgOkCancel.result;
        }
    }

}
