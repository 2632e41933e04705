using System.Windows.Forms;

namespace PrinoRix
{
    class dlg_Yn
    {
        // 0 : はい
        public static int DlgBox(string tit, string msg)
        {
            if (MessageBox.Show(msg, tit, MessageBoxButtons.YesNo) == DialogResult.Yes) return 0;
            return 1;
        }
    }
}
