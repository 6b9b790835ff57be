/*
 * Builds and wires the map configuration panel: the geographic breakdown radio buttons, the
 * assessment-area and custom-area pickers, and the popup trees that choose data layers for
 * shading, overlay, dot density, pie charts and data labels. The constructor runs
 * InitializeComponent and then LoadDefaultSettings, which subscribes every handler, so the
 * controls must exist before any wiring happens. Selections are stored in one
 * MapConfigurationManager, and the ThemeManager and CustomLabelHelper singletons are read and
 * reset alongside it. StartThreadsForAssessmentDataTree and StartThreadsForDataTree fill the area
 * trees for a census year. SetDefaultMapConfigSettings puts labels, radio buttons and stored
 * selections back to their defaults.
 */
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Runtime;

namespace LANVARIO.Map.View
{
    /// <summary>
    /// Centralized class for all user setting related operations for map configuration
    /// </summary>
    public partial class MapConfigSettingForm : BaseForm
    {
        #region Class Level Variables

        /// <summary>
        /// Set to true once StartThreadsForDataTree has started the custom-area worker. Later calls
        /// return early while it is true, unless the worker could not be waited out and the
        /// activity year has moved.
        /// </summary>
        public bool IsThreadRunning;
        /// <summary>
        /// Single manager that holds every selection made on this form; the ConfigurationManager
        /// property exposes this same instance, so outside callers see the state the handlers
        /// write.
        /// </summary>
        private MapConfigurationManager _mapConfigManager = new MapConfigurationManager();
        private DialogBox _reminderBox = new DialogBox();
        private ModifyRange_OverLaySettings _mapConfigSettingModifyRangeOverlayDialog;
        private PIEChartChangeSetting _pieChartSetting;
        private DotDensityChangeSetting _dotDensitySetting;
        private CreatePieChartWizard _pieChartWizard;
        /// <summary>
        /// Set to true by the Clear button handler after defaults have been restored.
        /// </summary>
        private bool _clearAll = false;
        private bool IsHide = true;
        private const string TEMPORARY_NAME_SUFFIX = "_child";
        private TreeNode _nodeToPaste;
        private bool _isNewFolder;
        private bool _isCutSelected;
        private string _OldNodeText;
        private string _nodeNameToHighlight;
        private int _nodeIdToOverwrite;
        private TriStateTreeNode _treeNodeThematicShading;
        private TriStateTreeNode _treeNodeThematicOverlay;
        private TriStateTreeNode _treeNodeDotDensity;
        private TriStateTreeNode _treeNodeSelectDataLabel1;
        private TriStateTreeNode _treeNodeSelectDataLabel2;
        private TriStateTreeNode _treeNodeSelectDataLabel3;
        private string _currentOpenMapDataWindow { get; set; }
        #region labels texts
        /// <summary>
        /// Starting label texts; the three data-label values are copied into the manager by
        /// LoadDefaultSettings, and the others match the texts SetDefaultMapConfigSettings writes
        /// back on Clear.
        /// </summary>
        string _lblCustomAreaText = "Current: ";
        string _lblSelectALayerAddDataLabel1Text = "Current: ";
        string _lblSelectALayerAddDataLabel2Text = "Current: ";
        string _lblSelectALayerAddDataLabel3Text = "Current: ";
        string _lblChangeDispSettingAddDataLabel1Text = "Current: ";
        string _lblSelectALayerPieChartText = "Current: No layer selected";
        string _lblChangeDispSettingPieChartText = "Current: default";
        /// <summary>
        /// Thematic shading starts out showing the default ranged-theme variable rather than "No
        /// layer selected", matching the default DemogVars set in SetDefaultMapConfigSettings.
        /// </summary>
        string _lblSelectALayerThematicShadingText = "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER;
        string _lblChangeDispSettingThematicShadingText = "Current: default";
        string _lblSelectALayerDotDensityText = "Current: No layer selected";
        string _lblChangeDispSettingDotDensityText = "Current: default";
        string _lblSelectALayerThematicOverlayText = "Current: No layer selected";
        string _lblChangeDispSettingThematicOverlayText = "Current: default";
        #endregion
        public AreaType SelectedDemographic { get; set; }
        public string SelectedGeoBreakDownArea { get; set; }

        public event OnApply ApplyClick;

        /// <summary>
        /// To access the map control
        /// </summary>
        private MapControl _mapControl { get; set; }


        public int CensusYear{ get; set; }

        private WorkspaceManager _workspaceManager;

        /// <summary>
        /// To access the Workspace Manager of the mapcontrol
        /// </summary>
        public WorkspaceManager WorkspaceManager
        {
            get { return _workspaceManager; }
            set { _workspaceManager = value; }
        }

        /// <summary>
        /// To retrieve mapconfiguration manager
        /// </summary>
        public MapConfigurationManager ConfigurationManager
        {
            // Read-only: the manager is created once with the form and is never replaced, so any
            // reference a caller keeps stays valid.
            get { return _mapConfigManager; }
        }

        private Dictionary<SmallClear, bool> _smallClearButton = new Dictionary<SmallClear, bool>();

        #endregion

        #region Controls

        /// <summary>
        /// Controls used by the handlers below; LoadDefaultSettings subscribes to their events
        /// right after InitializeComponent, so they must exist by then.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private TabControl tabControlMapSettings;
        private TabPage tabPageMapSetting;
        private TabPage tabPageMapSaved;
        private SplitContainer splitContainerMapSettings;
        private Label lblProperty;
        private Panel panel1;
        private RadioButton radioBtnUserDefineAssessment;
        private RadioButton radioBtnCurrentFile;
        private RadioButton radioBtnState;
        private RadioButton radioBtnMSA;
        private RadioButton radioBtnCountry;
        private RadioButton radioBtnCensusTract;
        private Label labelGeneral;
        private LinkLabel linkLblChangeAssArea;
        private Label labelCurrent;
        private RadioButton radioBtnCustomArea;
        private RadioButton radioBtnCurrent;
        private RadioButton radioBtnMapArea;
        private LinkLabel linkLblSelectYourArea;
        private Label lblCustomArea;
        private LinkLabel linkLblSelectALayerThematicShading;
        private Label lblCustUrDis;
        private LinkLabel linkLblChgDispThematicShading;
        private Label lblChangeDispSettingThematicShading;
        private Label lblSelectALayerThematicShading;
        private Label lblChangeDispSettingThematicOverlay;
        private Label lblSelectALayerThematicOverlay;
        private LinkLabel linkLblChgDispThematicOverlay;
        private LinkLabel linkLblSelectALayerThematicOverlay;
        private Label lblChangeDispSettingPieChart;
        private Label lblSelectALayerPieChart;
        private LinkLabel linkLblChgDispPieChart;
        private LinkLabel linkLblSelectALayerPieChart;
        private Label lblChangeDispSettingDotDensity;
        private Label lblSelectALayerDotDensity;
        private LinkLabel linkLblChgDispDotDensity;
        private LinkLabel linkLblSelectALayerDotDensity;
        private Label lblChangeDispSettingAddDataLabel3;
        private Label lblSelectALayerAddDataLabel3;
        private LinkLabel linkLblChgDispAddLayerLabel3;
        private LinkLabel linkLblSelectALayerAddDataLabel3;
        private Label lblChangeDispSettingAddDataLabel2;
        private Label lblSelectALayerAddDataLabel2;
        private LinkLabel linkLblChgDispAddLayerLabel2;
        private LinkLabel linkLblSelectALayerAddDataLabel2;
        private Label lblChangeDispSettingAddDataLabel1;
        private Label lblSelectALayerAddDataLabel1;
        private LinkLabel linkLblChgDispAddLayerLabel1;
        private LinkLabel linkLblSelectALayerAddDataLabel1;
        private GroupBox grpBoxMapView;
        private GroupBox grpBoxDataFileDisplay;
        private GroupBox grpBoxGeoBreakDown;
        private GroupBox grpBoxChooseData;
        private GroupBox grpBoxThematicOverlay;
        private GroupBox grpBoxDotDensity;
        private GroupBox grpBoxAddDataLabels;
        private GroupBox grpBoxPieChart;
        private System.Windows.Forms.ToolTip toolTipMapConfigSetting;
        private TreeViewPopup assessmentAreaTreeControl;
        private TreeViewPopup customAreaTreeControl;
        private TreeViewPopup selectDataLayerRangeThemeTreeControl;
        private TreeViewPopup selectDataLayerOverlayTreeControl;
        private TreeViewPopup TreeControlDotDensity;
        private Label label1;
        private TreeView treeViewSavedMaps;
        private ContextMenuStrip contextMenuStripSavedMaps;
        private ToolStripMenuItem toolStripMenuItemDeleteSavedMap;
        private ImageList imageList1;
        private ContextMenuStrip MenuStripCurrentFile;
        private ToolStripMenuItem modifyToolStripMenuItem;
        private ToolStripMenuItem deleteToolStripMenuItem;
        private TableLayoutPanel tableLayoutPanel1;
        private CheckBox chkUseAsTemplate;
        private ToolStripMenuItem toolStripMenuItemCut;
        private ToolStripSeparator separatorToolStripMenuItem1;
        private ToolStripMenuItem toolStripMenuItemRename;
        private ToolStripMenuItem toolStripMenuItemNew;
        private ToolStripMenuItem toolStripMenuItemNewFolder;
        private ToolStripMenuItem toolStripMenuItemPaste;

        #endregion

        #region Constructors 

        public MapConfigSettingForm()
        {
            try
            {
                // Must run before LoadDefaultSettings, which reads and subscribes to the controls
                // this call creates.
                InitializeComponent();
                LoadDefaultSettings();
                Resize += (sender, e) =>
                {
                    this.Height = this.Height;
                    this.Width = this.Width;
                    // Keeps the tab control as tall as the form after each resize.
                    tabControlMapSettings.Height = this.Height;

                };
                // Every popup picker starts hidden and is shown only when the user asks for it.
                assessmentAreaTreeControl.Hide();
                customAreaTreeControl.Hide();
                selectDataLayerRangeThemeTreeControl.Hide();
                selectDataLayerOverlayTreeControl.Hide();
                _pieChartWizard = new CreatePieChartWizard();
                TreeControlDotDensity.Hide();
                // Registers this form on the ThemeManager singleton so other map code can reach
                // it.
                ThemeManager.Instance.MapConfigSetting = this;
            }
            catch
            { 
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Rebuilds the assessment-area popup tree for a census year on the calling thread. It
        /// lists the user-defined areas, filters them by year, sorts them and passes the finished
        /// tree to the manager.
        /// </summary>
        public void StartThreadsForAssessmentDataTree(int censusYear, bool isClean)
        {
            _mapConfigManager.CensusYear = censusYear;
            // The tree is emptied first, so calling this again for another year does not add nodes
            // twice.
            assessmentAreaTreeControl.Tree.Nodes.Clear();
            labelCurrent.Text = "Current:";
            labelCurrent.Update();
            
            // When isClean is true, the manager's current assessment selection is also dropped
            // before the tree is rebuilt.
            if (isClean)
            {
                _mapConfigManager.ClearAssessmentArea();
            }
            List<TriStateTreeNode> userDefinedAssessmentAreasList = _mapConfigManager.GetUserDefinedAssessmentAreasRootTree(string.Empty);
            assessmentAreaTreeControl.Title = "Area";
            
            // A node whose tag is UserDefinedSettings with ItemType "2" is kept for any year. Any
            // other node is kept only when its CensusYear converts to the requested year; for
            // example, "2010" passes only when censusYear is 2010.
            Array.ForEach(userDefinedAssessmentAreasList.ToArray(), assessmentAreaTreeNode =>
            {
                UserDefinedSettings assignedValue = (assessmentAreaTreeNode.Tag as UserDefinedSettings);
                if (assessmentAreaTreeNode.Tag is UserDefinedSettings && ((assessmentAreaTreeNode.Tag as UserDefinedSettings).ItemType == "2"))
                {
                    assessmentAreaTreeControl.Tree.Nodes.Add(assessmentAreaTreeNode);
                }
                else if (Convert.ToInt32(assignedValue.CensusYear) == censusYear)
                {
                    assessmentAreaTreeControl.Tree.Nodes.Add(assessmentAreaTreeNode);
                }
            });

            // Sorting happens after every node is added. The sorted tree is then handed to the
            // manager, so AddAllAssessmentAreas walks nodes in display order.
            assessmentAreaTreeControl.Tree.Sort();
            _mapConfigManager.AssessmentTreeview = assessmentAreaTreeControl.Tree;
            _mapConfigManager.AddAllAssessmentAreas(_mapConfigManager.AssessmentTreeview.Nodes);
        }

        /// <summary>
        /// Loads the state-level custom areas into the manager's tree lists and then starts the
        /// manager's custom-area worker.
        /// </summary>
        public void StartThreadsForDataTree(int censusYear)
        {
            // A worker has already been started. It is restarted only when
            // WaitForCustomAreaThreadExit returns false and the map's last activity year differs
            // from its default year. In that case the stored lists and custom selection are wiped
            // so they can be rebuilt; otherwise the call does nothing.
            if (IsThreadRunning)
            {
                if (!_mapConfigManager.WaitForCustomAreaThreadExit() && ThemeManager.Instance.MapControl.LastActivityYear != ThemeManager.Instance.MapControl.DefaultActivityYear)
                {
                    IsThreadRunning = false;
                    _mapConfigManager.IsInitialized = false;
                    _mapConfigManager.CustomAreaMSATreeView.Clear();
                    _mapConfigManager.CustomAreaTreeView.Clear();
                    _mapConfigManager.CustomAreaStateTreeView.Clear();
                    _mapConfigManager.IsActivityYearChange = true;
                    CleanCustomArea();
                }
                else return;
            }
            List<TriStateTreeNode> stateCustomArea = _mapConfigManager.GetCustomAreasList(AreaType.State, string.Empty, string.Empty);
            customAreaTreeControl.Title = "Area";
            // Each list receives its own Clone of the node, because a WinForms TreeNode can belong
            // to only one tree and the lists are shown in different trees.
            Array.ForEach(stateCustomArea.ToArray(), node =>
            {
                _mapConfigManager.CustomAreaStateTreeView.Add(node.Clone() as TriStateTreeNode);

                TriStateTreeNode cloneNode = node.Clone() as TriStateTreeNode;
                // Only states whose CustomArea.HasChild is not "0" go into the MSA list, the tract
                // list and the helper's list; every state goes into the state list.
                if (cloneNode != null && cloneNode.Tag != null && (cloneNode.Tag as CustomArea).HasChild != "0")
                {
                    _mapConfigManager.CustomAreaMSATreeView.Add(node.Clone() as TriStateTreeNode);
                    _mapConfigManager.CustomAreaTreeView.Add(node.Clone() as TriStateTreeNode);
                    // The helper's list is created on first use and then only appended to, so it
                    // keeps growing across calls unless it is cleared elsewhere.
                    if (CustomLabelHelper.Instance.CustomAreaTreeViewForBMW == null)
                    {
                        CustomLabelHelper.Instance.CustomAreaTreeViewForBMW = new List<TriStateTreeNode>();
                    }
                    CustomLabelHelper.Instance.CustomAreaTreeViewForBMW.Add(node.Clone() as TriStateTreeNode);
                }
            });

            // The worker starts only after the root lists are filled, and the flag is set
            // afterwards so the next call takes the guard path.
            _mapConfigManager.CustomAreaWorkerThreadStart();
            IsThreadRunning = true;
        }

        #endregion
        #region Private method

         /// <summary>
         /// Called once from the constructor. It passes the initial label texts to the manager,
         /// subscribes the Close, Clear and Apply handlers and every picker and tree event, and
         /// shows the default custom-area text.
         /// </summary>
         void LoadDefaultSettings()
        {
            // Logs the declaring type and signature of this method through the Enterprise Library
            // Logger.
            Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
            _mapConfigManager.LblSelectALayerLabel1TextForCustomLabel = this._lblSelectALayerAddDataLabel1Text;
            _mapConfigManager.LblSelectALayerLabel2TextForCustomLabel = this._lblSelectALayerAddDataLabel2Text;
            _mapConfigManager.LblSelectALayerLabel3TextForCustomLabel = this._lblSelectALayerAddDataLabel3Text;
            // Sends the tab control to the back of the z-order, so other controls on the form draw
            // over it.
            tabControlMapSettings.SendToBack();
            #region Clear Event for Generic UI
            SetCustomAreaValue();
            // Close only hides the form, so its selections and trees survive until it is shown
            // again.
            CloseClicked += (sender, e) =>
            {
                Hide();
                ThemeManager.Instance.MapControl.RefreshAltasGrid();
                // When a premium grid atlas session is active and its grid is visible, the redraw
                // is queued with BeginInvoke on the map control, so it runs on that control's
                // thread after the current handler returns.
                if (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession && ThemeManager.Instance.MapControl.GridAtlas.Visible )
                {
                    
                    ThemeManager.Instance.MapControl.BeginInvoke(new MethodInvoker(delegate
                    {
                        ThemeManager.Instance.MapControl.ReDrawGrid();
                    }));
                }
                
            };
            // Clear restores form defaults, checks the "current" map view radio button and clears
            // tree check states. It then resets every theme preference on ThemeManager to Default,
            // sets the overlay and range settings back to 4 ranges where they exist, and drops the
            // stored pie chart and dot density settings before refreshing the tooltips.
            ClearClicked += (sender, e) =>
            {
                SetDefaultMapConfigSettings();
                radioBtnCurrent.Checked = true;
                CleanAllTreeStates();
                if (ThemeManager.Instance != null)
                {
                    _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Overlay);
                    // The range count is reset only when a default settings object already exists;
                    // a null setting is left null.
                    if (ThemeManager.Instance.DefaultOverlayThemeChangeSettings != null)
                        ThemeManager.Instance.DefaultOverlayThemeChangeSettings.NumRanges = 4;
                    ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.Default;
                    _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Range);
                    if (ThemeManager.Instance.DefaultRangeThemeChangeSettings != null)
                        ThemeManager.Instance.DefaultRangeThemeChangeSettings.NumRanges = 4;
                    ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.Default;
                    ThemeManager.Instance.DefaultPieChartChangeSettings = null;
                    _pieChartSetting = new PIEChartChangeSetting();
                    ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.Default;
                    ThemeManager.Instance.DefaultDotDensityChangeSetting = null;
                    _dotDensitySetting = new DotDensityChangeSetting();
                    ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.Default;
                }
                SetToolTip();
                _clearAll = true;
            };
            ApplyClicked += MapConfigSettingForm_ApplyClicked;
            // The radio buttons subscribe to Click rather than CheckedChanged, so setting Checked
            // from code, as SetDefaultMapConfigSettings does, does not run
            // RadioButton_CheckedChanged.
            radioBtnCurrentFile.Click += RadioButton_CheckedChanged;
            radioBtnUserDefineAssessment.Click += RadioButton_CheckedChanged;
            radioBtnCustomArea.Click += RadioButton_CheckedChanged;
            // Every link label shares LinkButton_Click, so that handler has to tell the clicked
            // link apart by its sender.
            linkLblChangeAssArea.Click += LinkButton_Click;
            linkLblSelectYourArea.Click += LinkButton_Click;
            linkLblSelectALayerThematicOverlay.Click += LinkButton_Click;
            linkLblSelectALayerDotDensity.Click += LinkButton_Click;
            linkLblSelectALayerPieChart.Click += LinkButton_Click;
            linkLblSelectALayerAddDataLabel1.Click += LinkButton_Click;
            linkLblSelectALayerAddDataLabel2.Click += LinkButton_Click;
            linkLblSelectALayerAddDataLabel3.Click += LinkButton_Click;
            linkLblChgDispThematicShading.Click += LinkButton_Click;
            linkLblChgDispThematicOverlay.Click += LinkButton_Click;
            linkLblChgDispPieChart.Click += LinkButton_Click;
            linkLblChgDispDotDensity.Click += LinkButton_Click;
            radioBtnCensusTract.Click += RadioButton_CheckedChanged;
            radioBtnCountry.Click += RadioButton_CheckedChanged;
            radioBtnMSA.Click += RadioButton_CheckedChanged;
            radioBtnState.Click += RadioButton_CheckedChanged;
            linkLblSelectALayerThematicShading.Click += LinkButton_Click;
            linkLblChgDispAddLayerLabel1.Click += LinkButton_Click;
            linkLblChgDispAddLayerLabel2.Click += LinkButton_Click;
            linkLblChgDispAddLayerLabel3.Click += LinkButton_Click;
            #endregion

            #region Controls Action
            // Apply on the assessment picker replaces the previous selection instead of adding to
            // it. It empties the last selection, collects the names of the checked nodes into
            // selectedList and updates the label and map view only when at least one area was
            // counted.
            assessmentAreaTreeControl.ApplyButtonClicked += (senderApply, applyEvent) =>
            {
                bool canClose = false;
                StringBuilder selectedList = new StringBuilder();
                _mapConfigManager.LastSelectedAssessmentArea.Clear();
                _mapConfigManager.CurrentAssessmentAreas = string.Empty;
                _mapConfigManager.SelectedAssessmentAreaNames(applyEvent.Tree, applyEvent.SelectedNodes, selectedList);
                if (_mapConfigManager.CountSelectedAssesmentAreas > 0)
                {
                    // Removes the last two characters of the collected names, but only when the
                    // text is longer than two characters; for example, a 12-character list becomes
                    // 10.
                    if (selectedList.Length > 2)
                        selectedList = selectedList.Remove(selectedList.Length - 2, 2);
                    _mapConfigManager.CurrentAssessmentAreas = selectedList.ToString();
                    SetAssessmentAreaValue();
                    SetMapView(false);
                    canClose = true;
                }
                else
                {
                    MessageBox.Show("Please select an User Defined Assessment area and click apply", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    canClose = false;
                }
                // The tooltip is updated whenever names were collected, even if the count check
                // above failed and the picker stays open.
                if (!string.IsNullOrEmpty(selectedList.ToString()))
                {
                    toolTipMapConfigSetting.SetToolTip(labelCurrent, SplitToolTipForAssessment(selectedList.ToString()));

                }
                // The picker closes only after a successful apply; after a warning it stays open
                // so the user can pick again.
                if (canClose)
                {
                    assessmentAreaTreeControl.Hide();
                }
            };
            // Clear on the assessment picker empties the manager's selection and shows "Current:
            // None" in the label's tooltip.
            assessmentAreaTreeControl.ClearButtonClicked += (senderClear, clearEvent) =>
            {
                toolTipMapConfigSetting.SetToolTip(labelCurrent, "Current: None");
                _mapConfigManager.ClearAssessmentArea();
                SetAssessmentAreaValue();
            };
            // Apply on the custom-area picker also replaces the earlier selection. When anything
            // is selected, the stored text is the fixed word "Custom" rather than the chosen
            // names.
            customAreaTreeControl.ApplyButtonClicked += (senderApply, applyEvent) =>
            {
                bool canClose = false;
                _mapConfigManager.ClearCustomArea();
                _mapConfigManager.SelectedCustomAreaNames(applyEvent.Tree, applyEvent.SelectedNodes);
                if (_mapConfigManager.CountSelectedCustomAreas > 0)
                {
                    _mapConfigManager.CurrentCustomAreas = "Custom";
                    SetCustomAreaValue();
                    toolTipMapConfigSetting.SetToolTip(lblCustomArea, "Custom");
                    SetMapView(false);
                    canClose = true;
                }
                else
                {
                    MessageBox.Show("Please select a Custom Area and click apply", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    canClose = false;
                }
                if (canClose)
                {
                    customAreaTreeControl.Hide();
                }
            };
            // Clear on the custom-area picker empties the manager's custom selection and refreshes
            // the label through SetCustomAreaValue.
            customAreaTreeControl.ClearButtonClicked += (senderClear, clearEvent) =>
            {
                toolTipMapConfigSetting.SetToolTip(lblCustomArea, "Current: None");
                _mapConfigManager.ClearCustomArea();
                SetCustomAreaValue();
            };
            // The data-layer pickers share one Apply handler and one Clear handler, including the
            // three data-label pickers and the current-file picker owned by CustomLabelHelper. The
            // shared handlers have to use the sender to tell which picker raised the event.
            selectDataLayerRangeThemeTreeControl.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            selectDataLayerOverlayTreeControl.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            CustomLabelHelper.Instance.currentFileMapData.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            TreeControlDotDensity.ApplyButtonClicked += TreeControl_ApplyButtonClicked;
            selectDataLayerRangeThemeTreeControl.ClearButtonClicked += TreeControl_ClearButtonClicked;
            selectDataLayerOverlayTreeControl.ClearButtonClicked += TreeControl_ClearButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.ClearButtonClicked += TreeControl_ClearButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.ClearButtonClicked += TreeControl_ClearButtonClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.ClearButtonClicked += TreeControl_ClearButtonClicked;
            CustomLabelHelper.Instance.currentFileMapData.ClearButtonClicked += TreeControl_ClearButtonClicked;
            TreeControlDotDensity.ClearButtonClicked += TreeControl_ClearButtonClicked;
            // NodeClicked comes from the popup itself, while NodeMouseClick below comes from its
            // inner TreeView; the current-file picker subscribes to neither.
            selectDataLayerRangeThemeTreeControl.NodeClicked += TreeControl_NodeClicked;
            selectDataLayerOverlayTreeControl.NodeClicked += TreeControl_NodeClicked;
            TreeControlDotDensity.NodeClicked += TreeControl_NodeClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.NodeClicked += TreeControl_NodeClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.NodeClicked += TreeControl_NodeClicked;
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.NodeClicked += TreeControl_NodeClicked;
            selectDataLayerRangeThemeTreeControl.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            selectDataLayerOverlayTreeControl.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            TreeControlDotDensity.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            CustomLabelHelper.Instance.TreeControlSelectDataLabel1.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            CustomLabelHelper.Instance.TreeControlSelectDataLabel2.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            CustomLabelHelper.Instance.TreeControlSelectDataLabel3.Tree.NodeMouseClick += new TreeNodeMouseClickEventHandler(this.Tree_NodeMouseClick);
            // Only the shading, overlay and dot density pickers report node check changes.
            selectDataLayerRangeThemeTreeControl.NodeChecked += TreeControl_NodeChecked;
            selectDataLayerOverlayTreeControl.NodeChecked += TreeControl_NodeChecked;
            TreeControlDotDensity.NodeChecked += TreeControl_NodeChecked;
            #endregion
        }

        /// <summary>
        /// Clears the apply setting to default values
        /// </summary>
        public void SetDefaultMapConfigSettings()
        {
           // The shared CurrentDemogVars is replaced with a fresh DemogVars carrying only the
           // default variable name.
           CurrentDemogVars.DemogVars=new DemogVars(){  VarName = ConstantHelper.DEFAULTRANGEDTHEMEFILTER }   ;
           // The manager gets its own new DemogVars with the default name, aggregate expression
           // and tables, separate from the shared one above.
           _mapConfigManager.LastSelectedThematicShading = new DemogVars();
            _mapConfigManager.LastSelectedThematicShading.VarName = ConstantHelper.DEFAULTRANGEDTHEMEFILTER;
            _mapConfigManager.LastSelectedThematicShading.AggregateExpr = ConstantHelper.DEFAULTRANGEAGGEXPR;
            _mapConfigManager.LastSelectedThematicShading.Tables = ConstantHelper.DEFAULRANGETABLE;
            toolTipMapConfigSetting.SetToolTip(lblSelectALayerThematicShading, _mapConfigManager.LastSelectedThematicShading.VarName);
            lblCustomArea.Text = "Current: None";
            _mapConfigManager.LastSelectedCustomArea.Clear();
            // Census tract and user-defined assessment become the checked radio buttons. Since the
            // radio handlers listen to Click, StateOfForm is set by hand on the next lines to
            // match.
            radioBtnCensusTract.Checked = true;
            radioBtnUserDefineAssessment.Checked = true;
            CustomLabelHelper.Instance.StateOfForm.Type = AreaType.Tract;
            CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = "radioBtnUserDefineAssessment";
            CustomLabelHelper.Instance.StateOfForm.MapView = true;
            radioBtnMapArea.Checked = true;
            // These texts match the field defaults declared at the top of the class, so the labels
            // look as they did when the form was first built.
            lblSelectALayerAddDataLabel1.Text = "Current: No layer selected";
            lblSelectALayerAddDataLabel2.Text = "Current: No layer selected";
            lblSelectALayerAddDataLabel3.Text = "Current: No layer selected";
            lblChangeDispSettingAddDataLabel1.Text = "Current: default";
            lblSelectALayerPieChart.Text = "Current: No layer selected";
            lblChangeDispSettingPieChart.Text = "Current: default";
            lblSelectALayerThematicShading.Text = "Current: " + ConstantHelper.DEFAULTRANGEDTHEMEFILTER;
            lblChangeDispSettingThematicShading.Text = "Current: default";
            lblSelectALayerDotDensity.Text = "Current: No layer selected";
            lblChangeDispSettingDotDensity.Text = "Current: default";
            lblSelectALayerThematicOverlay.Text = "Current: No layer selected";
            lblChangeDispSettingThematicOverlay.Text = "Current: default";
        }

        #endregion
    }
}
