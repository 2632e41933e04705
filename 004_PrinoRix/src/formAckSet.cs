using System;
using System.IO;
using System.Windows.Forms;

namespace PrinoRix
{
    public partial class formAckSet : Form
    {
        public const int ACK_S1F15 = 0;
        public const int ACK_S1F17 = 1;
        public const int ACK_S2F23 = 2;
        public const int ACK_S2F41 = 3;
        public const int ACK_S2F43 = 4;
        public const int ACK_S2F45 = 5;
        public const int ACK_S2F49 = 6;
        public const int ACK_S3F17 = 7;
        public const int ACK_S3F23 = 8;
        public const int ACK_S3F25 = 9;
        public const int ACK_S3F27 = 10;
        public const int ACK_S7F1 = 11;
        public const int ACK_S7F3 = 12;
        public const int ACK_S7F23 = 13;
        public const int ACK_S10F3 = 14;
        public const int ACK_S10F5 = 15;
        public const int ACK_S14F9 = 16;
        public const int ACK_S14F11 = 17;
        public const int ACK_S15F3 = 18;
        public const int ACK_S15F5 = 19;
        public const int ACK_S15F13 = 20;
        public const int ACK_S16F5 = 21;
        public const int ACK_S16F11 = 22;
        public const int ACK_S16F15 = 23;
        public const int ACK_S16F17 = 24;
        public const int ACK_S16F27 = 25;
        public const int ACK_S3F35 = 26;
        public const int ACK_S14F19 = 27;
        public const int ACK_S14F21 = 28;

        private static int[] ack_list = new int[32];

        public formAckSet()
        {
            InitializeComponent();
        }

        private void formAckSet_Load(object sender, EventArgs e)
        {
            this.Top = 0;
            this.Left = formMain.fm.Left + formMain.fm.Width;

            restore_ack_list();
            set_restore_data();
        }

        private void btnDefault_Click(object sender, EventArgs e)
        {
            set_default();
            btnSet_Click(sender, e);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void formAckSet_FormClosing(object sender, FormClosingEventArgs e)
        {
            save_ack_list();
            formMain.fm.btnAck.Enabled = true;
        }

        private void btnSet_Click(object sender, EventArgs e)
        {
            //-------------------------------------------------------
            ack_list[ACK_S1F15] = cbS1F15.SelectedIndex;
            ack_list[ACK_S1F17] = cbS1F17.SelectedIndex;
            ack_list[ACK_S2F23] = cbS2F23.SelectedIndex;
            ack_list[ACK_S2F41] = cbS2F41.SelectedIndex;
            ack_list[ACK_S2F43] = cbS2F43.SelectedIndex;
            ack_list[ACK_S2F45] = cbS2F45.SelectedIndex;
            ack_list[ACK_S2F49] = cbS2F49.SelectedIndex;
            ack_list[ACK_S3F17] = cbS3F17.SelectedIndex;
            ack_list[ACK_S3F23] = cbS3F23.SelectedIndex;
            ack_list[ACK_S3F25] = cbS3F25.SelectedIndex;
            ack_list[ACK_S3F27] = cbS3F27.SelectedIndex;
            ack_list[ACK_S3F35] = cbS3F35.SelectedIndex;
            ack_list[ACK_S7F1] = cbS7F1.SelectedIndex;
            ack_list[ACK_S7F3] = cbS7F3.SelectedIndex;
            ack_list[ACK_S7F23] = cbS7F23.SelectedIndex;
            ack_list[ACK_S10F3] = cbS10F3.SelectedIndex;
            ack_list[ACK_S10F5] = cbS10F5.SelectedIndex;
            ack_list[ACK_S14F9] = cbS14F9.SelectedIndex;
            ack_list[ACK_S14F11] = cbS14F11.SelectedIndex;
            ack_list[ACK_S14F19] = cbS14F19.SelectedIndex;
            ack_list[ACK_S14F21] = cbS14F21.SelectedIndex;
            ack_list[ACK_S15F3] = cbS15F3.SelectedIndex;
            ack_list[ACK_S15F5] = cbS15F5.SelectedIndex;
            ack_list[ACK_S15F13] = cbS15F13.SelectedIndex;
            ack_list[ACK_S16F5] = cbS16F5.SelectedIndex;
            ack_list[ACK_S16F11] = cbS16F11.SelectedIndex;
            ack_list[ACK_S16F15] = cbS16F15.SelectedIndex;
            ack_list[ACK_S16F17] = cbS16F17.SelectedIndex;
            ack_list[ACK_S16F27] = cbS16F27.SelectedIndex;
            //-------------------------------------------------------
        }

        // *****************************************************
        private void set_default()
        {
            cbS1F15.SelectedIndex = 0;
            cbS1F17.SelectedIndex = 0;
            cbS2F23.SelectedIndex = 0;
            cbS2F41.SelectedIndex = 0;
            cbS2F43.SelectedIndex = 0;
            cbS2F45.SelectedIndex = 0;
            cbS2F49.SelectedIndex = 0;
            cbS3F17.SelectedIndex = 0;
            cbS3F23.SelectedIndex = 0;
            cbS3F25.SelectedIndex = 0;
            cbS3F27.SelectedIndex = 0;
            cbS3F35.SelectedIndex = 0;
            cbS7F1.SelectedIndex = 0;
            cbS7F3.SelectedIndex = 0;
            cbS7F23.SelectedIndex = 0;
            cbS10F3.SelectedIndex = 0;
            cbS10F5.SelectedIndex = 0;
            cbS14F9.SelectedIndex = 0;
            cbS14F11.SelectedIndex = 0;
            cbS14F19.SelectedIndex = 0;
            cbS14F21.SelectedIndex = 0;
            cbS15F3.SelectedIndex = 0;
            cbS15F5.SelectedIndex = 0;
            cbS15F13.SelectedIndex = 0;
            cbS16F5.SelectedIndex = 1;
            cbS16F11.SelectedIndex = 1;
            cbS16F15.SelectedIndex = 1;
            cbS16F17.SelectedIndex = 1;
            cbS16F27.SelectedIndex = 1;
        }

        //   シェア関数-----------------------------------------------
        public static int get_ack_data(int index)
        {
            return ack_list[index];
        }

        private void save_ack_list()
        {
            using (StreamWriter sw = File.CreateText("ack_list.txt"))
            {
                for (int i = 0; i <= ACK_S14F21; i++)
                    sw.WriteLine(ack_list[i].ToString());
            }
        }

        public static void restore_ack_list()
        {
            if (File.Exists("ack_list.txt") == false)
            {
                for (int i = 0; i <= ACK_S14F21; i++)
                    ack_list[i] = 0;
                ack_list[ACK_S16F5] = 1;
                ack_list[ACK_S16F11] = 1;
                ack_list[ACK_S16F15] = 1;
                ack_list[ACK_S16F17] = 1;
                ack_list[ACK_S16F27] = 1;
            }
            else
            {
                using (StreamReader sr = new StreamReader("ack_list.txt"))
                {
                    for (int i = 0; i <= ACK_S14F21; i++)
                        ack_list[i] = Convert.ToInt32(sr.ReadLine());
                }
            }
        }

        // ******************************************************
        private void set_restore_data()
        {
            cbS1F15.SelectedIndex = ack_list[ACK_S1F15];
            cbS1F17.SelectedIndex = ack_list[ACK_S1F17];
            cbS2F23.SelectedIndex = ack_list[ACK_S2F23];
            cbS2F41.SelectedIndex = ack_list[ACK_S2F41];
            cbS2F43.SelectedIndex = ack_list[ACK_S2F43];
            cbS2F45.SelectedIndex = ack_list[ACK_S2F45];
            cbS2F49.SelectedIndex = ack_list[ACK_S2F49];
            cbS3F17.SelectedIndex = ack_list[ACK_S3F17];
            cbS3F23.SelectedIndex = ack_list[ACK_S3F23];
            cbS3F25.SelectedIndex = ack_list[ACK_S3F25];
            cbS3F27.SelectedIndex = ack_list[ACK_S3F27];
            cbS3F35.SelectedIndex = ack_list[ACK_S3F35];
            cbS7F1.SelectedIndex = ack_list[ACK_S7F1];
            cbS7F3.SelectedIndex = ack_list[ACK_S7F3];
            cbS7F23.SelectedIndex = ack_list[ACK_S7F23];
            cbS10F3.SelectedIndex = ack_list[ACK_S10F3];
            cbS10F5.SelectedIndex = ack_list[ACK_S10F5];
            cbS14F9.SelectedIndex = ack_list[ACK_S14F9];
            cbS14F11.SelectedIndex = ack_list[ACK_S14F11];
            cbS14F19.SelectedIndex = ack_list[ACK_S14F19];
            cbS14F21.SelectedIndex = ack_list[ACK_S14F21];
            cbS15F3.SelectedIndex = ack_list[ACK_S15F3];
            cbS15F5.SelectedIndex = ack_list[ACK_S15F5];
            cbS15F13.SelectedIndex = ack_list[ACK_S15F13];
            cbS16F5.SelectedIndex = ack_list[ACK_S16F5];
            cbS16F11.SelectedIndex = ack_list[ACK_S16F11];
            cbS16F15.SelectedIndex = ack_list[ACK_S16F15];
            cbS16F17.SelectedIndex = ack_list[ACK_S16F17];
            cbS16F27.SelectedIndex = ack_list[ACK_S16F27];
        }
    }
}
