using System;
using System.Windows.Forms;

namespace CTestApp
{
    public static class Program
    {
        /// <summary>Runs the door access test window; closing it ends the process.</summary>
        [STAThread]
        public static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new TestDoorNewForm());
        }
    }
}
