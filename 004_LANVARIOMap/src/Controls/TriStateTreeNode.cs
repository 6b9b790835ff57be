using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Tree node with a third check state. Checked gives CheckState.Checked; a node that is not
    /// checked is Indeterminate while some of its children are checked (set by TriStateTreeView,
    /// or by SetCheckedState), else Unchecked.
    /// </summary>
    public class TriStateTreeNode : TreeNode
    {
        internal bool Indeterminate;

        public TriStateTreeNode()
        {
            CheckboxVisible = true;
        }

        public TriStateTreeNode(string text) : base(text)
        {
            CheckboxVisible = true;
        }

        public TriStateTreeNode(string text, int imageIndex, int selectedImageIndex) : base(text, imageIndex, selectedImageIndex)
        {
            CheckboxVisible = true;
        }

        public TriStateTreeNode(string text, int imageIndex, int selectedImageIndex, params TriStateTreeNode[] children)
            : base(text, imageIndex, selectedImageIndex, children)
        {
            CheckboxVisible = true;
        }

        /// <summary>
        /// False for link and placeholder nodes: the user cannot check them and the tree shows no
        /// state image for them.
        /// </summary>
        public bool CheckboxVisible { get; set; }

        /// <summary>
        /// A folder node that groups other nodes.
        /// </summary>
        public bool IsContainer { get; set; }

        public CheckState CheckState
        {
            get
            {
                if (Checked)
                {
                    return CheckState.Checked;
                }
                return Indeterminate ? CheckState.Indeterminate : CheckState.Unchecked;
            }
        }

        /// <summary>
        /// Checked and Unchecked go through Checked, so in a TriStateTreeView the children and
        /// parents follow. Indeterminate marks this node alone and leaves its children as they are.
        /// </summary>
        public void SetCheckedState(CheckState state)
        {
            TriStateTreeView view = TreeView as TriStateTreeView;
            if (state == CheckState.Indeterminate && view != null)
            {
                view.SetStateQuietly(this, state);
                view.UpdateParents(Parent);
                return;
            }
            if (state == CheckState.Indeterminate)
            {
                Checked = false;
                Indeterminate = true;
                return;
            }
            Indeterminate = false;
            Checked = state == CheckState.Checked;
        }
    }
}
