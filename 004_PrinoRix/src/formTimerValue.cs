using System;
using System.Windows.Forms;

namespace PrinoRix
{
    /// <summary>
    /// Asks for the grid refresh period; OK sends it in seconds to f_h as message 3018.
    /// </summary>
    public partial class formTimerValue : Form
    {
        public int cur_time_value;
        public IntPtr f_h;

        public formTimerValue()
        {
            InitializeComponent();
        }

        private void formTimerValue_Load(object sender, EventArgs e)
        {
            txtV.Text = cur_time_value.ToString();
            cbInterval.Text = cur_time_value.ToString();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            int sec;
            if (!int.TryParse(cbInterval.Text.Trim(), out sec) || sec < 1) return;
            WinAPI.SendMessage(f_h, 3018, sec, 0);
            this.Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
