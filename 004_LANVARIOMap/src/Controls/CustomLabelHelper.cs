/*
 * Manages up to three data labels drawn over map areas, all held by one shared instance reached
 * through Instance. Popup trees let the user pick variables: GetMapDataTree loads each level from
 * the database on demand or builds fixed current-file entries. The picks are kept in
 * SeletedDataLabel under slot 1, 2 or 3. CreateDataLable turns them into one DataTable per slot
 * through GetSeletedDataLabelLayer. ShowDataLabel then joins each table to the map's area layer in
 * an in-memory table and attaches one label source per slot. The style dialog, the tooltip
 * rectangles and saving and restoring map settings all work from the same shared fields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Text;
using MapInfo.Windows.Dialogs;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;
using AreaType = LANVARIO.Map.Entities.AreaType;
using Rectangle = MapInfo.Geometry.Rectangle;
using System.Reflection;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// All data-label state is kept as instance members of a single lazily created object. The
    /// constructor is private, so every caller shares these fields through Instance, and a change
    /// made by one form is seen by all the others.
    /// </summary>
    public class CustomLabelHelper : IDisposable
    {
        #region Fields

        private bool disposed = false;
        /// <summary>
        /// Marked volatile so that the unlocked first check in Instance reads a reference that has
        /// been fully written by whichever thread created the object.
        /// </summary>
        private static volatile CustomLabelHelper instance;
        /// <summary>
        /// Lock object used only by the Instance getter while the shared object is being created.
        /// </summary>
        private static object syncRoot = new object();
        /// <summary>
        /// Label layer reused by every CreateDataLable call. It is created on the first call that
        /// has a selection and is then passed to ShowDataLabel, which clears and refills its
        /// sources each time.
        /// </summary>
        private LabelLayer _DatalabelLayer;

        /// <summary>
        /// Holds the Courier font created by the current-file branch of GetMapDataTree or
        /// GetPrintExportDataTree. Both methods dispose whatever this field holds in their finally
        /// block, including a font left over from an earlier call.
        /// </summary>
        public System.Drawing.Font nodeTxtoldFont;
        /// <summary>
        /// Result list of the latest GetMapDataTree or GetPrintExportDataTree call. Each call
        /// assigns a new list here and returns that same list object, so the next call replaces it
        /// for every holder of the field.
        /// </summary>
        public List<TriStateTreeNode> listTreeNode;

        /// <summary>
        /// Chosen variable for each label slot, keyed 1, 2 or 3. This map decides which data tables
        /// are built, which visibility flags are set, what the custom label dialog shows and which
        /// rows are saved.
        /// </summary>
        public Dictionary<int, DemogVars> SeletedDataLabel = new Dictionary<int, DemogVars>();
        /// <summary>
        /// Label source for each slot, built by ShowDataLabel. It is cleared together with the
        /// layer's sources so that slot keys can be added again on the next draw.
        /// </summary>
        private Dictionary<int, LabelSource> _Datalabelsource = new Dictionary<int, LabelSource>();

        /// <summary>
        /// Result of the latest ShowCustomDataLabelDialog call: OK when the dialog was accepted
        /// with at least one slot visible, Cancel when it was accepted with none visible, and None
        /// when it was dismissed.
        /// </summary>
        public DataLabelState dataLabelsettings = DataLabelState.None;

        /// <summary>
        /// Set by the restore methods when slot 1 was filled from saved or legacy data; the flags
        /// for slots 2 and 3 work the same way. Each restore copies these flags into the matching
        /// visibility properties.
        /// </summary>
        public bool isDataLabelSet1;
        public bool isDataLabelSet2;
        public bool isDataLabelSet3;

        public DataLabelApplyPrefrence dataLabelApplyPrefrence;

        /// <summary>
        /// Transparency values. OpenDataLabelStyleDialog creates this object from the map control's
        /// defaults when it is still null, and SetDataLabelSetting updates it when the dialog is
        /// accepted under the Default preference.
        /// </summary>
        public DataLabelSetting dataLabelSetting;

        /// <summary>
        /// Set to true whenever the text style dialog is accepted. SaveDataLabelIsCustomDisplay
        /// stores it, and IsRestoredDataLabelsCustomDisplay reads the stored value back.
        /// </summary>
        public bool IsCustomDisplay;

        #endregion

        #region Properties

        /// <summary>
        /// Map control that supplies layers, the display coordinate system and the default label
        /// settings. Nothing in this class assigns it, so it has to be set before ShowDataLabel,
        /// GetDefaultDataLabelFont or the tooltip methods run.
        /// </summary>
        public MapControl MapControl
        {
            get; set;
        }

        /// <summary>
        /// Supplies the "Current: …" link text for each slot and builds the per-slot data tables.
        /// It is created once in the constructor.
        /// </summary>
        public MapConfigurationManager mapConfigManager
        {
            get; set;
        }

        /// <summary>
        /// Popup tree for choosing slot 1's variable. The popups for slots 2 and 3 are configured
        /// the same way and differ only in name.
        /// </summary>
        public TreeViewPopup TreeControlSelectDataLabel1
        {
            get; set;
        }

        public TreeViewPopup TreeControlSelectDataLabel2
        {
            get; set;
        }

        public TreeViewPopup TreeControlSelectDataLabel3
        {
            get; set;
        }

        public List<TriStateTreeNode> CustomAreaTreeViewForBMW
        {
            get;
            set;
        }

        /// <summary>
        /// Extra popup for current-file columns. The constructor adds a label, a combo box, a
        /// second label and a text box to it, and afterwards they can be reached only through its
        /// Controls collection.
        /// </summary>
        public TreeViewPopup currentFileMapData
        {
            get; set;
        }

        /// <summary>
        /// Text style dialog, created anew by SetDataLabelSetting each time the dialog opens. Both
        /// RestoreDataLabelsFont overloads set it back to null after loading a font.
        /// </summary>
        public TextStyleDlg DataLabelTextStyleDlg
        {
            get; set;
        }

        /// <summary>
        /// Font applied to every data-label source. DefaultDataLabelFont fills it lazily, the style
        /// dialog and the restore methods replace it, and SaveDataLabelsFont persists it.
        /// </summary>
        public MapInfo.Styles.Font DataLabelFont
        {
            get; set;
        }

        /// <summary>
        /// Custom label dialog, created on first use by ShowCustomDataLabelDialog and reused for
        /// later calls.
        /// </summary>
        public CustomLabelDlg customLabelDlg
        {
            get; set;
        }

        public AddCustomCoordinateFile addCoordinatefile
        {
            get; set;
        }

        /// <summary>
        /// DataTable for each label slot. GetSeletedDataLabelLayer fills it and ShowDataLabel reads
        /// it. A slot can map to null, and ShowDataLabel then skips that slot.
        /// </summary>
        public Dictionary<int, DataTable> _DataLabelTable
        {
            get; set;
        }

        /// <summary>
        /// Visibility flags for each slot. They are set by the first ShowCustomDataLabelDialog
        /// call, by GetSeletedDataLabelLayer and by the restore methods. ShowCustomDataLabelDialog
        /// uses them to choose between OK and Cancel.
        /// </summary>
        public bool IsFirstlabelVisible { get; set; }
        public bool IsSecondlabelVisible { get; set; }
        public bool IsThirdlabelVisible { get; set; }

        /// <summary>
        /// When true, CreateDataLable builds no default prefixes, so the labels show bare values
        /// only.
        /// </summary>
        public bool IsDisplayValueVisible { get; set; }

        /// <summary>
        /// True until ShowCustomDataLabelDialog has run once. That first run sets the visibility
        /// flags from the current selection.
        /// </summary>
        public bool IsFirstTime { get; set; }

        /// <summary>
        /// Form state that supplies the area type, the geography breakdown and the active data-file
        /// option for building the per-slot tables.
        /// </summary>
        public FormState StateOfForm
        {
            get; set;
        }

        #endregion Properties

        #region Constructors

        /// <summary>
        /// Builds the three slot popups and the current-file popup, then wires the tree events. It
        /// runs once, from the Instance getter, because the constructor is private.
        /// </summary>
        private CustomLabelHelper()
        {
            StateOfForm = new FormState();
            _DataLabelTable = new Dictionary<int, DataTable>();
            mapConfigManager = new MapConfigurationManager();

            IsFirstTime = true;

            // All three slot popups share the same location and size, so they overlap on screen
            // when more than one is visible.
            TreeControlSelectDataLabel1 = new TreeViewPopup();
            TreeControlSelectDataLabel1.Location = new System.Drawing.Point(21, 380);
            TreeControlSelectDataLabel1.Name = "TreeControlSelectDataLabe1";
            TreeControlSelectDataLabel1.Size = new System.Drawing.Size(328, 303);
            TreeControlSelectDataLabel1.Title = "Map Data";
            TreeControlSelectDataLabel1.TreeNodes = new TriStateTreeNode[] { };

            TreeControlSelectDataLabel2 = new TreeViewPopup();
            TreeControlSelectDataLabel2.Location = new System.Drawing.Point(21, 380);
            TreeControlSelectDataLabel2.Name = "TreeControlSelectDataLabe2";
            TreeControlSelectDataLabel2.Size = new System.Drawing.Size(328, 303);
            TreeControlSelectDataLabel2.Title = "Map Data";
            TreeControlSelectDataLabel2.TreeNodes = new TriStateTreeNode[] { };

            TreeControlSelectDataLabel3 = new TreeViewPopup();
            TreeControlSelectDataLabel3.Location = new System.Drawing.Point(21, 380);
            TreeControlSelectDataLabel3.Name = "TreeControlSelectDataLabe3";
            TreeControlSelectDataLabel3.Size = new System.Drawing.Size(328, 303);
            TreeControlSelectDataLabel3.Title = "Map Data";
            TreeControlSelectDataLabel3.TreeNodes = new TriStateTreeNode[] { };

            // The current-file popup is tinted Khaki, and its inner tree is set to 230 by 200,
            // smaller than the 240 by 330 popup.
            currentFileMapData = new TreeViewPopup();
            currentFileMapData.Location = new System.Drawing.Point(25, 662);
            currentFileMapData.Name = "currentFileMapData";
            currentFileMapData.Size = new System.Drawing.Size(240, 330);
            currentFileMapData.Title = "Columns";
            currentFileMapData.TreeNodes = new TriStateTreeNode[] { };
            currentFileMapData.Tree.Size = new System.Drawing.Size(230, 200);
            currentFileMapData.BackColor = System.Drawing.Color.Khaki;

            // Each child control is created as a local variable and added to the popup below, so
            // no field keeps a reference to it.
            System.Windows.Forms.Label lblColumnValues = new System.Windows.Forms.Label();
            lblColumnValues.AutoSize = true;
            lblColumnValues.Font = new System.Drawing.Font("Microsoft Sans Serif", 
                8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblColumnValues.Location = new System.Drawing.Point(25, 962);
            lblColumnValues.Name = "lblColumnValues";
            lblColumnValues.Size = new System.Drawing.Size(114, 13);
            lblColumnValues.Text = "Column Values";
            
            System.Windows.Forms.ComboBox cmbColValues = new ComboBox();
            cmbColValues.Items.Add("Count");
            cmbColValues.Items.Add("Amount");
            cmbColValues.SelectedText = "Count";
            cmbColValues.Name = "cmbColValues";
            cmbColValues.Size = new System.Drawing.Size(230, 13);
           
            System.Windows.Forms.Label lblCurrentFileName = new System.Windows.Forms.Label();
            lblCurrentFileName.AutoSize = true;
            lblCurrentFileName.Font = new System.Drawing.Font("Microsoft Sans Serif", 
                8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            lblCurrentFileName.Location = new System.Drawing.Point(25, 962);
            lblCurrentFileName.Name = "lblCurrentFileName";
            lblCurrentFileName.Size = new System.Drawing.Size(114, 13);
            lblCurrentFileName.Text = "Current File Name";

            System.Windows.Forms.TextBox txtdatalabelAsString = new TextBox();
            txtdatalabelAsString.AutoSize = true;
            txtdatalabelAsString.Location = new System.Drawing.Point(25, 982);
            txtdatalabelAsString.Name = "txtColumnValues";
            txtdatalabelAsString.Size = new System.Drawing.Size(230,13);
            
            //Add Controls to Current File Tree
            currentFileMapData.Controls.Add(lblColumnValues);
            currentFileMapData.Controls.Add(cmbColValues);
            currentFileMapData.Controls.Add(lblCurrentFileName); 
            currentFileMapData.Controls.Add(txtdatalabelAsString);

            // Clicking or checking a node in any of the three slot trees builds the node's
            // database path and fills in its children. With ParentID "Income" and VarName "Median"
            // the path is "Income\Median", and a node with an empty ParentID uses just its
            // VarName. The Tag is read with "as DemogVars", so a node tagged with a string, such
            // as "Add New", yields null here.
            TreeControlSelectDataLabel1.NodeClicked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };

            // Checking a node runs the same child load as clicking it, so either action fills in
            // an unloaded branch.
            TreeControlSelectDataLabel1.NodeChecked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };

            // Slot 2 tree: the same click and check handling as slot 1. Slot 3 follows the same
            // way.
            TreeControlSelectDataLabel2.NodeClicked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };

            TreeControlSelectDataLabel2.NodeChecked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };

            TreeControlSelectDataLabel3.NodeClicked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };

            TreeControlSelectDataLabel3.NodeChecked += delegate(object sender, TreeViewCancelEventArgs e)
            {
                DemogVars demogVars = e.Node.Tag as DemogVars;
                string parentId = (demogVars.ParentID == "") ? demogVars.VarName : demogVars.ParentID + "\\" + demogVars.VarName;
                LoadMapDataChildsTreeView(e.Node as TriStateTreeNode, parentId);
            };
        }

        #endregion

        /// <summary>
        /// Double-checked locking: once the object exists, the outer test avoids the lock. The
        /// inner test stops two threads that both saw null from each creating an object.
        /// </summary>
        public static CustomLabelHelper Instance
        {
            get
            {
                if (instance == null)
                {
                    lock (syncRoot)
                    {
                        if (instance == null)
                            instance = new CustomLabelHelper();
                    }
                }

                return instance;
            }
        }

        #region Event Handler

        /// <summary>
        /// Fills a tree's root level with GetMapDataTree(parentId) when the tree is empty, or when
        /// the map control reports a changed census year, activity year or LAR type. Otherwise the
        /// existing nodes, and whatever is expanded or selected among them, are kept.
        /// </summary>
        public void LoadMapDataRootTreeView(TriStateTreeView TreeControl, string parentId)
        {
            if (TreeControl.Nodes.Count == 0 || ThemeManager.Instance.MapControl.IsCensusYearChanged ||
                ThemeManager.Instance.MapControl.IsActivityYearChanged || ThemeManager.Instance.MapControl.IsLARTypeChanged)
            {
                // Clearing before AddRange makes a reload replace the old root nodes rather than
                // add to them.
                if (TreeControl.Nodes.Count > 0)
                    TreeControl.Nodes.Clear();

                List<TriStateTreeNode> listNodes = GetMapDataTree(parentId);
                TreeControl.Nodes.AddRange(listNodes.ToArray());
                // Update followed by Refresh repaints the tree with the new nodes immediately.
                TreeControl.Update();
                TreeControl.Refresh();
            }
            // With no root node there is nothing to check. After a root load with an empty parentId, the last
            // node is the synthetic "Current File" entry; when it is expanded, the form adds its
            // own current-file nodes.
            if (TreeControl.Nodes.Count > 0 && TreeControl.Nodes[TreeControl.Nodes.Count - 1].IsExpanded)
            {
                ThemeManager.Instance.MapControl.MapConfigForm.CurrentFileAddNewNode(); 
                ThemeManager.Instance.MapControl.MapConfigForm.CurrentFileAddNewNodeInDataLabelLayers();
            }
        }

        /// <summary>
        /// When slot 1's link text names a selection, the node with that name is selected in the
        /// current tree, and then the normal conditional reload runs. Otherwise any existing nodes
        /// are rebuilt without condition, which drops whatever was selected. An empty tree is
        /// loaded through LoadMapDataRootTreeView.
        /// </summary>
        public void LoadMapDataRootTreeViewDataLabel1(TriStateTreeView TreeControl, string parentId)
        {
            // The text counts as a selection unless, after trimming, it is empty or equals
            // "Current:" or "Current: No layer selected", ignoring case.
            if (mapConfigManager.LblSelectALayerLabel1TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".ToUpper()
               && mapConfigManager.LblSelectALayerLabel1TextForCustomLabel.Trim().ToUpper() != "Current:".ToUpper()  
                && mapConfigManager.LblSelectALayerLabel1TextForCustomLabel.Trim() != "")
            {
                TreeNode itemNode = null;
                // Stops at the first root whose grandchildren include the name. If
                // LoadMapDataRootTreeView then rebuilds the tree, the node just selected is
                // removed along with the old nodes.
                foreach (TreeNode node in TreeControl.Nodes)
                {
                    itemNode = FindRecursiveNode(node, mapConfigManager.LblSelectALayerLabel1TextForCustomLabel);
                    if (itemNode != null)
                    {
                        TreeControl.SelectedNode = itemNode;
                        break;
                    }
                }

                // Runs after the search, so the year and type flags still decide whether the tree
                // is reloaded.
                LoadMapDataRootTreeView(TreeControl, parentId);
            }
            else
            {
                // With no selection named, a filled tree is always rebuilt here, even when no year
                // or type flag has changed.
                if (TreeControl.Nodes.Count > 0)
                {
                    TreeControl.Nodes.Clear();
                    List<TriStateTreeNode> listNodes = GetMapDataTree(parentId);
                    TreeControl.Nodes.AddRange(listNodes.ToArray());
                    TreeControl.Update();
                    TreeControl.Refresh();
                }
                else
                {
                    LoadMapDataRootTreeView(TreeControl, parentId);
                }
            }
        }

        /// <summary>
        /// Slot 2 version of the slot 1 loader. It reads LblSelectALayerLabel2TextForCustomLabel
        /// and follows the same select-then-reload and rebuild rules.
        /// </summary>
        public void LoadMapDataRootTreeViewDataLabel2(TriStateTreeView TreeControl, string parentId)
        {
            if (mapConfigManager.LblSelectALayerLabel2TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".ToUpper()
                && mapConfigManager.LblSelectALayerLabel2TextForCustomLabel.Trim().ToUpper() != "Current:".ToUpper()    
                && mapConfigManager.LblSelectALayerLabel2TextForCustomLabel.Trim() != "")
            {
                TreeNode itemNode = null;
                foreach (TreeNode node in TreeControl.Nodes)
                {
                    itemNode = FindRecursiveNode(node, mapConfigManager.LblSelectALayerLabel2TextForCustomLabel);
                    if (itemNode != null)
                    {
                        TreeControl.SelectedNode = itemNode;
                        break;
                    }
                }

                LoadMapDataRootTreeView(TreeControl, parentId);
            }
            else
            {
                if (TreeControl.Nodes.Count > 0)
                {
                    TreeControl.Nodes.Clear();
                    List<TriStateTreeNode> listNodes = GetMapDataTree(parentId);
                    TreeControl.Nodes.AddRange(listNodes.ToArray());
                    TreeControl.Update();
                    TreeControl.Refresh();
                }
                else
                {
                    LoadMapDataRootTreeView(TreeControl, parentId);
                }
            }
        }

        /// <summary>
        /// Slot 3 version of the slot 1 loader. It reads LblSelectALayerLabel3TextForCustomLabel
        /// and follows the same rules.
        /// </summary>
        public void LoadMapDataRootTreeViewDataLabel3(TriStateTreeView TreeControl, string parentId)
        {
            if (mapConfigManager.LblSelectALayerLabel3TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".ToUpper()
                && mapConfigManager.LblSelectALayerLabel3TextForCustomLabel.Trim().ToUpper() != "Current:".ToUpper()
                && mapConfigManager.LblSelectALayerLabel3TextForCustomLabel.Trim() != "")
            {
                TreeNode itemNode = null;
                foreach (TreeNode node in TreeControl.Nodes)
                {
                    itemNode = FindRecursiveNode(node, mapConfigManager.LblSelectALayerLabel3TextForCustomLabel);
                    if (itemNode != null)
                    {
                        TreeControl.SelectedNode = itemNode;
                        break;
                    }
                }

                LoadMapDataRootTreeView(TreeControl, parentId);
            }
            else
            {
                if (TreeControl.Nodes.Count > 0)
                {
                    TreeControl.Nodes.Clear();
                    List<TriStateTreeNode> listNodes = GetMapDataTree(parentId);
                    TreeControl.Nodes.AddRange(listNodes.ToArray());
                    TreeControl.Update();
                    TreeControl.Refresh();
                }
                else
                {
                    LoadMapDataRootTreeView(TreeControl, parentId);
                }
            }
        }

        /// <summary>
        /// Searches only the grandchildren of treeNode, comparing exact, case-sensitive text.
        /// Deeper nodes and treeNode's own children never match, and null is returned when nothing
        /// matches.
        /// </summary>
        private TreeNode FindRecursiveNode(TreeNode treeNode, string nodeText)
        {
            // Drops everything up to and including the colon and the character after it: "Current:
            // Median" becomes "Median". With no colon, IndexOf gives -1, so only the first
            // character is dropped.
            nodeText = nodeText.Substring(nodeText.IndexOf(":") + 2);
            foreach (TreeNode node in treeNode.Nodes)
            {

                foreach (TreeNode item in node.Nodes)
                {

                    if (item.Text == nodeText)
                    {
                       
                        return item;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Replaces a node's children only when it has exactly one child. GetMapDataTree marks an
        /// unloaded branch that way, with a single "Dummy" child. Leaves have no children and are
        /// ignored. A branch already loaded with exactly one real child is queried again on each
        /// click.
        /// </summary>
        public void LoadMapDataChildsTreeView(TriStateTreeNode treeNode, string parentId)
        {
            if (treeNode.Nodes.Count == 1)
            {
                var list = GetMapDataTree(parentId);
                treeNode.Nodes.Clear();
                treeNode.Nodes.AddRange(list.ToArray());
            }
        }

        /// <summary>
        /// Builds the nodes for one level of the variable tree. An empty path returns the database
        /// roots plus a synthetic "Current File" branch. "Current File" returns fixed current-file
        /// entries without querying the database. Any other path returns that path's children from
        /// SQLDBManager. If an exception occurs, the policy handles it and whatever was added so
        /// far is returned.
        /// </summary>
        public List<TriStateTreeNode> GetMapDataTree(string parentpath)
        {
            // A new list is assigned to the shared field at the start, so the return value is
            // never null even when an exception occurs before any node is added.
            listTreeNode = new List<TriStateTreeNode>();
            try
            {
                // Logs the reflected type and method signature on each call.
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                List<DemogVars> demogVarsList = null;
                // Only the "Current File" path skips the database and leaves demogVarsList null.
                // That path never reaches the code below that reads the list.
                if (parentpath != "Current File")
                {
                    demogVarsList = SQLDBManager.Instance.GetMapDataTree(parentpath);
                }

                // The synthetic entry copies ParentID, AggregateExpr, census year and the numeric
                // flag from the first root row. If the root query returns no rows,
                // demogVarsList[0] throws and the method returns an empty list through the catch.
                if (parentpath == string.Empty)
                {
                    DemogVars newdemogVars = new DemogVars();
                    newdemogVars.DisplayOrder = 0;
                    newdemogVars.ParentID = demogVarsList[0].ParentID;
                    newdemogVars.VarName = "Current File";
                    newdemogVars.FieldName = "";
                    newdemogVars.AggregateExpr = demogVarsList[0].AggregateExpr;
                    newdemogVars.Tables = "";
                    newdemogVars.USCensusYear = demogVarsList[0].USCensusYear;
                    newdemogVars.IsNumaric = demogVarsList[0].IsNumaric;
                    // Any HasChild value other than "0" makes the entry a branch with a "Dummy"
                    // child. When the copied ParentID is empty, the node handlers build the path
                    // "Current File", which takes the fixed-entry branch below.
                    newdemogVars.HasChild = "4";
                    demogVarsList.Add(newdemogVars);
                }

                if (parentpath != "Current File")
                {
                    listTreeNode = new List<TriStateTreeNode>();
                    // Each DemogVars row becomes a node whose Tag holds the row, which is where
                    // the node handlers read ParentID and VarName. Branches get a single "Dummy"
                    // child so the tree shows them as expandable until LoadMapDataChildsTreeView
                    // replaces it.
                    Array.ForEach(demogVarsList.ToArray(), delegate(DemogVars demogVars)
                    {
                        TriStateTreeNode treeNode = null;
                        if (demogVars.HasChild != "0")
                        {
                            treeNode = new TriStateTreeNode(demogVars.VarName.Trim(), 0, 1, new TriStateTreeNode[] { new TriStateTreeNode("Dummy") });
                        }
                        else
                        {
                            treeNode = new TriStateTreeNode(demogVars.VarName.Trim(), 8, 9);
                        }

                        // Checkboxes are hidden on every node this method builds, so the tri-state
                        // check boxes are not shown in these pickers.
                        treeNode.CheckboxVisible = false;
                        treeNode.Tag = demogVars;
                        treeNode.ToolTipText = demogVars.VarName.Trim();
                        listTreeNode.Add(treeNode);
                    });
                }
                else
                {
                    TriStateTreeNode treeNode = null;

                    // The font in nodeTxtoldFont is disposed in the finally block; underlineFont is a
                    // separate Font built from it and is not disposed there.
                    nodeTxtoldFont = new System.Drawing.Font("courier", 8.0f, FontStyle.Underline);

                    System.Drawing.Font underlineFont = new System.Drawing.Font(nodeTxtoldFont, FontStyle.Underline);

                    // "Add New" carries the string tag "AddNew" instead of a DemogVars, so reading
                    // this Tag with "as DemogVars" gives null.
                    treeNode = new TriStateTreeNode("Add New", 7, 7);
                    treeNode.CheckboxVisible = false;
                    treeNode.NodeFont = underlineFont;
                    treeNode.ForeColor = Color.Blue;
                    // NodeFont is replaced again with a new underlined Font that has
                    // underlineFont's family and size, and the node keeps this second font.
                    treeNode.NodeFont = new System.Drawing.Font(treeNode.NodeFont.FontFamily, treeNode.NodeFont.Size, FontStyle.Underline);
                    treeNode.Tag = "AddNew";
                    treeNode.ToolTipText = "Add New";
                    listTreeNode.Add(treeNode);

                    // Every current-file entry counts rows of the "lar" table (FieldName "COUNT")
                    // and has IsFromCurrentFile set to "1". The entries differ only in
                    // AggregateExpr and their names.
                    treeNode = new TriStateTreeNode("Current File: All", 8, 9);
                    treeNode.CheckboxVisible = false;
                    DemogVars newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1') or (lar.Action='2') or (lar.Action='3') or (lar.Action='4') or (lar.Action='5') or (lar.Action='6') or (lar.Action='7') or (lar.Action='8')";
                    newdemogVars.VarName = "Current File: All";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: All";
                    listTreeNode.Add(treeNode);

                    treeNode = new TriStateTreeNode("Current File: Active Filter", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    // The active filter is read once, when this node is built. A later filter
                    // change shows up only after this level is built again.
                    string filterExpr = ThemeManager.Instance.MapControl.GetSystemFilter();
                    newdemogVars.AggregateExpr = filterExpr;
                    newdemogVars.VarName = "Current File: Active Filter";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Active Filter";
                    listTreeNode.Add(treeNode);
                  
                    treeNode = new TriStateTreeNode("Current File: Originated", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1')";
                    newdemogVars.VarName = "Current File: Originated";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Originated";
                    listTreeNode.Add(treeNode);

                    treeNode = new TriStateTreeNode("Current File: Originated and Purchased", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1') or (lar.Action='6')";
                    newdemogVars.VarName = "Current File: Originated and Purchased";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Originated and Purchased";
                    listTreeNode.Add(treeNode);

                    // Stored nodes are cloned before they are added. A Windows Forms TreeNode can
                    // have only one parent, so this keeps the nodes held in MapState out of this
                    // tree.
                    if (MapState.treeNodeListForCurrentFileDataSet != null
                        && MapState.treeNodeListForCurrentFileDataSet.Count > 0)
                    {
                         
                        foreach (TriStateTreeNode tsn in MapState.treeNodeListForCurrentFileDataSet)
                        {                          
                            listTreeNode.Add(tsn.Clone() as TriStateTreeNode);
                        }

                    }
                }
            }
            catch (Exception ex)
            {
                // Every failure in the method lands here. The list returned afterwards holds only
                // the nodes added before the failure.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (nodeTxtoldFont != null)
                    nodeTxtoldFont.Dispose();
            }

            return listTreeNode;
        }

        /// <summary>
        /// Builds the same levels as GetMapDataTree and applies the same rules for empty, "Current
        /// File" and other paths. The one difference is that the "Current File" branch does not
        /// append the nodes stored in MapState.
        /// </summary>
        public List<TriStateTreeNode> GetPrintExportDataTree(string parentpath)
        {
            listTreeNode = new List<TriStateTreeNode>();
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                List<DemogVars> demogVarsList = null;
                if (parentpath != "Current File")
                {
                    demogVarsList = SQLDBManager.Instance.GetMapDataTree(parentpath);
                }

                if (parentpath == string.Empty)
                {
                    DemogVars newdemogVars = new DemogVars();
                    newdemogVars.DisplayOrder = 0;
                    newdemogVars.ParentID = demogVarsList[0].ParentID;
                    newdemogVars.VarName = "Current File";
                    newdemogVars.FieldName = "";
                    newdemogVars.AggregateExpr = demogVarsList[0].AggregateExpr;
                    newdemogVars.Tables = "";
                    newdemogVars.USCensusYear = demogVarsList[0].USCensusYear;
                    newdemogVars.IsNumaric = demogVarsList[0].IsNumaric;
                    newdemogVars.HasChild = "4";
                    demogVarsList.Add(newdemogVars);
                }

                if (parentpath != "Current File")
                {
                    listTreeNode = new List<TriStateTreeNode>();
                    Array.ForEach(demogVarsList.ToArray(), delegate(DemogVars demogVars)
                    {
                        TriStateTreeNode treeNode = null;
                        if (demogVars.HasChild != "0")
                        {
                            treeNode = new TriStateTreeNode(demogVars.VarName.Trim(), 0, 1, new TriStateTreeNode[] { new TriStateTreeNode("Dummy") });
                        }
                        else
                        {
                            treeNode = new TriStateTreeNode(demogVars.VarName.Trim(), 8, 9);
                        }

                        treeNode.CheckboxVisible = false;
                        treeNode.Tag = demogVars;
                        treeNode.ToolTipText = demogVars.VarName.Trim();
                        listTreeNode.Add(treeNode);
                    });
                }
                else
                {
                    TriStateTreeNode treeNode = null;

                    nodeTxtoldFont = new System.Drawing.Font("courier", 8.0f, FontStyle.Underline);

                    System.Drawing.Font underlineFont = new System.Drawing.Font(nodeTxtoldFont, FontStyle.Underline);

                    treeNode = new TriStateTreeNode("Add New", 7, 7);
                    treeNode.NodeFont = underlineFont;
                    treeNode.ForeColor = Color.Blue;
                    treeNode.NodeFont = new System.Drawing.Font(treeNode.NodeFont.FontFamily, treeNode.NodeFont.Size, FontStyle.Underline);
                    treeNode.Tag = "AddNew";
                    treeNode.ToolTipText = "Add New";
                    listTreeNode.Add(treeNode);

                    // Sets the flag on the "Add New" node before treeNode is reassigned, so that
                    // node also ends up with CheckboxVisible set to false.
                    treeNode.CheckboxVisible = false;
                    treeNode = new TriStateTreeNode("Current File: All", 8, 9);
                    treeNode.CheckboxVisible = false;
                    DemogVars newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1') or (lar.Action='2') or (lar.Action='3') or (lar.Action='4') or (lar.Action='5') or (lar.Action='6') or (lar.Action='7') or (lar.Action='8')";
                    newdemogVars.VarName = "Current File: All";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: All";
                    listTreeNode.Add(treeNode);

                    treeNode = new TriStateTreeNode("Current File: Active Filter", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    string filterExpr = ThemeManager.Instance.MapControl.GetSystemFilter();
                    newdemogVars.AggregateExpr = filterExpr;
                    newdemogVars.VarName = "Current File: Active Filter";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Active Filter";
                    listTreeNode.Add(treeNode);

                    treeNode = new TriStateTreeNode("Current File: Originated", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1')";
                    newdemogVars.VarName = "Current File: Originated";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Originated";
                    listTreeNode.Add(treeNode);

                    treeNode = new TriStateTreeNode("Current File: Originated and Purchased", 8, 9);
                    treeNode.CheckboxVisible = false;
                    newdemogVars = new DemogVars();
                    newdemogVars.Tables = "lar";
                    newdemogVars.AggregateExpr = "(lar.Action = '1') or (lar.Action='6')";
                    newdemogVars.VarName = "Current File: Originated and Purchased";
                    newdemogVars.FieldName = "COUNT";
                    newdemogVars.IsFromCurrentFile = "1";
                    treeNode.Tag = newdemogVars;
                    treeNode.ToolTipText = "Current File: Originated and Purchased";
                    listTreeNode.Add(treeNode);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                if (nodeTxtoldFont != null)
                    nodeTxtoldFont.Dispose();
            }

            return listTreeNode;
        }

        #endregion

        /// <summary>
        /// OpenDataLabelStyleDialog
        /// </summary>
        /// <param name="fontstyle"></param>
        /// <param name="dataLabelApplyPrefrence"></param>
        /// <returns></returns>
        public bool OpenDataLabelStyleDialog(MapInfo.Styles.Font fontstyle, DataLabelApplyPrefrence dataLabelApplyPrefrence)
        {
            // Returns true only when the style dialog is accepted. Under the Default preference
            // the trackbars start from the map control's default transparencies. Under any other
            // preference they start from dataLabelSetting, which is first created from those same
            // defaults when it is still null.
            bool isChanged = false;

            if (dataLabelSetting == null)
            {
                dataLabelSetting = new DataLabelSetting();
                dataLabelSetting.Transparency = ThemeManager.Instance.MapControl.DefaultDataLabelSettings.Transparency;
                dataLabelSetting.BackTransparency = ThemeManager.Instance.MapControl.DefaultDataLabelSettings.BackTransparency;
            }

            if (dataLabelApplyPrefrence == DataLabelApplyPrefrence.Default)
            {
                isChanged = SetDataLabelSetting(dataLabelApplyPrefrence, fontstyle, ThemeManager.Instance.MapControl.DefaultDataLabelSettings.Transparency, ThemeManager.Instance.MapControl.DefaultDataLabelSettings.BackTransparency);
            }
            else
            {
                isChanged = SetDataLabelSetting(dataLabelApplyPrefrence, fontstyle, dataLabelSetting.Transparency, dataLabelSetting.BackTransparency);
            }

            return isChanged;
        }

        /// <summary>
        /// SetDataLabelSetting
        /// </summary>
        /// <param name="fontstyle"></param>
        /// <returns></returns>
        private bool SetDataLabelSetting(DataLabelApplyPrefrence LabelApplyPrefrence, MapInfo.Styles.Font fontstyle,
             double Transparency, double BackTransparency)
        {
            // Shows a fresh TextStyleDlg preset with fontstyle and the two transparency values,
            // and stores the results on OK. The transparency trackbars are found by control name:
            // each "trackBarValuePickerTranslucency" control is matched to the foreground or
            // background panel through its parent's name, and the "trackBar" inside it is used.
            bool isChanged = false;

            DataLabelTextStyleDlg = new TextStyleDlg();
            DataLabelTextStyleDlg.ShowIcon = false;
            DataLabelTextStyleDlg.FontStyle = fontstyle;

            TrackBar trackBar1 = null;
            TrackBar trackBar2 = null;

            // Controls.Find with true searches all nested controls and returns an empty array when
            // nothing matches. A trackbar that is not found leaves trackBar1 or trackBar2 null,
            // and its value is then neither set nor read back.
            Control[] foundcontrol = DataLabelTextStyleDlg.Controls.Find("trackBarValuePickerTranslucency", true);
            if (foundcontrol != null)
            {
                if (foundcontrol.Length > 0)
                {
                    foreach (Control cont in foundcontrol)
                    {
                        if (cont.Parent.Name == "colorPanel_ForeColor")
                        {
                            Control[] foundcontrolInner = cont.Controls.Find("trackBar", true);

                            if (foundcontrolInner != null)
                            {
                                if (foundcontrolInner.Length > 0)
                                {
                                    trackBar1 = foundcontrolInner[0] as TrackBar;

                                    if (trackBar1 != null)
                                    {
                                        // Convert.ToInt32 rounds a double to the nearest integer,
                                        // with halves going to the even one (2.5 gives 2).
                                        // TrackBar.Value throws if the result is outside the bar's
                                        // Minimum to Maximum range, and nothing in this method
                                        // catches that.
                                        trackBar1.Value = Convert.ToInt32(Transparency);
                                    }
                                }
                            }

                        }

                        if (cont.Parent.Name == "colorPanel_BackColor")
                        {
                            Control[] foundcontrolInner = cont.Controls.Find("trackBar", true);

                            if (foundcontrolInner != null)
                            {
                                if (foundcontrolInner.Length > 0)
                                {
                                    trackBar2 = foundcontrolInner[0] as TrackBar;

                                    if (trackBar2 != null)
                                    {
                                        trackBar2.Value = Convert.ToInt32(BackTransparency);
                                    }
                                }
                            }

                        }


                    }
                }
            }

            // On OK under the Default preference, the chosen font becomes DataLabelFont and the
            // trackbar values go into dataLabelSetting. Under any other preference, the dialog's
            // font is not kept and the trackbar values are written to the map control's
            // DefaultDataLabelSettings. Cancel changes nothing and returns false.
            if (DataLabelTextStyleDlg.ShowDialog() == DialogResult.OK)
            {
                if (LabelApplyPrefrence == DataLabelApplyPrefrence.Default)
                {
                    DataLabelFont = DataLabelTextStyleDlg.FontStyle;

                    if (dataLabelSetting != null)
                    {
                        if (trackBar1 != null)
                        {
                            dataLabelSetting.Transparency = trackBar1.Value;
                        }
                        if (trackBar2 != null)
                        {
                            dataLabelSetting.BackTransparency = trackBar2.Value;
                        }
                    }
                }
                else
                {
                    if (trackBar1 != null)
                    {
                        ThemeManager.Instance.MapControl.DefaultDataLabelSettings.Transparency = trackBar1.Value;
                    }
                    if (trackBar2 != null)
                    {
                        ThemeManager.Instance.MapControl.DefaultDataLabelSettings.BackTransparency = trackBar2.Value;
                    }
                }
                isChanged = true;

                // Set whenever the dialog is accepted, whether or not any value actually differs
                // from before.
                IsCustomDisplay = true;
            }

            return isChanged;
        }

        /// <summary>
        /// Returns the shared DataLabelFont, building it from the map control's defaults the first
        /// time. Instance is this same object, because the constructor is private.
        /// </summary>
        public MapInfo.Styles.Font DefaultDataLabelFont()
        {
            if (Instance.DataLabelFont == null)
            {
                Instance.DataLabelFont = GetDefaultDataLabelFont();
            }

            return Instance.DataLabelFont;
        }

        /// <summary>
        /// GetDefaultDataLabelFont
        /// </summary>
        /// <returns></returns>
        public MapInfo.Styles.Font GetDefaultDataLabelFont()
        {
            // Builds a MapInfo font from DefaultDataLabelSettings. When those settings are null,
            // it uses a fixed Arial 10 font with color (0,0,255), regular, transparent and
            // underlined.
            MapInfo.Styles.Font fontstyle = null;

            if (MapControl.DefaultDataLabelSettings != null)
            {
                fontstyle = new MapInfo.Styles.Font();
                // BackColor and FontForeColor are stored as "R,G,B" text. Fewer than three
                // comma-separated parts, or a part that is not a number, throws here, and this
                // method has no catch.
                string[] RGBEntryBgColor = MapControl.DefaultDataLabelSettings.BackColor.Split(',');

                // Alpha is Ceiling((100 - BackTransparency) * 2.55): 0 gives 255 (opaque), 50
                // gives 128 and 100 gives 0. A value below 0 or above 100 gives an alpha outside 0
                // to 255, and Color.FromArgb throws. The font color below uses Transparency in the
                // same way.
                Color bgColor = Color.FromArgb(Convert.ToInt32(Math.Ceiling((100 - MapControl.DefaultDataLabelSettings.BackTransparency) * 2.55)), Convert.ToInt32(RGBEntryBgColor[0]), Convert.ToInt32(RGBEntryBgColor[1]), Convert.ToInt32(RGBEntryBgColor[2]));

                double transparency = (100-MapControl.DefaultDataLabelSettings.Transparency) * 2.55;
                transparency = Math.Ceiling(transparency);
                string[] RGBEntry = MapControl.DefaultDataLabelSettings.FontForeColor.Split(',');
                Color fontcolor = Color.FromArgb(Convert.ToInt32(transparency), Convert.ToInt32(RGBEntry[0]), Convert.ToInt32(RGBEntry[1]), Convert.ToInt32(RGBEntry[2]));
                string bgcolor = MapControl.DefaultDataLabelSettings.BackGround;
                string fname = MapControl.DefaultDataLabelSettings.FontName;
                string ffStyle = MapControl.DefaultDataLabelSettings.FontStyle;
                double fsize = MapControl.DefaultDataLabelSettings.FontSize;
                bool textEffectBold = MapControl.DefaultDataLabelSettings.TextEffectBold;
                bool textEffectUnderline = MapControl.DefaultDataLabelSettings.TextEffectUnderline;
                bool textEffectShadow = MapControl.DefaultDataLabelSettings.TextEffectShadow;
                bool textEffectItalic = MapControl.DefaultDataLabelSettings.TextEffectItalic;
                bool textEffectAllCaps = MapControl.DefaultDataLabelSettings.TextEffectAllCaps;
                bool textEffectExpand = MapControl.DefaultDataLabelSettings.TextEffectExpand;

                // The BackGround text chooses the effect. "Transparent" leaves the background
                // color unused, "Highlighted" applies it, and any other value, including null,
                // falls through to Outlined with the background color.
                if (TextEffect.Transparent.ToString() == bgcolor)
                {
                    fontstyle.TextEffect = TextEffect.Transparent;
                }
                else if (TextEffect.Highlighted.ToString() == bgcolor)
                {
                    fontstyle.TextEffect = TextEffect.Highlighted;
                    fontstyle.BackColor = bgColor;
                }
                else
                {
                    fontstyle.TextEffect = TextEffect.Outlined;
                    fontstyle.BackColor = bgColor;
                }


                // Bold is only ever switched on here. When TextEffectBold is false, the weight
                // keeps whatever a new MapInfo font starts with.
                if (textEffectBold)
                {
                    fontstyle.FontWeight = FontWeight.Bold;
                }

                if (textEffectUnderline)
                {
                    fontstyle.TextDecoration = TextDecoration.UnderLine;
                }
                else
                {
                    fontstyle.TextDecoration = TextDecoration.None;
                }

                if (textEffectShadow)
                {
                    fontstyle.Shadow = true;
                }
                else
                {
                    fontstyle.Shadow = false;
                }

                if (textEffectItalic)
                {
                    fontstyle.FontFaceStyle = FontFaceStyle.Italic;
                }
                else
                {
                    fontstyle.FontFaceStyle = FontFaceStyle.Regular;
                }

                if (textEffectAllCaps)
                {
                    fontstyle.TextCase = TextCase.AllCaps;
                }
                else
                {
                    fontstyle.TextCase = TextCase.Normal;
                }

                if (textEffectExpand)
                {
                    fontstyle.DblSpace = true;
                }
                else
                {
                    fontstyle.DblSpace = false;
                }

                fontstyle.ForeColor = fontcolor;
                // A FontStyle setting of "Regular" overrides the italic chosen above, and any
                // other FontStyle text keeps that italic choice. A null FontStyle throws on
                // ToString.
                if (FontFaceStyle.Regular.ToString() == ffStyle.ToString())
                {
                    fontstyle.FontFaceStyle = FontFaceStyle.Regular;
                }


                fontstyle.Size = fsize;
                fontstyle.Name = fname;
            }
            else
            {
                // This fallback matches the font ShowDataLabel applies when it is given no font at
                // all.
                fontstyle = new MapInfo.Styles.Font("Arial", 10, Color.FromArgb(0, 0, 255), Color.Black, FontFaceStyle.Regular, FontWeight.Normal, TextEffect.Transparent, TextDecoration.UnderLine, TextCase.Normal, false, false);
            }

            return fontstyle;
        }


        /// <summary>
        /// Prefills the three slot names, shows the custom label dialog modally, and records the
        /// outcome in dataLabelsettings, which is also returned. A slot's name comes from
        /// SeletedDataLabel when the slot has a selection. Otherwise it comes from the link text
        /// after ": ", so "Current: Median" gives "Median". A slot whose link text is "Current:" or
        /// "Current: No layer selected" stays blank.
        /// </summary>
        public DataLabelState ShowCustomDataLabelDialog()
        {
            String tempDatalabelName = string.Empty;

            if (customLabelDlg == null)
            {
                customLabelDlg = new CustomLabelDlg();
            }

            if (customLabelDlg != null)
            {

                customLabelDlg.customLabelControl1.TextLabel1 = "";
                customLabelDlg.customLabelControl1.TextLabel2 = "";
                customLabelDlg.customLabelControl1.TextLabel3 = "";

                // Unlike the tree loaders, this test does not check for empty text before the
                // Substring below.
                if (mapConfigManager.LblSelectALayerLabel1TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".Trim().ToUpper()
                    && mapConfigManager.LblSelectALayerLabel1TextForCustomLabel.Trim().ToUpper() != "Current:".Trim().ToUpper())
                {
                    if (SeletedDataLabel.ContainsKey(1))
                    {
                        customLabelDlg.customLabelControl1.TextLabel1 = SeletedDataLabel[1].VarName;
                    }
                    else
                    {
                        tempDatalabelName = mapConfigManager.LblSelectALayerLabel1TextForCustomLabel;
                        tempDatalabelName = tempDatalabelName.Substring(tempDatalabelName.IndexOf(":") + 2);
                        customLabelDlg.customLabelControl1.TextLabel1 = tempDatalabelName;
                    }

                }

                if (mapConfigManager.LblSelectALayerLabel2TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".Trim().ToUpper()
                    && mapConfigManager.LblSelectALayerLabel2TextForCustomLabel.Trim().ToUpper() != "Current:".Trim().ToUpper())
                {

                    if (SeletedDataLabel.ContainsKey(2))
                    {
                        customLabelDlg.customLabelControl1.TextLabel2 = SeletedDataLabel[2].VarName;
                    }
                    else
                    {
                        tempDatalabelName = mapConfigManager.LblSelectALayerLabel2TextForCustomLabel;
                        tempDatalabelName = tempDatalabelName.Substring(tempDatalabelName.IndexOf(":") + 2);
                        customLabelDlg.customLabelControl1.TextLabel2 = tempDatalabelName;

                    }
                }

                if (mapConfigManager.LblSelectALayerLabel3TextForCustomLabel.Trim().ToUpper() != "Current: No layer selected".Trim().ToUpper()
                    && mapConfigManager.LblSelectALayerLabel3TextForCustomLabel.Trim().ToUpper() != "Current:".Trim().ToUpper())
                {
                    if (SeletedDataLabel.ContainsKey(3))
                    {
                        customLabelDlg.customLabelControl1.TextLabel3 = SeletedDataLabel[3].VarName;
                    }
                    else
                    {
                        tempDatalabelName = mapConfigManager.LblSelectALayerLabel3TextForCustomLabel;
                        tempDatalabelName = tempDatalabelName.Substring(tempDatalabelName.IndexOf(":") + 2);
                        customLabelDlg.customLabelControl1.TextLabel3 = tempDatalabelName;
                    }
                }

                // The visibility flags are set from the selection only on the first call. Later
                // calls keep whatever the dialog or other methods have left in them.
                if (Instance.IsFirstTime)
                {
                    if (SeletedDataLabel.ContainsKey(1))
                    {
                        Instance.IsFirstlabelVisible = true;
                    }
                    if (SeletedDataLabel.ContainsKey(2))
                    {
                        Instance.IsSecondlabelVisible = true;
                    }
                    if (SeletedDataLabel.ContainsKey(3))
                    {
                        Instance.IsThirdlabelVisible = true;
                    }
                    Instance.IsFirstTime = false;
                }

                // OK with no slot visible is reported as Cancel, and dismissing the dialog gives
                // None.
                if (DialogResult.OK == customLabelDlg.ShowDialog())
                {
                    if (Instance.IsFirstlabelVisible || Instance.IsSecondlabelVisible || Instance.IsThirdlabelVisible)
                    {
                        dataLabelsettings = DataLabelState.OK;
                    }
                    else
                    {
                        dataLabelsettings = DataLabelState.Cancel;
                    }

                }
                else
                {
                    dataLabelsettings = DataLabelState.None;
                }
            }

            return dataLabelsettings;
        }


        /// <summary>
        /// Show Add custom Coordinate File dialog box.
        /// </summary>
        /// <param name="FileName">FileName</param>
        public void ShowAddCustomCoordinateDialog(string FileName)
        {
            // Creates a new dialog on every call, keeps it in addCoordinatefile and blocks until
            // the dialog closes.
            addCoordinatefile = new AddCustomCoordinateFile(CoordinateFileType.Custom, this.MapControl, true);
            addCoordinatefile.ShowDialog();
        }


        // Clear custom coordinate file out of memory.
        /// <summary>
        /// MapInfoTableInfoMemTable
        /// </summary>
        /// <param name="tableAlias"></param>
        /// <param name="tableName"></param>
        /// <param name="isTemVisiable"></param>
        /// <returns></returns>
        public Table MapInfoTableInfoMemTable(string tableAlias, string tableName, bool isTemVisiable)
        {
            // Reuses the catalog table under tableAlias by emptying it, or creates it with
            // CreateMemoryNativeTable's columns when no such table exists. If clearing fails, the
            // exception policy handles it and the table is still returned as it was.
            Table tbl = Session.Current.Catalog.GetTable(tableAlias);
            if (tbl != null)
            {
                try
                {
                    tbl.Clear();
                }
                catch (Exception ex)
                {
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
            }
            else
            {
                if (tbl != null)
                    tbl.Close();

                // tableName becomes the new table's Description, while tableAlias is its catalog
                // alias.
                TableInfoMemTable tableInfo = CreateMemoryNativeTable(tableAlias, tableName);
                tbl = Session.Current.Catalog.CreateTable(tableInfo);
            }
            return tbl;
        }
        /// <summary>
        /// CreateMemoryNativeTable
        /// </summary>
        /// <param name="tableAlias"></param>
        /// <param name="tableName"></param>
        /// <returns></returns>
        public TableInfoMemTable CreateMemoryNativeTable(string tableAlias, string tableName)
        {
            // Columns of the in-memory area table: 254-character indexed strings for name, tooltip
            // and each geography code, a geometry column in the map's current display coordinate
            // system, and a style column.
            TableInfoMemTable tableInfo = new TableInfoMemTable(tableAlias);
            tableInfo.Description = tableName;

            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("ToolTip", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(MapControl.Map.Map.GetDisplayCoordSys()));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("STATE", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("MSA", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("COUNTY", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("CENSUSTRAC", 254));
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("TRCT_INCM_CATG", 254));

            tableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());
            return tableInfo;
        }

        /// <summary>
        /// MapInfoTableInfoMemLabelTable
        /// </summary>
        /// <param name="tableAlias"></param>
        /// <param name="tableName"></param>
        /// <param name="isTemVisiable"></param>
        /// <returns></returns>
        public Table MapInfoTableInfoMemLabelTable(string tableAlias, string tableName, bool isTemVisiable)
        {
            // An existing table is emptied only when isTemVisiable is true and its Description
            // equals the alias; otherwise it is closed and rebuilt. A rebuild passes the alias as
            // the description too, so a table made here always passes that check later.
            // ShowDataLabel passes false, so each of its calls closes and recreates
            // "LANVARIODataLabelLayer".
            Table tbl = Session.Current.Catalog.GetTable(tableAlias);
            if (tbl != null)
            {
                if (isTemVisiable && tbl.TableInfo.Description.Equals(tableAlias))
                {
                    try
                    {
                        tbl.Clear();
                    }
                    catch (Exception ex)
                    {
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                }
                else
                {

                    if (tbl != null)
                        tbl.Close();

                    TableInfoMemTable tableInfo = CreateMemoryNativeLabelTable(tableAlias, tableAlias);
                    tbl = Session.Current.Catalog.CreateTable(tableInfo);
                }
            }
            else
            {
                TableInfoMemTable tableInfo = CreateMemoryNativeLabelTable(tableAlias, tableAlias);
                tbl = Session.Current.Catalog.CreateTable(tableInfo);
            }
            return tbl;
        }

        /// <summary>
        /// CreateMemoryNativeLabelTable
        /// </summary>
        /// <param name="tableAlias"></param>
        /// <param name="tableName"></param>
        /// <returns></returns>
        public TableInfoMemTable CreateMemoryNativeLabelTable(string tableAlias, string tableName)
        {

            // Each row holds an area name, three string value columns MapData1 to MapData3, the
            // area geometry and its style. The value column names match the "MapData" plus
            // slot-number alias that ShowDataLabel inserts into. Because the value columns are
            // strings, ShowDataLabel can write formatted numbers back into them.
            TableInfoMemTable tableInfo = new TableInfoMemTable(tableAlias);
            tableInfo.Description = tableName;
            tableInfo.Columns.Add(ColumnFactory.CreateIndexedStringColumn("Name", 254));

            // Column order matters: ShowDataLabel reads positions 1 to 3 of each feature as
            // MapData1 to MapData3, with Name at position 0.
            MapInfo.Data.Column mapData = ColumnFactory.CreateIndexedStringColumn("MapData1", 254);
            tableInfo.Columns.Add(mapData);

            mapData = ColumnFactory.CreateIndexedStringColumn("MapData2", 254);
            tableInfo.Columns.Add(mapData);

            mapData = ColumnFactory.CreateIndexedStringColumn("MapData3", 254);
            tableInfo.Columns.Add(mapData);

            tableInfo.Columns.Add(ColumnFactory.CreateFeatureGeometryColumn(MapControl.Map.Map.GetDisplayCoordSys()));

            tableInfo.Columns.Add(ColumnFactory.CreateStyleColumn());


            return tableInfo;
        }

        // Show data label for custom geography
        /// <summary>
        /// ShowDataLabel
        /// </summary>
        /// <param name="geoBreakDownArea"></param>
        /// <param name="areaType"></param>
        /// <param name="_labelLayer"></param>
        /// <param name="LabelTable"></param>
        /// <param name="DataLabelFont"></param>
        /// <param name="DataLabelPrefixText"></param>
        /// <param name="VisibleLabelLayer"></param>
        public void ShowDataLabel(string geoBreakDownArea, AreaType areaType, LabelLayer _labelLayer, Dictionary<int, DataTable> LabelTable, MapInfo.Styles.Font DataLabelFont, Dictionary<int, string> DataLabelPrefixText, Dictionary<int, bool> VisibleLabelLayer)
        {
            // Fills the label table from each slot's DataTable, attaches one label source per slot
            // to _labelLayer, and places the layer on top of the map. A null layer returns at
            // once. Other failures go to the exception policy, either per slot inside the loop or
            // for the whole method in the outer catch.
            if (_labelLayer == null)
                return;

            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            try
            {
                string mapTableAlias = string.Empty;
                // Tract and county maps use the theme manager's last layer alias when the last
                // activity year differs from the default year and either the last year is 2004 or
                // later or the default year is before 2004. If that alias is empty, GetLayerAlias
                // is used instead. For example, last 2006 with default 2003 uses the last alias,
                // while last 2003 with default 2006 calls GetLayerAlias. Every other case calls
                // GetLayerAlias with the default census and activity years.
                if (AreaType.Tract == areaType || AreaType.County == areaType)
                {
                    if (MapControl.LastActivityYear != MapControl.DefaultActivityYear)
                    {
                        if (MapControl.LastActivityYear >= 2004 || MapControl.DefaultActivityYear < 2004)
                        {
                            mapTableAlias = ThemeManager.Instance.LastLayerAlias;

                            if (string.IsNullOrEmpty(mapTableAlias))
                            {
                                mapTableAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                            }
                        }
                        else
                        {
                            mapTableAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                        }
                    }
                    else
                    {
                        mapTableAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                    }

                }
                else
                {
                    mapTableAlias = ThemeManager.Instance.GetLayerAlias(areaType, MapControl.DefaultCensusYear, MapControl.DefaultActivityYear);
                }

                // Existing sources and the per-slot source map are cleared together so that the
                // Add calls below can use the slot keys again.
                if (_labelLayer != null && _labelLayer.Sources.Count > 0)
                {
                    _labelLayer.Sources.Clear();
                    _Datalabelsource.Clear();
                }

                TableInfoAdoNet adoTableInfo = null;
                Table tbl = null;

                // One shared in-memory table holds the rows for all slots. Each slot inserts its
                // own rows, filling only its own MapData column.
                Table datalabelcustomTable = MapInfoTableInfoMemLabelTable("LANVARIODataLabelLayer", mapTableAlias, false);

                foreach (KeyValuePair<int, DataTable> datalable in LabelTable)
                {
                    // Each slot gets a fresh connection and command, which the finally block
                    // closes and disposes whether the slot succeeded or failed.
                    MIConnection odbcConnection1 = new MIConnection();

                    MICommand cmd = odbcConnection1.CreateCommand();

                    adoTableInfo = null;
                    // Slot 1 gives "MapData1". A key outside 1 to 3 names a column the label table
                    // does not have, so that slot's insert fails and its catch handles the error.
                    string customMapTableAlias = "MapData" + datalable.Key.ToString();
                    tbl = null;

                    try
                    {
                        // Every slot uses the catalog alias "adoDataLabelTable1", so the previous
                        // slot's ADO table is closed before this slot's DataTable is opened under
                        // that name.
                        Session.Current.Catalog.CloseTable("adoDataLabelTable1");
                        // Set non-readonly on dynamic resultset
                        adoTableInfo = new TableInfoAdoNet("adoDataLabelTable1");
                        adoTableInfo.ReadOnly = false;
                        // Set data table to ResultSet
                        adoTableInfo.DataTable = datalable.Value;
                        // A null DataTable skips the slot without any message.
                        // GetSeletedDataLabelLayer stores null for an empty active filter.
                        if (adoTableInfo.DataTable != null)
                        {
                            Session.Current.Catalog.OpenTable(adoTableInfo);
                            // All dynamic tables require the primary geo keys (State, MSA, County, Tract.)
                            // This is because this is the best available geo to display the label.
                            // The actual custom geo information is added in separately.
                            if (odbcConnection1.State != ConnectionState.Open)
                            {
                                odbcConnection1.Open();
                            }
                            // Rows are joined on FIPS_55. The name and the Fld68 value come from
                            // the slot table, and the geometry and style come from the map layer.
                            // MSA maps also require the State columns to match.
                            if (areaType != AreaType.MSA){
                                    cmd.CommandText =
                                    "insert into  " + datalabelcustomTable.Alias + "(Name,Obj,Mi_Style," + customMapTableAlias + ")" + 
                                    "    SELECT " + 
                                    adoTableInfo.Alias + ".FIPS_55 Name," + 
                                    mapTableAlias + ".Obj," + 
                                    mapTableAlias + ".Mi_Style," + 
                                    adoTableInfo.Alias + ".Fld68 " + customMapTableAlias +
                                    "  FROM " + adoTableInfo.Alias + "," + mapTableAlias + 
                                        " where " + 
                                        mapTableAlias + ".FIPS_55 = " + adoTableInfo.Alias + ".FIPS_55";
                            } else {
                                cmd.CommandText =
                                    "insert into  " + datalabelcustomTable.Alias + "(Name,Obj,Mi_Style," + customMapTableAlias + ")" + 
                                    "    SELECT " + adoTableInfo.Alias + ".FIPS_55 Name," + 
                                    mapTableAlias + ".Obj," + mapTableAlias + ".Mi_Style," + 
                                    adoTableInfo.Alias + ".Fld68 " + customMapTableAlias +
                                    " FROM " + adoTableInfo.Alias + "," + mapTableAlias +
                                    " where " + mapTableAlias + ".FIPS_55 = " + adoTableInfo.Alias + ".FIPS_55 and " + 
                                        mapTableAlias + ".State=" + adoTableInfo.Alias + ".State";            
                            }
                            // Run the sql command
                            if (cmd.ExecuteNonQuery() > 0 )
                            {   
                                // A source is added unless the map already has a FeatureLayer
                                // under the label table's alias. A missing layer, or a label layer
                                // under that alias, both pass this test.
                                if (!(MapControl.Map.Map.Layers[datalabelcustomTable.Alias] is FeatureLayer))
                                {
                                    FeatureLayer lblcustomLayer = new FeatureLayer(datalabelcustomTable);

                                    tbl = Session.Current.Catalog.GetTable(datalabelcustomTable.Alias);

                                    // The source reads the shared label table and is named
                                    // "LabelSorce" followed by the slot number.
                                    _Datalabelsource.Add(datalable.Key, new LabelSource(tbl, "LabelSorce" + datalable.Key.ToString()));

                                    _Datalabelsource[datalable.Key].Enabled = true;

                                    _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = true;

                                    // Inserting at Count appends, so sources are listed in the
                                    // order the slots were processed.
                                    _labelLayer.Sources.Insert(_labelLayer.Sources.Count, _Datalabelsource[datalable.Key]);

                                    // With prefix text for the slot, the caption is the expression
                                    // "'Median : ' + MapData1", which shows for example "Median :
                                    // 1,234.50". A prefix map that is empty or lacks this slot
                                    // hides the slot. A null prefix map makes the caption the bare
                                    // value column.
                                    if (DataLabelPrefixText != null)
                                    {
                                        if (DataLabelPrefixText.Count > 0)
                                        {
                                            if (DataLabelPrefixText.ContainsKey(datalable.Key))
                                            {

                                                _Datalabelsource[datalable.Key].DefaultLabelProperties.Caption = "'" + DataLabelPrefixText[datalable.Key].ToString() + " : ' + " + customMapTableAlias;

                                            }
                                            else
                                            {
                                                _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = false;
                                            }
                                        }
                                        else
                                        {
                                            _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = false;
                                        }
                                    }
                                    else
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Caption = customMapTableAlias;

                                    }

                                    // When a visibility map is given, it overrides the result from
                                    // the prefixes: listed slots are shown and the rest are
                                    // hidden, even when the map is empty. A null map keeps the
                                    // visibility chosen above.
                                    if (VisibleLabelLayer != null)
                                    {
                                        if (VisibleLabelLayer.Count > 0)
                                        {
                                            if (VisibleLabelLayer.ContainsKey(datalable.Key))
                                            {
                                                _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = true;
                                            }
                                            else
                                            {
                                                _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = false;
                                            }
                                        }
                                        else
                                        {
                                            _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.Enabled = false;
                                        }
                                    }

                                    // With no font, the fixed Arial 10 default is used with offset
                                    // 7. A supplied font larger than size 10 gets offset 10; any
                                    // other size gets 7.
                                    if (DataLabelFont == null)
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Style.Font = new MapInfo.Styles.Font("Arial", 10, Color.FromArgb(0, 0, 255), Color.Black, MapInfo.Styles.FontFaceStyle.Regular, MapInfo.Styles.FontWeight.Normal, MapInfo.Styles.TextEffect.Transparent, MapInfo.Styles.TextDecoration.UnderLine, MapInfo.Styles.TextCase.Normal, false, false);
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Offset = 7;
                                    }
                                    else
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Style.Font = DataLabelFont;
                                        if (DataLabelFont.Size > 10)
                                        {
                                            _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Offset = 10;
                                        }
                                        else
                                        {
                                            _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Offset = 7;
                                        }
                                        
                                    }

                                    // Separate alignments place slot 1 to the middle right, slot 2
                                    // below center and slot 3 below right of each area's label
                                    // point. A key outside 1 to 3 keeps the source's default
                                    // alignment.
                                    if (datalable.Key == 1)
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Alignment = Alignment.MiddleRight;
                                    }
                                    else if (datalable.Key == 2)
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Alignment = Alignment.BelowCenter;
                                    }
                                    else if (datalable.Key == 3)
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Layout.Alignment = Alignment.BelowRight;
                                    }
                                    // Duplicate label text is suppressed when prefixes are given
                                    // and allowed when only values are shown. Overlap is always
                                    // disallowed, and each source is limited to 200 labels.
                                    if (DataLabelPrefixText != null)
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.AllowDuplicates = false;
                                    }
                                    else
                                    {
                                        _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.AllowDuplicates = true;
                                    }

                                    _Datalabelsource[datalable.Key].DefaultLabelProperties.Visibility.AllowOverlap = false;

                                    _Datalabelsource[datalable.Key].Maximum = 200;

                                }


                            }
                            else
                            {
                                // When the join inserts no rows, a message is queued under the
                                // slot number plus 4 (5, 6 or 7 for slots 1 to 3). It names the
                                // slot and the DataTable's TableName, which
                                // GetSeletedDataLabelLayer sets to the variable name.
                                ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Add(datalable.Key + 4, "Data label " + datalable.Key.ToString() + "," + LabelTable[datalable.Key].TableName + "  is not available for the specified Map.");
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                         ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (cmd != null)
                        {
                            cmd.Dispose();
                        }

                        if (odbcConnection1 != null)
                        {
                            odbcConnection1.Close();
                            odbcConnection1.Dispose();
                        }
                    }
                }

                // After all slots are processed, every feature in the label table is read back
                // through a second connection so its value columns can be reformatted.
                MIConnection odbcConnection2 = new MIConnection();
                odbcConnection2.CreateCommand();

                IResultSetFeatureCollection layerFeatureCollection = null;
                if (odbcConnection2.State != ConnectionState.Open)
                {
                    odbcConnection2.Open();
                }
                MICommand cmd1 = odbcConnection2.CreateCommand();
                cmd1.CommandText = "SELECT  *  from " + datalabelcustomTable.Alias;
                // Selects all columns, so each feature's positions follow the label table's column
                // order.
                layerFeatureCollection = cmd1.ExecuteFeatureCollection();

           
                cmd1.Dispose();

                for (int i = 0; i < layerFeatureCollection.Count; i++)
                {
                    Feature feature = layerFeatureCollection[i];
                    string tempStr = string.Empty;
                    // Empty values are skipped. Non-empty ones are reformatted with two decimals
                    // and the current culture's group separator, so "1234.5" becomes "1,234.50"
                    // under an English culture. A value that double.Parse cannot read throws into
                    // the outer catch before the layer is placed on the map.
                    if (!string.IsNullOrEmpty(feature[1].ToString()))
                    {
                        tempStr = double.Parse(feature[1].ToString()).ToString("N2");

                        feature[1] = tempStr;
                    }
                    if (!string.IsNullOrEmpty(feature[2].ToString()))
                    {
                        tempStr = double.Parse(feature[2].ToString()).ToString("N2");

                        feature[2] = tempStr;
                    }
                    if (!string.IsNullOrEmpty(feature[3].ToString()))
                    {
                        tempStr = double.Parse(feature[3].ToString()).ToString("N2");

                        feature[3] = tempStr;
                    }

                    // Writes the formatted strings back to the table, so the labels show them
                    // instead of the raw joined values.
                    datalabelcustomTable.UpdateFeature(feature);
                }

                layerFeatureCollection.Clear();


                // Any copy of this label layer already on the map is removed before the layer is
                // inserted at index 0, so it is never listed twice and draws above all other
                // layers.
                foreach (LabelLayer item in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapLayerFilterFactory.FilterByLayerType(LayerType.Label)))
                {
                    if (item.Type == LayerType.Label)
                    {
                        if (item.Alias == _labelLayer.Alias)
                        {
                            this.MapControl.Map.Map.Layers.Remove(_labelLayer.Alias);
                            break;
                        }

                    }

                }

                this.MapControl.Map.Map.Layers.Insert(0, _labelLayer);

                // "Selected_Area" is then moved to index 0, above the data labels, whenever it
                // exists as a feature layer.
                FeatureLayer selectedLayer = this.MapControl.Map.Map.Layers["Selected_Area"] as FeatureLayer;
                if (selectedLayer != null)
                {
                    this.MapControl.Map.Map.Layers.Remove("Selected_Area");
                    this.MapControl.Map.Map.Layers.Insert(0, selectedLayer);
                }

                // Only the last slot's ADO table is still open at this point; each earlier one was
                // closed by CloseTable at the start of the next slot.
                if (adoTableInfo != null)
                {
                    Session.Current.Catalog.CloseTable(adoTableInfo.Alias);
                    adoTableInfo.Dispose();
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }



        /// <summary>
        /// Rebuilds _DataLabelTable from SeletedDataLabel. For each slot it sets that slot's
        /// visible flag, asks mapConfigManager for a DataTable that matches the active data-file
        /// option, and stores the table under the slot number. A DataFileDisplay value not listed
        /// below leaves the slot's previous entry in place. Keys that are no longer selected are
        /// not removed by this method.
        /// </summary>
        public void GetSeletedDataLabelLayer()
        {
            try
            {          
                AreaType AreaTypes = StateOfForm.Type;
            int i = 0;
            int dataLabelNumVal = -1;
            string IscurrentFileMapData = string.Empty;

            foreach (var vars in Instance.SeletedDataLabel)
            {
                // ElementAt(i) walks the same key order as the foreach, so dataLabelNumVal always
                // equals vars.Key. It picks the slot's current-file flag, which is passed on as
                // text.
                dataLabelNumVal = Instance.SeletedDataLabel.Keys.ElementAt(i);

                if (dataLabelNumVal == 1)
                {
                    IscurrentFileMapData = mapConfigManager.IsCurrentFileThematicDataLabel1.ToString();
                }
                else if (dataLabelNumVal == 2)
                {
                    IscurrentFileMapData = mapConfigManager.IsCurrentFileThematicDataLabel2.ToString();
                }
                else if (dataLabelNumVal == 3)
                {
                    IscurrentFileMapData = mapConfigManager.IsCurrentFileThematicDataLabel3.ToString();
                }


                if (vars.Key == 1)
                {
                    Instance.IsFirstlabelVisible = true;
                }
                if (vars.Key == 2)
                {
                    Instance.IsSecondlabelVisible = true;
                }
                if (vars.Key == 3)
                {
                    Instance.IsThirdlabelVisible = true;
                }


                // If the node is the fake current file showing no layers (i.e. just the icons) then
                // null out the datatable.
                if (vars.Value.VarName == "Current File: Active Filter" && vars.Value.AggregateExpr.Equals(string.Empty))
                {
                    // Each branch removes and then adds because Dictionary.Add throws on an
                    // existing key. The null stored here makes ShowDataLabel skip the slot.
                    if (_DataLabelTable.ContainsKey(vars.Key))
                    {
                        _DataLabelTable.Remove(vars.Key);
                    }
                    _DataLabelTable.Add(vars.Key, null);
                    

                }
                else
                {
                    // Each data-file option calls its own builder with a one-variable list, Range
                    // as the theme type and the slot's current-file flag text. A null result is
                    // stored as it is.
                    if (this.StateOfForm.DataFileDisplay == "radioBtnCurrentFile")
                    {
                        List<DemogVars> currentFileDemogsTree = new List<DemogVars>();

                        currentFileDemogsTree.Add(vars.Value);

                        if (_DataLabelTable.ContainsKey(vars.Key))
                        {
                            _DataLabelTable.Remove(vars.Key);
                        }


                        // Naming the table after the variable lets ShowDataLabel's "not available"
                        // message name the variable.
                        DataTable customAreaDataTable = mapConfigManager.GetCurrentFileAreasInformation(AreaTypes, currentFileDemogsTree, ThemeType.Range, IscurrentFileMapData);
                        if (customAreaDataTable != null)
                        {
                            customAreaDataTable.TableName = vars.Value.VarName;
                        }

                        _DataLabelTable.Add(vars.Key, customAreaDataTable);
                    }
                    else if (StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
                    {
                        List<DemogVars> customFilesDemogsTree = new List<DemogVars>();

                        customFilesDemogsTree.Add(vars.Value);

                        if (_DataLabelTable.ContainsKey(vars.Key))
                        {
                            _DataLabelTable.Remove(vars.Key);
                        }


                        DataTable customAreaDataTable = mapConfigManager.GetAssessmentAreasFilesInformation(AreaTypes, customFilesDemogsTree, ThemeType.Range, IscurrentFileMapData);
                        if (customAreaDataTable != null)
                        {
                            customAreaDataTable.TableName = vars.Value.VarName;
                        }

                        _DataLabelTable.Add(vars.Key, customAreaDataTable);

                    }
                    else if (StateOfForm.DataFileDisplay == "radioBtnCustomArea")
                    {
                        List<DemogVars> customFilesDemogsTree = new List<DemogVars>();

                        customFilesDemogsTree.Add(vars.Value);

                        if (_DataLabelTable.ContainsKey(vars.Key))
                        {
                            _DataLabelTable.Remove(vars.Key);
                        }

                        DataTable customAreaDataTable = mapConfigManager.GetCustomAreasFilesInformation(AreaTypes, customFilesDemogsTree, ThemeType.Range, IscurrentFileMapData);
                        if (customAreaDataTable != null)
                        {
                            customAreaDataTable.TableName = vars.Value.VarName;
                        }

                        _DataLabelTable.Add(vars.Key, customAreaDataTable);
                    }
                }
               
                i++;
            }
        }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Entry point for drawing the labels. With no selection it only disables the layer.
        /// Otherwise it enables the layer, rebuilds the slot tables and calls ShowDataLabel with
        /// the form's geography breakdown and area type.
        /// </summary>
        public void CreateDataLable(Dictionary<int, string> DataLabelPrefixText, Dictionary<int, bool> VisibleLabelLayer)
        {
            if (Instance.SeletedDataLabel.Count > 0)
            {
                if (_DatalabelLayer == null)
                {
                    // Created once and kept in the field. Its name "LANVARIODataLabelLayer" is the
                    // one RemoveDataLabelLayerFromMap and ShowLabelToolTip look up.
                    _DatalabelLayer = new LabelLayer("LANVARIODataLabelLayer", "linkLblSelectALayerAddDataLabel1");
                }

                _DatalabelLayer.Enabled = true;

                GetSeletedDataLabelLayer();

                // With no visibility map, no values-only mode and no prefixes, every selected slot
                // gets its variable name as a prefix, so labels read "Median : 1,234.50". In
                // values-only mode the prefix map stays null, and ShowDataLabel shows bare values
                // with duplicates allowed.
                if (VisibleLabelLayer == null && !IsDisplayValueVisible && DataLabelPrefixText == null)
                {
                    DataLabelPrefixText = new Dictionary<int, string>();
                    if (Instance.SeletedDataLabel.ContainsKey(1))
                    {
                        DataLabelPrefixText.Add(1, Instance.SeletedDataLabel[1].VarName);
                    }
                    if (Instance.SeletedDataLabel.ContainsKey(2))
                    {
                        DataLabelPrefixText.Add(2, Instance.SeletedDataLabel[2].VarName);
                    }
                    if (Instance.SeletedDataLabel.ContainsKey(3))
                    {
                        DataLabelPrefixText.Add(3, Instance.SeletedDataLabel[3].VarName);
                    }
                }

                // When no font has been chosen or restored yet, the default font built from the
                // map control's settings is used and kept in DataLabelFont.
                if (DataLabelFont == null)
                {
                    DataLabelFont = DefaultDataLabelFont();
                }

                ShowDataLabel(StateOfForm.GeoBreakDownArea, StateOfForm.Type, _DatalabelLayer, _DataLabelTable, DataLabelFont, DataLabelPrefixText, VisibleLabelLayer);

            }
            else
            {
                if (_DatalabelLayer != null)
                    _DatalabelLayer.Enabled = false;
            }
        }

        /// <summary>
        /// Empties all three slot trees, so the next LoadMapDataRootTreeView call on any of them
        /// reloads it from the database.
        /// </summary>
        public void ClearDataLabelSelection()
        {
            TreeControlSelectDataLabel1.Tree.Nodes.Clear();
            TreeControlSelectDataLabel2.Tree.Nodes.Clear();
            TreeControlSelectDataLabel3.Tree.Nodes.Clear();
        }

        /// <summary>
        /// Hides the three slot popups and keeps their nodes.
        /// </summary>
        public void HideDataLabelsTreeView()
        {
            TreeControlSelectDataLabel1.Hide();
            TreeControlSelectDataLabel2.Hide();
            TreeControlSelectDataLabel3.Hide();

        }

        /// <summary>
        /// Takes the label layer off the map and empties its sources and the per-slot source map.
        /// The local variable shadows the field, so the cached _DatalabelLayer object stays set,
        /// and CreateDataLable later reuses it and puts it back.
        /// </summary>
        public void RemoveDataLabelLayerFromMap()
        {
            LabelLayer _DatalabelLayer = this.MapControl.Map.Map.Layers["LANVARIODataLabelLayer"] as LabelLayer;
            if (_DatalabelLayer != null)
            {
                if (_DatalabelLayer.Sources != null && _DatalabelLayer.Sources.Count > 0)
                {
                    _DatalabelLayer.Sources.Clear();
                }

                if (_Datalabelsource != null && _Datalabelsource.Count > 0)
                {
                    _Datalabelsource.Clear();
                }

                this.MapControl.Map.Map.Layers.Remove(_DatalabelLayer);
            }
        }

        // Display tooltips for data labels.
        // _DatalabelLayer is not available anymore. We have to reopen the source feature collection
        // before looking for tool tips.
        public void ShowLabelToolTip()
        {

            // For every label drawn by the data label layer, inserts an invisible rectangle over
            // the label's bounds into the "DataLabelInfoTips" table and stores the label caption
            // in that row's InfoTip column.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {

                // Tips are rebuilt only while the label table exists in the catalog. Otherwise the
                // method returns with no change to the tips.
                if (Session.Current.Catalog.GetTable("LANVARIODataLabelLayer") !=null) 
                {
                    ClearDataLabelInfoTipsLayer();
                    MapInfo.Mapping.FeatureLayer infoTipslayer = CreateDataLabelInfoTipsLayer();
                    IMapLayerFilter filter = MapLayerFilterFactory.FilterByLayerType(LayerType.Label);
                    
                    foreach (LabelLayer labelLayer in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(filter))
                    {
                        if (labelLayer.Name.Equals("LANVARIODataLabelLayer"))
                        {
                            // The layer is refreshed before each source's Labels collection is
                            // read for bounds and captions.
                            labelLayer.Refresh();
                            foreach (LabelSource source in labelLayer.Sources)
                            {
                                foreach (MapInfo.Mapping.Label l in source.Labels)
                                {
                                    DRect r = new DRect(l.Geometry.Bounds.x1, l.Geometry.Bounds.y1, l.Geometry.Bounds.x2, l.Geometry.Bounds.y2);
                                    Rectangle rect = new Rectangle(this.MapControl.Map.Map.GetDisplayCoordSys(), r);
                                    // The interior color is transparent, so the rectangle does not
                                    // visually cover the label underneath.
                                    CompositeStyle cs = new CompositeStyle(new AreaStyle(new SimpleLineStyle(),new SimpleInterior(0, Color.Transparent)));
                                    Feature f = new Feature(rect, cs);
                                    // The inserted feature is fetched back by its MI_Key, so the
                                    // InfoTip value is set on the stored row and saved with
                                    // Update.
                                    MapInfo.Data.Key k = infoTipslayer.Table.InsertFeature(f);
                                    SearchInfo info = SearchInfoFactory.SearchWhere("MI_Key = '" + k + "'");
                                    f = (Feature)Session.Current.Catalog.SearchForFeature(infoTipslayer.Table, info);
                                    f["InfoTip"] = l.Caption;
                                    f.Update();

                                }
                            }

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Empties the tips table and removes its layer when that layer is on the map, while the
        /// table itself stays in the catalog for reuse. The cast throws if a layer of another kind
        /// uses that alias, and the catch passes the exception to the exception policy.
        /// </summary>
        public void ClearDataLabelInfoTipsLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                 
                FeatureLayer dataLabelInfoTipLayer = ((MapInfo.Mapping.FeatureLayer)this.MapControl.Map.Map.Layers["DataLabelInfoTips"]);
                if (dataLabelInfoTipLayer != null)
                {
                    dataLabelInfoTipLayer.Table.Clear();
                    this.MapControl.Map.Map.Layers.Remove("DataLabelInfoTips");
                }         
              
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Returns the layer that shows the tooltip rectangles. It creates a temporary in-memory
        /// table, with geometry, style and a 200-character InfoTip column, only when that table is
        /// missing. It creates the layer at index 0 only when that is missing too. If an exception
        /// occurs, the layer found so far, possibly null, is returned.
        /// </summary>
        public MapInfo.Mapping.FeatureLayer CreateDataLabelInfoTipsLayer()
        {
            FeatureLayer returnFeatureLayer = null;
             try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                //Check to see if Table exists in memory, if not create new table.
                Table memoryTableForTooltips = Session.Current.Catalog.GetTable("DataLabelInfoTips");
                // An existing table is reused as it is, so rows that ClearDataLabelInfoTipsLayer
                // did not clear stay in it.
                if (memoryTableForTooltips == null)
                {
                    TableInfoMemTable tableInfoNative = new TableInfoMemTable("DataLabelInfoTips");
                    tableInfoNative.Temporary = true;

                    // Add columns
                    Column column = new GeometryColumn(this.MapControl.Map.Map.GetDisplayCoordSys());
                    column.Alias = "obj";
                    column.DataType = MIDbType.FeatureGeometry;
                    tableInfoNative.Columns.Add(column);

                    column = new Column();
                    column.Alias = "MI_Style";
                    column.DataType = MIDbType.Style;
                    tableInfoNative.Columns.Add(column);

                    // Add LABEL column
                    column = new MapInfo.Data.Column();
                    column.Alias = "InfoTip";
                    column.DataType = MIDbType.Char;
                    column.Width = 200;
                    tableInfoNative.Columns.Add(column);

                    // Create NON-GRAPHICAL TABLE from TableInfoMemTable
                    memoryTableForTooltips = Session.Current.Catalog.CreateTable(tableInfoNative);
                }
                // Null table or layer makes the method return null, and ShowLabelToolTip would
                // then fail on its Table and hand the error to the exception policy.
                if (memoryTableForTooltips == null) // the file is corrupt
                    return null;

                if (returnFeatureLayer == null)
                {

                    returnFeatureLayer = (FeatureLayer)this.MapControl.Map.Map.Layers["DataLabelInfoTips"];
                }
                if (returnFeatureLayer == null)
                {

                    returnFeatureLayer = new FeatureLayer(memoryTableForTooltips, "DataLabelInfoTips", "DataLabelInfoTips");
                    if (returnFeatureLayer != null)
                    {
                        this.MapControl.Map.Map.Layers.Insert(0, returnFeatureLayer);
                    }
                }
                if (returnFeatureLayer == null) // the file is corrupt
                    return null;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }

            return returnFeatureLayer;
        }
       
        /// <summary>
        /// In every label layer named "Labels", hides each source whose alias equals LayerAlias and
        /// clears its label modifiers. The sources themselves stay in the layer.
        /// </summary>
        public void ClearLayerLabelSourec(string LayerAlias)
        {
                    foreach (LabelLayer layer in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapLayerFilterFactory.FilterByLayerType(LayerType.Label)))
                    {
                            if (layer != null && layer.Name == "Labels")
                            {
                                for (int y = 0; y < layer.Sources.Count; y++)
                                {
                                    if (layer.Sources[y].Alias == LayerAlias)
                                    {
                                        layer.Sources[y].DefaultLabelProperties.Visibility.Enabled = false;
                                        layer.Sources[y].Modifiers.Clear();
                                    }

                                }

                            }
                      
                    }
		}



        /// <summary>
        /// Works like ClearLayerLabelSourec, but hides every source of a "Labels" layer whose map
        /// layer with the same alias is a disabled FeatureLayer.
        /// </summary>
        public void ClearLayerLabelSourecForHideLayer()
        {
                foreach (LabelLayer layer in this.MapControl.Map.Map.Layers.GetMapLayerEnumerator(MapLayerFilterFactory.FilterByLayerType(LayerType.Label)))
                {
                        if (layer != null && layer.Name == "Labels")
                        {
                            for (int y = 0; y < layer.Sources.Count; y++)
                            {
                                if (this.MapControl.Map.Map.Layers[layer.Sources[y].Alias] is FeatureLayer && !(this.MapControl.Map.Map.Layers[layer.Sources[y].Alias] as FeatureLayer).Enabled)
                                {
                                    layer.Sources[y].DefaultLabelProperties.Visibility.Enabled = false;
                                    layer.Sources[y].Modifiers.Clear();
                                }

                            }
                        }
                }
        }

		/// <summary>
		/// SaveDataLabelIsDisplayValuesOnly
		/// </summary>
		/// <param name="savedMapID"></param>
		public void SaveDataLabelIsDisplayValuesOnly(int savedMapID)
		{
            // Stores the values-only flag as "True" or "False" under savedMapID, and only when at
            // least one slot is selected. RestoredDataLabelsDisplayValuesOnly parses the value
            // back.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
			if (SeletedDataLabel != null && SeletedDataLabel.Count > 0)
			{
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(
                                    IsDisplayValueVisible.ToString(),
                                    savedMapID,
                                    MapsThemeKeys.DataLabelsIsDisplayValuesOnly,
                                    string.Empty);
			}
		}


		/// <summary>
		/// SaveDataLabelIsCustomDisplay
		/// </summary>
		/// <param name="savedMapID"></param>
		public void SaveDataLabelIsCustomDisplay(int savedMapID)
		{
            // Stores the custom-display flag under savedMapID when at least one slot is selected.
            // IsRestoredDataLabelsCustomDisplay reads it back.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
			if (SeletedDataLabel != null && SeletedDataLabel.Count > 0)
			{
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(IsCustomDisplay.ToString(), savedMapID,
								MapsThemeKeys.DataLabelsIsCustomDisplay,
								string.Empty);
			}
		}


		/// <summary>
		/// SaveSeletedDataLabel
		/// </summary>
		/// <param name="savedMapID"></param>
		public void SaveSeletedDataLabel(int savedMapID)
		{
            // Writes one settings row per selected slot, using the slot number as the row's name
            // and the DemogVars serialized to XML as its value. If serialization fails, an empty
            // string is still written, and RestoreSeletedDataLabel skips empty rows like that.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
			if (SeletedDataLabel != null && SeletedDataLabel.Count > 0)
			{
                foreach(int keyCount in SeletedDataLabel.Keys)
                {
                    DemogVars demogVars = SeletedDataLabel[keyCount];
                    string seletedDataLabel= string.Empty;

                    using (MemoryStream ms = new MemoryStream())
                    {
                        try
                        {
                            XmlSerializer ser = new XmlSerializer(typeof(DemogVars));
                            ser.Serialize(ms, demogVars);
                            seletedDataLabel = MapState.UTF8ByteArrayToString(ms.ToArray());
                        }
                        catch (Exception ex)
                        {
                            Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                        }
                        finally
                        {
                            if (ms != null)
                            {
                                ms.Flush();
                                ms.Close();
                            }
                        }
                    }
                    // The slot number goes into the row's name column, which
                    // RestoreSeletedDataLabel converts back to the dictionary key.
                    SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(seletedDataLabel, savedMapID, MapsThemeKeys.SeletedDataLabel, keyCount.ToString());
                }
			}
		}

		/// <summary>
		/// SaveDataLabelsFont
		/// </summary>
		/// <param name="savedMapID"></param>
		public void SaveDataLabelsFont(int savedMapID)
		{
            // Saves the font with its fore and back colors set on FontSerializable alongside it.
            // Nothing is written while DataLabelFont is null, so a restore then keeps the current
            // font.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
			if (DataLabelFont != null)
			{
                FontSerializable fontSerializable = new FontSerializable();

			    fontSerializable.FontStyle = DataLabelFont;
                fontSerializable.ForeColor = DataLabelFont.ForeColor;
                fontSerializable.BackColor = DataLabelFont.BackColor;

                string labelFontSerializable = string.Empty;

                using (MemoryStream ms = new MemoryStream())
                {
                    try
                    {
                        XmlSerializer ser = new XmlSerializer(typeof(FontSerializable));
                        ser.Serialize(ms, fontSerializable);
                        labelFontSerializable = MapState.UTF8ByteArrayToString(ms.ToArray());
                    }
                    catch (Exception ex)
                    {
                        Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (ms != null)
                        {
                            ms.Flush();
                            ms.Close();
                        }
                    }
                }

                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(labelFontSerializable, savedMapID,
								MapsThemeKeys.DataLabelsFont,
								string.Empty);
			}
		}

		/// <summary>
		/// RestoreSeletedDataLabel
		/// </summary>
		/// <param name="savedMapID"></param>
		public void RestoreSeletedDataLabel(int savedMapID)
		{
            // Replaces the selection with the rows SaveSeletedDataLabel wrote for savedMapID, sets
            // isDataLabelSet1 to 3 for the slots it finds, and copies those flags into the
            // visibility properties. A row whose XML cannot be read is skipped. A non-numeric name
            // or a repeated slot throws, ending the loop in the catch before the visibility flags
            // are updated. The reader is closed either way.
            IDataReader reader = null;
			try
			{
				if (SeletedDataLabel != null)
				{
					SeletedDataLabel.Clear();
				}
				else
				{
					SeletedDataLabel = new Dictionary<int, DemogVars>();
				}

				isDataLabelSet1 = false;
				isDataLabelSet2 = false;
				isDataLabelSet3 = false;
				reader = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.SeletedDataLabel);

                int key;
                string keyValue = string.Empty;
                DemogVars demogVars = null;
				while (reader.Read())
				{
					// The row's name column holds the slot number as text, and Convert.ToInt32
					// throws if it holds anything else.
					key = Convert.ToInt32(reader["Name"]);
					 keyValue = Convert.ToString(reader["Value"]);

                    if (!string.IsNullOrEmpty(keyValue))
                    {
                        // Removes the "&#x1" sequence before deserializing, as
                        // RestoreDataLabelsFont also does.
                        keyValue = keyValue.Replace("&#x1", "");
                        demogVars = null;

                        using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(keyValue)))
                        {
                            try
                            {
                                XmlSerializer ser = new XmlSerializer(typeof(DemogVars));
                                demogVars = (DemogVars)ser.Deserialize(ms);
                            }
                            catch (Exception ex)
                            {
                                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                            }
                            finally
                            {
                                if (ms != null)
                                {
                                    ms.Flush();
                                    ms.Close();
                                }
                            }
                        }
                        if (demogVars != null)
                        {
                            SeletedDataLabel.Add(key, demogVars);

                            switch (key)
                            {
                                case 1:
                                    isDataLabelSet1 = true;
                                    break;
                                case 2:
                                    isDataLabelSet2 = true;
                                    break;
                                case 3:
                                    isDataLabelSet3 = true;
                                    break;
                            }
                        }
                    }
				}

				// A slot with no saved row ends up hidden, because its flag was reset to false
				// above.
				IsFirstlabelVisible = isDataLabelSet1;
				IsSecondlabelVisible = isDataLabelSet2;
				IsThirdlabelVisible = isDataLabelSet3;
			}
			catch (Exception ex)
			{
				Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
			}
            finally
            {
                if (reader != null)
                {
                    reader.Close();
                    reader.Dispose();
                }
            }
		}

		/// <summary>
		/// RestoredDataLabelsDisplayValuesOnly
		/// </summary>
		/// <param name="savedMapID"></param>
		public void RestoredDataLabelsDisplayValuesOnly(int savedMapID)
		{
			// A missing setting leaves IsDisplayValueVisible unchanged. Boolean.Parse accepts
			// "True" or "False" in any letter case and throws on any other text.
			string isDisplayValueVisible = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DataLabelsIsDisplayValuesOnly, string.Empty);

			if (!string.IsNullOrEmpty(isDisplayValueVisible))
			{
				IsDisplayValueVisible = Boolean.Parse(isDisplayValueVisible);
			}
		}

		/// <summary>
		/// RestoreDataLabelsFont
		/// </summary>
		/// <param name="savedMapID"></param>
		public void RestoreDataLabelsFont(int savedMapID)
		{
            // Nothing changes when no font was saved or when it cannot be deserialized. Otherwise
            // the saved font and its separately stored colors replace DataLabelFont.
            FontSerializable fontSerializable = null;


			string labelFontSerializable = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DataLabelsFont, string.Empty);

            if (!string.IsNullOrEmpty(labelFontSerializable))
            {
                labelFontSerializable = labelFontSerializable.Replace("&#x1", "");

                using (MemoryStream ms = new MemoryStream(MapState.StringToUTF8ByteArray(labelFontSerializable)))
                {
                    try
                    {
                        XmlSerializer ser = new XmlSerializer(typeof(FontSerializable));
                        fontSerializable = (FontSerializable)ser.Deserialize(ms);
                    }
                    catch (Exception ex)
                    {
                        Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (ms != null)
                        {
                            ms.Flush();
                            ms.Close();
                        }
                    }
                }
            }


			// The restored colors are copied onto the font object itself after it is taken from
			// the wrapper.
			if (fontSerializable !=null)
			{
                DataLabelFont = fontSerializable.FontStyle;
                DataLabelFont.ForeColor = fontSerializable.ForeColor;
                DataLabelFont.BackColor = fontSerializable.BackColor;

				// When using TextBox DataLabelTextStyleDlg.FontStyle = value(DataLabelFont) and Font Dialog is canceled then Data labels disappers
				if (DataLabelTextStyleDlg != null)
				{
					DataLabelTextStyleDlg = null;
				}
			}
		}

		/// <summary>
		/// IsRestoredDataLabelsCustomDisplay
		/// </summary>
		/// <param name="savedMapID"></param>
		/// <returns></returns>
		public bool IsRestoredDataLabelsCustomDisplay(int savedMapID)
		{
			// Returns false when the setting is missing. A stored value other than "True" or
			// "False" makes Boolean.Parse throw to the caller.
			string customDisplay= SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DataLabelsIsCustomDisplay, string.Empty);
            return (!string.IsNullOrEmpty(customDisplay) && Boolean.Parse(customDisplay));
		}

        /// <summary>
        /// Converts a legacy label record. Its map variables become slots 1, 2 and 3 in order; any
        /// further ones get keys 4 and up but set no flag. A null record only clears the selection
        /// and the isDataLabelSet flags, and leaves the visibility properties as they were.
        /// </summary>
        public void RestoreSeletedDataLabel(LegacyCustLabel custLabels)
        {
            if (SeletedDataLabel != null)
            {
                SeletedDataLabel.Clear();
            }
            else
            {
                SeletedDataLabel = new Dictionary<int, DemogVars>();
            }

            isDataLabelSet1 = false;
            isDataLabelSet2 = false;
            isDataLabelSet3 = false;

            if (custLabels != null)
            {
                if (custLabels.MapVars != null)
                {
                    int key = 1;
                    DemogVars demogVars = null;
                    foreach (LegacyMapVar item in custLabels.MapVars)
                    {
                        demogVars = new DemogVars();
                        demogVars.VarName = item.VarName;
                        demogVars.AggregateExpr = item.VarValue;
                        demogVars.Tables = item.VarSource;
                        // A source of "lardata", in any letter case, marks the variable as
                        // current-file. VarType 0 maps to COUNT and any other value to AMOUNT.
                        demogVars.IsFromCurrentFile = string.Compare(item.VarSource, "lardata", true) == 0 ? "1" : "0";
                        demogVars.FieldName = item.VarType == 0 ? "COUNT" : "AMOUNT";
                        DataTable dtDemogVar = SQLDBManager.Instance.GetDemogVarInfo(demogVars.VarName, demogVars.Tables);
                        // ParentID comes from the first row that matches the name and table, and
                        // stays unset when there is no match.
                        if (dtDemogVar != null && dtDemogVar.Rows.Count > 0)
                        {
                            demogVars.ParentID = dtDemogVar.Rows[0]["ParentID"].ToString();
                        }
                        if (dtDemogVar != null)
                            dtDemogVar.Clear();
                        SeletedDataLabel.Add(key, demogVars);

                        switch (key)
                        {
                            case 1:
                                isDataLabelSet1 = true;
                                break;
                            case 2:
                                isDataLabelSet2 = true;
                                break;
                            case 3:
                                isDataLabelSet3 = true;
                                break;
                        }


                        key++;
                    }
                }

                IsDisplayValueVisible = custLabels.ValueOnly;
                // A slot is visible only when it was filled and the record's Visible flag is set.
                // A record with Visible false hides all slots even when variables are present.
                IsFirstlabelVisible = isDataLabelSet1 & custLabels.Visible;
                IsSecondlabelVisible = isDataLabelSet2 & custLabels.Visible;
                IsThirdlabelVisible = isDataLabelSet3 & custLabels.Visible;
            }
        }

        /// <summary>
        /// Takes DataLabelFont from the legacy text settings when they provide a text style with a
        /// font. Otherwise the current font and dialog reference are kept.
        /// </summary>
        public void RestoreDataLabelsFont(LegacyCustLabel custLabels)
        {
            if (custLabels != null && custLabels.StyleSettings != null && custLabels.StyleSettings.TextSettings != null)
            {
                MapInfo.Styles.TextStyle textStyle = custLabels.StyleSettings.TextSettings.GetTextStyle();

                if (textStyle != null && textStyle.Font != null)
                {
                    DataLabelFont = textStyle.Font;
                    DataLabelFont.ForeColor = textStyle.Font.ForeColor;
                    DataLabelFont.BackColor = textStyle.Font.BackColor;

                    // When using TextBox DataLabelTextStyleDlg.FontStyle = value(DataLabelFont) and Font Dialog is canceled then Data labels disappers
                    if (DataLabelTextStyleDlg != null)
                    {
                        DataLabelTextStyleDlg = null;
                    }
                }
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Standard dispose pattern: Dispose(bool) only sets the disposed flag. No popup, dialog or
        /// layer is released, and Instance keeps returning this object.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }
}
