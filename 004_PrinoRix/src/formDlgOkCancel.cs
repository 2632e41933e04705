using System;
using System.Windows.Forms;

namespace PrinoRix
{
    //
    // OK / Cancel の確認ダイアログ  (OK で result = true)
    //
    public partial class formDlgOkCancel : Form
    {
        public static bool result;
        public string caption;
        public string message;

        public formDlgOkCancel()
        {
            InitializeComponent();
        }

        private void formDlgOkCancel_Load(object sender, EventArgs e)
        {
            this.Text = caption;
            labMsg.Text = message;
            result = false;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            result = true;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            result = false;
            this.Close();
        }
    }
}
