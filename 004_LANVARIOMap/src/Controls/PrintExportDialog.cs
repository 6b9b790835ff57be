/*
 * A print-or-export choice and two delegates raised from link-label clicks, passing the
 * link-clicked arguments.
 */
using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    public enum PrintExportType
    {
        Print,
        Export    
    }

    public delegate void PrintDialogDelegate(object sender, LinkLabelLinkClickedEventArgs e);

    public delegate void PrintExportDialogDelegate(object sender, LinkLabelLinkClickedEventArgs e);
}
