namespace DlgVerifyCtrl
{
    using System.Windows.Forms;

    internal static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [System.STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            // Must run before any window is created, so keep it ahead of new DlgVerify().
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new DlgVerify());
        }
    }
}
