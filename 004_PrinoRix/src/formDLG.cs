using System;
using System.Windows.Forms;

namespace PrinoRix
{
    public partial class formDLG : Form
    {
        public int result;
        public string newmsg;

        public formDLG()
        {
            InitializeComponent();
        }

        private void formDLG_Load(object sender, EventArgs e)
        {
            this.Top = 200;
            this.Left = 400;
            result = 1;
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            result = 0;
            newmsg = txtMsg.Text;
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            result = 1;
            this.Close();
        }

        public void setCaption(string str)
        {
            this.Text = str;
        }

        public void setLabCap(string str)
        {
            labCap.Text = str;
        }

        public void setMsg(string str)
        {
            txtMsg.Text = str;
            newmsg = str;
        }
    }
}
