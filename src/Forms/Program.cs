/*
 * Turns on visual styles and runs the main board; the application ends when that form closes.
 */
using System;
using System.Windows.Forms;
using Project3.Forms;

namespace Project3
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new FrmMainBoard());
        }
    }
}
