using System;
using System.Windows.Forms;
using RPSServicePack;

namespace RPS_6_10_ServicePack
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // Runs the single installer form; its Load handler reads the registry and chooses
            // which buttons are shown.
            Application.Run(new ServicePack());
        }
    }
}
