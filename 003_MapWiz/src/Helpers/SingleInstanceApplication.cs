/*
 * Application subclass that ties the service hosts' lifetime to the UI: hosts open on startup, the
 * main window is then shown, and hosts close on exit.
 */
using System.Windows;
using MapWiz.Helpers;
using WKFS.Wiz.Logging;


namespace MapWiz.Helpers
{
    public class SingleInstanceApplication : Application
    {
        protected override void OnStartup(StartupEventArgs e)
        {
            // Services open before the base Startup handlers run; OnExit closes them.
            MapWizServiceHost.Start();
            base.OnStartup(e);
            MainWindow mainWindow = new MainWindow();
            mainWindow.Show();
        }

        protected override void OnExit(ExitEventArgs e)
        {
            // Exit handlers from the base call run while the hosts are still open.
            base.OnExit(e);
            MapWizServiceHost.Stop();
        }
    }
}
