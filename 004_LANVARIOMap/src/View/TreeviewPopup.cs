/*
 * Shows a titled tri-state tree in a popup form and turns its actions into the popup's own events.
 * The constructors build the controls, optionally load a title and root nodes, and then wire the
 * handlers in InitializeEvents. Each time the form becomes visible, it snapshots the root nodes
 * into cloneTree. Close restores that snapshot and hides the form, Clear unchecks every root and
 * raises ClearButtonClicked, and Apply raises ApplyButtonClicked with the roots that are not
 * unchecked. The tree's BeforeExpand, BeforeCheck, AfterSelect and NodeMouseClick events are
 * forwarded as NodeClicked, NodeChecked, LinkClicked and LinkClick.
 */
namespace LANVARIO.Map.View
{
    public class TreeViewPopup : LANVARIO.Map.Controls.BaseForm
    {
        private System.ComponentModel.IContainer components;

        private System.Windows.Forms.Label lblTitle;

        private LANVARIO.Map.Controls.TriStateTreeView treeView;

        private System.Windows.Forms.ImageList imageListTreeView;

        private System.Windows.Forms.ImageList imageList1;

        /// <summary>
        /// Only the close handler reads this snapshot. Apply and Clear leave it untouched, so
        /// closing after either still returns the roots to their state when the popup was shown.
        /// </summary>
        private System.Collections.Generic.List<LANVARIO.Map.Controls.TriStateTreeNode> cloneTree = new System.Collections.Generic.List<LANVARIO.Map.Controls.TriStateTreeNode>();

        private LANVARIO.Map.Manager.MapConfigurationManager mapConfigManager = new LANVARIO.Map.Manager.MapConfigurationManager();

        /// <summary>
        /// Reads and writes the label created in InitializeComponent, so it works only after that
        /// method has run.
        /// </summary>
        public string Title
        {
            get
            {
                return this.lblTitle.Text;
            }
            set
            {
                this.lblTitle.Text = value;
            }
        }

        public LANVARIO.Map.Controls.TriStateTreeView Tree
        {
            get
            {
                return this.treeView;
            }
            set
            {
                this.treeView = value;
            }
        }

        /// <summary>
        /// The getter drops any root that is not a TriStateTreeNode. The setter replaces all roots,
        /// so an empty array empties the tree.
        /// </summary>
        public LANVARIO.Map.Controls.TriStateTreeNode[] TreeNodes
        {
            get
            {
                return System.Linq.Enumerable.ToArray<LANVARIO.Map.Controls.TriStateTreeNode>(System.Linq.Enumerable.OfType<LANVARIO.Map.Controls.TriStateTreeNode>(this.treeView.Nodes));
            }
            set
            {
                System.Windows.Forms.TreeNode[] items = value;
                this.treeView.Nodes.Clear();
                this.treeView.Nodes.AddRange(items);
            }
        }

        /// <summary>
        /// Raised from the tree's BeforeExpand rather than from a click, with the tree's cancelable
        /// args passed through unchanged.
        /// </summary>
        public event NodeClickDelegate NodeClicked;

        public event LinkClickDelegate LinkClicked;

        /// <summary>
        /// Raised from BeforeCheck, before the node's check state changes.
        /// </summary>
        public event NodeCheckDelegate NodeChecked;

        public event ApplyClickDelegate ApplyButtonClicked;

        public event ClearClickDelegate ClearButtonClicked;

        /// <summary>
        /// Raised from NodeMouseClick, which fires for any mouse button pressed on a node.
        /// </summary>
        public event ClickDelegate LinkClick;

        /// <summary>
        /// InitializeComponent must come first because the handlers attach to treeView, which it
        /// creates.
        /// </summary>
        public TreeViewPopup()
        {
            this.InitializeComponent();
            this.InitializeEvents();
        }

        /// <summary>
        /// The roots are loaded before the handlers are wired and while the form is not visible, so
        /// no snapshot is taken until the popup is shown.
        /// </summary>
        public TreeViewPopup(string title, LANVARIO.Map.Controls.TriStateTreeNode[] tree)
        {
            this.InitializeComponent();
            this.Title = title;
            this.TreeNodes = tree;
            this.InitializeEvents();
        }

        private void InitializeEvents()
        {
            try
            {
                this.CloseClicked += delegate (object sender, System.EventArgs e)
                {
                    // Clears a static lookup table shared through MapState on every close, whether
                    // or not a snapshot is restored.
                    LANVARIO.Map.Entities.MapState.MapLayerControl_LookupTable.Clear();
                    // A snapshot without checkbox roots leaves the current tree in place, so
                    // closing before the popup was ever shown, or with no checkbox nodes, keeps
                    // the edits.
                    if (System.Linq.Enumerable.Any<LANVARIO.Map.Controls.TriStateTreeNode>(this.cloneTree, (LANVARIO.Map.Controls.TriStateTreeNode node) => node.CheckboxVisible))
                    {
                        this.Tree.Nodes.Clear();
                        // Restores the checkbox roots captured when the popup became visible,
                        // with the roots without a visible checkbox between them as they were.
                        this.Tree.Nodes.AddRange(this.cloneTree.ToArray());
                    }
                    // Hides instead of closing, so the same instance and its subscriptions can be
                    // shown again, which takes a fresh snapshot.
                    this.Hide();
                };
                this.ClearClicked += delegate (object sender, System.EventArgs e)
                {
                    // Roots are copied out first because the tree's collection is cleared and
                    // refilled below. Copying into a TriStateTreeNode array expects every root to
                    // be of that type.
                    LANVARIO.Map.Controls.TriStateTreeNode[] array = new LANVARIO.Map.Controls.TriStateTreeNode[this.Tree.Nodes.Count];
                    this.Tree.Nodes.CopyTo(array, 0);
                    System.Array.ForEach<LANVARIO.Map.Controls.TriStateTreeNode>(array, delegate (LANVARIO.Map.Controls.TriStateTreeNode node)
                    {
                        // Only the roots are set here; whether their children follow depends on
                        // TriStateTreeNode.
                        node.Checked = false;
                    });
                    this.Tree.Nodes.Clear();
                    this.treeView.Nodes.AddRange(array);
                    array = null;
                    if (this.ClearButtonClicked != null)
                    {
                        this.ClearButtonClicked(sender, new ClearEventArgs());
                    }
                };
                this.ApplyClicked += delegate (object sender, System.EventArgs e)
                {
                    // Keeps roots whose state is Checked or Indeterminate, and tests only
                    // top-level nodes. For roots A checked, B indeterminate and C unchecked,
                    // SelectedNodes is [A, B].
                    System.Collections.Generic.IEnumerable<LANVARIO.Map.Controls.TriStateTreeNode> source = System.Linq.Enumerable.Where<LANVARIO.Map.Controls.TriStateTreeNode>(this.TreeNodes, (LANVARIO.Map.Controls.TriStateTreeNode node) => node.CheckState != System.Windows.Forms.CheckState.Unchecked);
                    if (this.ApplyButtonClicked != null)
                    {
                        // The lazy filter runs only here, when a subscriber exists. ApplyEventArgs
                        // also receives the live tree itself.
                        this.ApplyButtonClicked(sender, new ApplyEventArgs(System.Linq.Enumerable.ToArray<LANVARIO.Map.Controls.TriStateTreeNode>(source), this.treeView));
                    }
                };
                System.EventHandler value = delegate (object sender, System.EventArgs e)
                {
                    this.Height = this.Height;
                    this.Width = this.Width;
                };
                this.Resize += value;
                System.Windows.Forms.TreeViewCancelEventHandler value2 = delegate (object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
                {
                    if (this.NodeClicked != null)
                    {
                        this.NodeClicked(sender, e);
                    }
                };
                this.treeView.BeforeExpand += value2;
                System.Windows.Forms.TreeViewCancelEventHandler value3 = delegate (object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
                {
                    if (this.NodeChecked != null)
                    {
                        this.NodeChecked(sender, e);
                    }
                };
                this.treeView.BeforeCheck += value3;
                System.Windows.Forms.TreeViewEventHandler value4 = delegate (object sender, System.Windows.Forms.TreeViewEventArgs e)
                {
                    if (this.LinkClicked != null)
                    {
                        this.LinkClicked(sender, e);
                    }
                };
                this.treeView.AfterSelect += value4;
                // treeView_BeforeSelect is also subscribed to AfterSelect, after the forwarding
                // handler above.
                this.treeView.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView_BeforeSelect);
                System.Windows.Forms.TreeNodeMouseClickEventHandler value5 = delegate (object sender, System.Windows.Forms.TreeNodeMouseClickEventArgs e)
                {
                    if (this.LinkClick != null)
                    {
                        this.LinkClick.Invoke(sender, e);
                    }
                };
                this.treeView.NodeMouseClick += value5;
                this.VisibleChanged += delegate (object sender, System.EventArgs e)
                {
                    // A snapshot is taken only on the change to visible; hiding leaves cloneTree
                    // as it was.
                    if (this.Visible)
                    {
                        this.cloneTree.Clear();
                        System.Array.ForEach<LANVARIO.Map.Controls.TriStateTreeNode>(System.Linq.Enumerable.ToArray<LANVARIO.Map.Controls.TriStateTreeNode>(System.Linq.Enumerable.OfType<LANVARIO.Map.Controls.TriStateTreeNode>(this.Tree.Nodes)), delegate (LANVARIO.Map.Controls.TriStateTreeNode node)
                        {
                            if (node.CheckboxVisible)
                            {
                                // Checkbox roots are cloned so that later edits to the live nodes
                                // do not reach the snapshot, and Checked and IsContainer are
                                // copied onto the clone explicitly. For example, roots [Header
                                // without a checkbox, Roads checked] become [Header itself, a
                                // checked copy of Roads].
                                LANVARIO.Map.Controls.TriStateTreeNode triStateTreeNode = (LANVARIO.Map.Controls.TriStateTreeNode)node.Clone();
                                triStateTreeNode.Checked = node.Checked;
                                triStateTreeNode.IsContainer = node.IsContainer;
                                this.cloneTree.Add(triStateTreeNode);
                            }
                            else
                            {
                                // A root without a checkbox has no check to restore and is kept
                                // itself.
                                this.cloneTree.Add(node);
                            }
                        });
                    }
                };
            }
            catch
            {
            }
        }

        /// <summary>
        /// Raises LinkClicked on AfterSelect unless the selected node's text is exactly "Add
        /// Branches". The comparison is ordinal and case-sensitive.
        /// </summary>
        private void treeView_BeforeSelect(object sender, System.Windows.Forms.TreeViewEventArgs e)
        {
            bool flag = this.LinkClicked != null && e.Node.Text != "Add Branches";
            if (flag)
            {
                this.LinkClicked(sender, e);
            }
        }

        /// <summary>
        /// Disposes the designer container, which owns both image lists.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The tree draws its own check images from imageList1: indices 4, 5 and 6
        /// point at the entries keyed checkbox-calc, checkbox-off and checkbox-on, and index 7 is
        /// the default node image.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TreeViewPopup));
            this.lblTitle = new System.Windows.Forms.Label();
            this.treeView = new LANVARIO.Map.Controls.TriStateTreeView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.imageListTreeView = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // lblTitle
            // 
            this.lblTitle.AutoSize = true;
            this.lblTitle.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTitle.Location = new System.Drawing.Point(3, 5);
            this.lblTitle.Name = "lblTitle";
            this.lblTitle.Size = new System.Drawing.Size(114, 13);
            this.lblTitle.TabIndex = 3;
            this.lblTitle.Text = "LANVARIO Tree Window";
            // 
            // treeView
            // 
            this.treeView.CheckBoxes = true;
            this.treeView.CheckedImageIndex = 6;
            this.treeView.FullRowSelect = true;
            this.treeView.ImageIndex = 7;
            this.treeView.ImageList = this.imageList1;
            this.treeView.IndeterminateImageIndex = 4;
            this.treeView.Location = new System.Drawing.Point(5, 24);
            this.treeView.Name = "treeView";
            this.treeView.SelectedImageIndex = 7;
            this.treeView.Size = new System.Drawing.Size(316, 281);
            this.treeView.TabIndex = 4;
            this.treeView.UncheckedImageIndex = 5;
            this.treeView.UseCustomImages = true;
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Fuchsia;
            this.imageList1.Images.SetKeyName(0, "folder.gif");
            this.imageList1.Images.SetKeyName(1, "folder-open.gif");
            this.imageList1.Images.SetKeyName(2, "file_icon.gif");
            this.imageList1.Images.SetKeyName(3, "file.jpg");
            this.imageList1.Images.SetKeyName(4, "checkbox-calc.gif");
            this.imageList1.Images.SetKeyName(5, "checkbox-off.gif");
            this.imageList1.Images.SetKeyName(6, "checkbox-on.gif");
            this.imageList1.Images.SetKeyName(7, "images.jpg");
            this.imageList1.Images.SetKeyName(8, "radiobutton.jpg");
            this.imageList1.Images.SetKeyName(9, "RadioButton.png");
            // 
            // imageListTreeView
            // 
            this.imageListTreeView.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageListTreeView.ImageStream")));
            this.imageListTreeView.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListTreeView.Images.SetKeyName(0, "folder.png");
            this.imageListTreeView.Images.SetKeyName(1, "folder-open.gif");
            this.imageListTreeView.Images.SetKeyName(2, "file.gif");
            this.imageListTreeView.Images.SetKeyName(3, "sfile.gif");
            // 
            // TreeViewPopup
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblTitle);
            this.Controls.Add(this.treeView);
            this.Name = "TreeViewPopup";
            this.Size = new System.Drawing.Size(324, 308);
            this.Controls.SetChildIndex(this.treeView, 0);
            this.Controls.SetChildIndex(this.lblTitle, 0);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }

    /// <summary>
    /// Carries no data; ClearButtonClicked only signals that the roots were unchecked.
    /// </summary>
    public class ClearEventArgs
    {
        public ClearEventArgs()
        {
        }
    }

    public class ApplyEventArgs
    {
        /// <summary>
        /// Both properties are set once, in the constructor, and have private setters.
        /// </summary>
        public LANVARIO.Map.Controls.TriStateTreeNode[] SelectedNodes { get; private set; }

        public LANVARIO.Map.Controls.TriStateTreeView Tree { get; private set; }

        /// <summary>
        /// The array is stored as given, so the receiver shares it without a copy.
        /// </summary>
        public ApplyEventArgs(LANVARIO.Map.Controls.TriStateTreeNode[] selectedNode, LANVARIO.Map.Controls.TriStateTreeView tree)
        {
            this.SelectedNodes = selectedNode;
            this.Tree = tree;
        }
    }
}
