/*
 * Starts the Windows Forms application on a single-threaded apartment thread and runs formMain as
 * the main window until it is closed.
 */
using System;
using System.Windows.Forms;

namespace PrinoRix
{
    static class Program
    {
        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new formMain());
        }
    }
}
