using System;
using System.Drawing;
using System.IO;
using System.Security.Permissions;
using System.Windows.Forms;
using DshDgvLib;

namespace PrinoRix
{
    /// <summary>
    /// Grid window for one data category chosen by x_dgv; the timer state is kept per category in a
    /// text file.
    /// </summary>
    public partial class formDgv : Form
    {
        private formMain fm;

        public const int XDGV_EC = 0;
        public const int XDGV_SV = 1;
        public const int XDGV_DV = 2;
        public const int XDGV_V = 3;
        public const int XDGV_CE = 4;
        public const int XDGV_RP = 5;
        public const int XDGV_AL = 6;

        public static Color CLM_HEADER_BACK_COLOR = Color.FromArgb(0, 255, 0);
        public static Color CLM0_BACK_COLOR = Color.FromArgb(235, 235, 235);

        private static string[] TIMER_FILE_TAB = new string[] { "timer_ec", "timer_sv", "timer_dv", "timer_v",
                                                                "timer_ce", "timer_rp", "timer_al" };

        private int time_interval = 3;
        public Form f_caller = null;
        /// <summary>
        /// Zero makes FormClosing notify f_caller with message 3009; any other value skips the notice.
        /// </summary>
        public int close_flag = 0;
        public int x_dgv = 0;
        private class_dgv_v class_dgv_ec = null;
        private class_dgv_v class_dgv_sv = null;
        private class_dgv_v class_dgv_dv = null;
        private class_dgv_v class_dgv_v = null;
        private class_dgv_CE class_dgv_ce = null;
        private class_dgv_Report class_dgv_rp = null;
        private class_dgv_Alarm class_dgv_al = null;
        private string[] html_name = new string[] { "EC", "SV", "DVVAL", "V", "CE", "Report", "Alarm" };

        public formDgv()
        {
            InitializeComponent();
        }

        public void set_XDGV(int x)
        {
            x_dgv = x;
        }

        private void formDgv_Load(object sender, EventArgs e)
        {
            fm = formMain.fm;

            this.Top = 20;
            this.Left = 40;
            // アイコン表示
            this.Icon = fm.Icon;

            set_timer_menu_onoff(false);
            restore_refresh_timer();

            create_dgv_class();

            timer1.Interval = 3000;
            timer1.Enabled = false;
            // menuTimerOn disabled means the saved state was ON.
            if (menuTimerOn.Enabled == false)
            {
                timer1.Enabled = true;
            }
        }

        private void formDgv_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (close_flag == 0)
            {
                WinAPI.SendMessage(f_caller.Handle, 3009, 0, 0);
            }
            save_refresh_timer();
        }

        private void menuExit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void mrenuRefresh_Click(object sender, EventArgs e)
        {
            refresh_dgv();
        }

        private void create_dgv_class()
        {
            switch (x_dgv)
            {
                case XDGV_EC:
                    class_dgv_ec = new class_dgv_v(f_caller, this, dgv, x_dgv);
                    class_dgv_ec.show_data();
                    break;
                case XDGV_SV:
                    class_dgv_sv = new class_dgv_v(f_caller, this, dgv, x_dgv);
                    class_dgv_sv.show_data();
                    break;
                case XDGV_DV:
                    class_dgv_dv = new class_dgv_v(f_caller, this, dgv, x_dgv);
                    class_dgv_dv.show_data();
                    break;
                case XDGV_V:
                    class_dgv_v = new class_dgv_v(f_caller, this, dgv, x_dgv);
                    class_dgv_v.show_data();
                    break;
                case XDGV_CE:
                    class_dgv_ce = new class_dgv_CE(f_caller, this, dgv, x_dgv);
                    class_dgv_ce.show_data();
                    break;
                case XDGV_RP:
                    class_dgv_rp = new class_dgv_Report(f_caller, this, dgv, x_dgv);
                    class_dgv_rp.show_data();
                    break;
                case XDGV_AL:
                    class_dgv_al = new class_dgv_Alarm(f_caller, this, dgv, x_dgv);
                    class_dgv_al.show_data();
                    break;
            }
        }

        private void refresh_dgv()
        {
            switch (x_dgv)
            {
                case XDGV_EC:
                    class_dgv_ec.refresh_dgv();
                    break;
                case XDGV_SV:
                    class_dgv_sv.refresh_dgv();
                    break;
                case XDGV_DV:
                    class_dgv_dv.refresh_dgv();
                    break;
                case XDGV_V:
                    class_dgv_v.refresh_dgv();
                    break;
                case XDGV_CE:
                    class_dgv_ce.refresh_dgv();
                    break;
                case XDGV_RP:
                    class_dgv_rp.refresh_dgv();
                    break;
                case XDGV_AL:
                    class_dgv_al.refresh_dgv();
                    break;
            }
        }

        private void menuTimerInterval_Click(object sender, EventArgs e)
        {
            formTimerValue ct = new formTimerValue();
            ct.cur_time_value = time_interval;
            ct.f_h = this.Handle;
            ct.ShowDialog();
        }

        [PermissionSet(SecurityAction.Demand, Name = "FullTrust")]
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 3018:
                    // WParam carries seconds.
                    time_interval = (int)m.WParam;
                    timer1.Interval = time_interval * 1000;
                    break;
            }
            base.WndProc(ref m);
        }

        private void timer1_Tick(object sender, EventArgs e)
        {
            refresh_dgv();
        }

        private void menuTimerOn_Click(object sender, EventArgs e)
        {
            set_timer_menu_onoff(true);
        }

        private void menuTimerOff_Click(object sender, EventArgs e)
        {
            set_timer_menu_onoff(false);
        }

        /// <summary>
        /// Line one is ON or OFF, line two is seconds; a missing file keeps the defaults.
        /// </summary>
        private void restore_refresh_timer()
        {
            string fpath = fm.BASE_DIR + "\\" + TIMER_FILE_TAB[x_dgv] + ".txt";
            string sline;
            if (File.Exists(fpath))
            {
                StreamReader sr = new StreamReader(fpath);

                sline = sr.ReadLine();
                if (sline != null)
                {
                    if (sline == "ON")
                    {
                        set_timer_menu_onoff(true);
                    }
                    else
                    {
                        set_timer_menu_onoff(false);
                    }
                    sline = sr.ReadLine();
                    if (sline != null)
                    {
                        int vi = Convert.ToInt32(sline);
                        if ((vi >= 1 && vi <= 10) == false)
                        {
                            vi = 3;
                        }
                        time_interval = vi;
                        timer1.Interval = vi * 1000;
                    }
                }

                sr.Close();
            }
        }

        private void save_refresh_timer()
        {
            string fpath = fm.BASE_DIR + "\\" + TIMER_FILE_TAB[x_dgv] + ".txt";
            StreamWriter sw = new StreamWriter(fpath);
            string val = "ON";
            if (menuTimerOn.Enabled == true)
            {
                val = "OFF";
            }
            sw.WriteLine(val);
            sw.WriteLine(time_interval.ToString());

            sw.Close();
        }

        private void set_timer_menu_onoff(bool f)
        {
            menuTimerOn.Enabled = (f == false);
            menuTimerOff.Enabled = f;
            timer1.Enabled = f;
        }

        private void menuHtml_Click(object sender, EventArgs e)
        {
            DateTime dt = DateTime.Now;
            string now_str = dt.ToString("yyyy/MM/dd-HH:mm:ss");

            string htmlname = html_name[x_dgv] + "_info.html";
            string title = html_name[x_dgv] + " - 情報一覧表　　　　" + now_str;
            htmlname = DshDgvHtml.InputHtmFileName(htmlname);
            if (htmlname == "")
            {
                return;
            }

            DshDgvHtml.MakeHtmlFile(this.dgv, htmlname, title);
            DshDgvHtml.ShowHtml(htmlname);
        }
    }
}
