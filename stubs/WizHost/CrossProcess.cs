// Stand-in for the host program's cross-process connector (namespace WKFS.CRAWiz.CrossProcessUtility): the
// link between the mapping window and the host's window. No host runs on this machine: the messenger lets
// every window message pass, and nothing is sent anywhere.
using System;
using System.Collections.ObjectModel;
using WKFS.Wiz.Context;

namespace WKFS.CRAWiz.CrossProcessUtility
{
    public delegate void QuitRequestedEventHandler(object sender, EventArgs e);

    public class CRAWizConnector
    {
        /// <param name="windowHandle">The mapping window, whose messages the messenger reads.</param>
        /// <param name="hostId">The host's id from the command line.</param>
        public CRAWizConnector(IntPtr windowHandle, int hostId)
        {
            Messenger = new Messenger();
        }

        public Messenger Messenger { get; private set; }

        /// <summary>
        /// The host adds these tracts to its assessment area; with no host they go nowhere.
        /// </summary>
        public void SendTracts(Collection<Geography> tracts)
        {
        }
    }

    public class Messenger
    {
        /// <summary>
        /// Raised by the host when it asks the mapping program to close.
        /// </summary>
        public event QuitRequestedEventHandler QuitRequested;

        /// <summary>
        /// The window hook: the host's messages arrive here. Every message is left unhandled.
        /// </summary>
        public IntPtr WndProc(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            return IntPtr.Zero;
        }
    }
}
