/*
 * Entry point that sets the log category and WinForms rendering defaults, then passes the
 * command-line arguments to a SingleInstanceManager.
 */
using MapWiz.Helpers;
using WKFS.Wiz.Logging;

namespace MapWiz
{
    public class Program
    {
        /// <summary>
        /// WPF and WinForms UI require a single-threaded apartment on the main thread.
        /// </summary>
        [System.STAThreadAttribute()]
        public static void Main(string[] args)
        {
            LogWriterInstances.ApplicationLogCategory = "CRAWizMapper";
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);

            SingleInstanceManager manager = new SingleInstanceManager();
            manager.Run(args);
        }
    }
}
