/*
 * Shows two modal dialogs: DlgBox sets caption, label and message on formDLG, then after it closes
 * copies its edited text into newmsg and returns its result; DlgConfirm returns the static
 * formDlgOkCancel.result.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class dlg_id
    {
        public static int DlgBox(string tit, string inst, string msg, ref string newmsg )
        {
            formDLG dlg = new formDLG();
			dlg.setCaption(tit);
			dlg.setLabCap(inst);
			dlg.setMsg(msg);
            dlg.ShowDialog();
            newmsg = dlg.newmsg;
            return dlg.result;

        }

        public static bool DlgConfirm(string tit, string inst)
        {
            formDlgOkCancel dlg = new formDlgOkCancel();
            dlg.caption = tit;
            dlg.message = inst;

            dlg.ShowDialog();

            return formDlgOkCancel.result;

        }
    }
}
