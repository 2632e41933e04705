using System;
using System.Windows.Forms;

namespace PrinoRix
{
    //
    // 起動時の画面 (一定時間で閉じる)
    //
    public partial class formIntro : Form
    {
        public formIntro()
        {
            InitializeComponent();
        }

        private void formIntro_Load(object sender, EventArgs e)
        {
            picIntro.Image = GemCsDemoV2.Properties.Resources.DshGemLib_Demo;
            timer1.Enabled = true;
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            timer1.Enabled = false;
            this.Close();
        }
    }
}
