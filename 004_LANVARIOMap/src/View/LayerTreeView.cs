/*
 * Tree view delegates with Windows Forms argument types. The node click and check delegates take
 * TreeViewCancelEventArgs, so a handler can set Cancel to stop the action.
 */
using System.Windows.Forms;
using System.Security.Permissions;

namespace LANVARIO.Map.View
{
    public delegate void LinkClickDelegate(object sender, TreeViewEventArgs e);
    public delegate void NodeClickDelegate(object sender, TreeViewCancelEventArgs e);
    public delegate void NodeCheckDelegate(object sender, TreeViewCancelEventArgs e);
    public delegate void ClickDelegate(object sender, TreeNodeMouseClickEventArgs e);
}
