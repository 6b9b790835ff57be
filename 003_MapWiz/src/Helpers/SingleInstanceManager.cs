/*
 * Allows only one copy of the WPF application to run, by hosting it inside the Visual Basic
 * single-instance framework. On first launch, OnStartup checks the parent process, then creates
 * and runs the WPF application object, blocking until it exits. The framework routes each later
 * launch to OnStartupNextInstance in the first process, which brings the existing main window
 * forward.
 */
using MapWiz.Utility;
using Microsoft.VisualBasic.ApplicationServices;
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Threading;

namespace MapWiz.Helpers
{
    public class SingleInstanceManager : Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
    {
        public SingleInstanceManager()
        {
            // With this on, a later launch signals the running process instead of running its own
            // OnStartup.
            IsSingleInstance = true;
        }

        private SingleInstanceApplication app = null;

        protected override bool OnStartup(Microsoft.VisualBasic.ApplicationServices.StartupEventArgs e)
        {
            Process parentProcess = ParentProcessUtilities.GetParentProcess();

            // Outside a debugger, startup is refused unless the main window title of the process
            // returned by GetParentProcess begins with the fixed prefix.
            if(!Debugger.IsAttached && !parentProcess.MainWindowTitle.StartsWith("CRA Wiz"))
            {
                MessageBox.Show("This application can only run from inside CRAWiz®.",
                   "CRAWiz® Maping", MessageBoxButton.OK, MessageBoxImage.Hand);
                return false;

            }
            app = new SingleInstanceApplication();
            app.DispatcherUnhandledException += new DispatcherUnhandledExceptionEventHandler(app_DispatcherUnhandledException);
            app.Run();
            // Returning false tells the base class not to go on to run a main form of its own; by
            // this point Run has already returned.
            return false;
        }

        void app_DispatcherUnhandledException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e)
        {
            // Do Nothing
        }

        protected override void OnStartupNextInstance(StartupNextInstanceEventArgs eventArgs)
        {
            base.OnStartupNextInstance(eventArgs);
            // app is assigned in the first instance's OnStartup, and the null check on MainWindow
            // covers a second launch arriving before a main window exists.
            if (app.MainWindow != null)
            {
                app.MainWindow.Activate();
                app.MainWindow.WindowState = System.Windows.WindowState.Maximized;
            }
        }
    }
}
