using System.Windows.Forms;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// TreeView of TriStateTreeNodes. Checking a node checks or unchecks its descendants (a
    /// BeforeCheck handler may refuse a child); every parent then becomes Checked when all its
    /// children are checked, Unchecked when none is, and Indeterminate otherwise. With
    /// UseCustomImages each node with a check box shows its state as its image:
    /// CheckedImageIndex, UncheckedImageIndex or IndeterminateImageIndex of ImageList.
    /// </summary>
    public class TriStateTreeView : TreeView
    {
        // Set while a parent follows its children: no check events are raised for it.
        private bool _quiet;

        public bool UseCustomImages { get; set; }

        public int CheckedImageIndex { get; set; }

        public int UncheckedImageIndex { get; set; }

        public int IndeterminateImageIndex { get; set; }

        protected override void OnBeforeCheck(TreeViewCancelEventArgs e)
        {
            if (_quiet)
            {
                return;
            }
            TriStateTreeNode node = e.Node as TriStateTreeNode;
            if (node != null && !node.CheckboxVisible && e.Action != TreeViewAction.Unknown)
            {
                e.Cancel = true;
                return;
            }
            base.OnBeforeCheck(e);
        }

        protected override void OnAfterCheck(TreeViewEventArgs e)
        {
            if (_quiet)
            {
                return;
            }
            TriStateTreeNode node = e.Node as TriStateTreeNode;
            if (node != null)
            {
                node.Indeterminate = false;
            }
            bool value = e.Node.Checked;
            foreach (TreeNode child in e.Node.Nodes)
            {
                if (child.Checked != value)
                {
                    child.Checked = value;
                }
            }
            UpdateParents(e.Node.Nodes.Count > 0 ? e.Node : e.Node.Parent);
            ShowState(node);
            base.OnAfterCheck(e);
        }

        /// <summary>
        /// Sets each node from this one up to the root from the states of its children.
        /// </summary>
        internal void UpdateParents(TreeNode node)
        {
            for (; node != null && node.Nodes.Count > 0; node = node.Parent)
            {
                int checkedCount = 0;
                bool partly = false;
                foreach (TreeNode child in node.Nodes)
                {
                    TriStateTreeNode triStateChild = child as TriStateTreeNode;
                    if (child.Checked)
                    {
                        checkedCount++;
                    }
                    else if (triStateChild != null && triStateChild.Indeterminate)
                    {
                        partly = true;
                    }
                }
                CheckState state = checkedCount == node.Nodes.Count ? CheckState.Checked
                    : (checkedCount > 0 || partly) ? CheckState.Indeterminate : CheckState.Unchecked;
                TriStateTreeNode triStateNode = node as TriStateTreeNode;
                if (triStateNode != null)
                {
                    SetStateQuietly(triStateNode, state);
                }
            }
        }

        internal void SetStateQuietly(TriStateTreeNode node, CheckState state)
        {
            _quiet = true;
            try
            {
                node.Checked = state == CheckState.Checked;
                node.Indeterminate = state == CheckState.Indeterminate;
            }
            finally
            {
                _quiet = false;
            }
            ShowState(node);
        }

        public override void Refresh()
        {
            ShowStates(Nodes);
            base.Refresh();
        }

        private void ShowStates(TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {
                ShowState(node as TriStateTreeNode);
                ShowStates(node.Nodes);
            }
        }

        private void ShowState(TriStateTreeNode node)
        {
            if (!UseCustomImages || node == null || !node.CheckboxVisible)
            {
                return;
            }
            CheckState state = node.CheckState;
            int index = state == CheckState.Checked ? CheckedImageIndex
                : state == CheckState.Indeterminate ? IndeterminateImageIndex : UncheckedImageIndex;
            node.ImageIndex = index;
            node.SelectedImageIndex = index;
        }
    }
}
