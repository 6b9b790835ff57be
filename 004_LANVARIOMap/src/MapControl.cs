/*
 * Builds a map user control around a MapInfo map, wiring helper managers, overlay panels, custom
 * map tools and legend dialogs together in its constructor. The constructor first creates the
 * designer controls and then hands this control to each manager and to the CustomLabelHelper and
 * ThemeManager singletons, which share it as their map. Event handlers then tie these pieces
 * together. Map resizes re-lay the overlay panels, and settings or layer-tree apply clicks update
 * the map and reload the legend. Tool activation and use events drive ruler, circle, selection and
 * zoom behaviour, and legend double-clicks open the matching theme dialogs. Any exception during
 * setup is logged and swallowed, so the control still gets built with whatever was wired before
 * the failure.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System.Diagnostics;
using LANVARIO.Map.Controls;
using MapInfo.Data;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Styles;
using MapInfo.Tools;
using MapInfo.Windows.Controls;
using MapInfo.Windows.Dialogs;
using LANVARIO.Map.Entities;
using LANVARIO.Map.View;
using LANVARIO.Map.Manager;
using System.Xml.Serialization;
using System.IO;

namespace LANVARIO.Map
{
    /// <summary>
    /// Core map control
    /// </summary>
    public partial class MapControl : System.Windows.Forms.UserControl
    {
        #region private fields
        /// <summary>
        /// This variable gets the active tool name used for splitter usage. (eg: Select,AddNode,ChangeView...)
        /// </summary>
        private string _ActiveTool = string.Empty;
        /// <summary>
        /// The map_ legend controls below are created here rather than by the designer; the
        /// constructor gives each its own double-click handler, mirroring the handlers on the
        /// designer legend controls of the same theme kind.
        /// </summary>
        private LANVARIOLegendControl map_LANVARIOLegend = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendRangeTheme = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendPieTheme = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendDotDenstiyTheme = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendOverlayTheme = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendBranchMapTheme = new LANVARIOLegendControl();
        private LANVARIOLegendControl map_LANVARIOLegendBranchGraduatedMapTheme = new LANVARIOLegendControl();
        frmHideMainForm frmChildForm = new frmHideMainForm();
        /// <summary>
        /// PMMSplitContainer will display only one time even if ZoomlayerChanged
        /// </summary>
        public bool isFirstTimeSetLayoutForLegend = true;
        /// <summary>
        /// Label and branch-file bookkeeping collections start empty and are only declared in this
        /// part of the class.
        /// </summary>
        List<LabelModifier> labelModifier = new List<LabelModifier>();
        List<LabelSource> SelectedlabelSource = new List<LabelSource>();
        Dictionary<string, LayerVisiblePrefrence> SelectedBranchFile = new Dictionary<string, LayerVisiblePrefrence>();
        List<MapInfo.Data.Key> labelkeys = new List<MapInfo.Data.Key>();
        List<MapInfo.Data.Key> Datalabelkeys = new List<MapInfo.Data.Key>();
        private int savedAssessmentFileExt = 6;
        private bool isViewEntireMapAreaChange = true;

        /// <summary>
        /// PMMSplitContainer will remove only if it's initialized
        /// </summary>
        public bool isPMMSplitContainerRemove = true;


        /// <summary>
        /// PMMSplitContainer will initialized only first time
        /// </summary>
        public bool isPMMSplitContainerInitialized = true;

        /// <summary>
        /// Toolbar manager
        /// </summary>
        LANVARIO.Map.Manager.ToolBarManager toolBarManager = new LANVARIO.Map.Manager.ToolBarManager();

        /// <summary>
        /// The grid cell sizes start at 5 in each direction, the unit given by the trailing
        /// comments.
        /// </summary>
        private int _HorizontalGridSize = 5;//five  miles
        private int _VerticalGridSize = 5;// five miles
        public bool IsShowGridOptionChecked = true;
        public string DefaultSavedActiveMapTool = string.Empty;
        private string _mapDataPath = string.Empty;
        private string _mapAppPath = string.Empty;
        private string _craMapDataPath = string.Empty;
        /// <summary>
        /// Both year fields start at -1 and are internal, so other classes in the assembly can read
        /// and set them.
        /// </summary>
        internal int LastCensusYear = -1;
        internal int LastActivityYear = -1;
        #endregion

        #region conctructor

        /// <summary>
        /// Constructor
        /// </summary>
        public MapControl()
        {
            // All wiring sits in one try block, so a failure at any step skips every later
            // subscription and tool registration but leaves the earlier ones active.
            try
            {
                // This must run first: the map, layer tree, settings form, legends and tool strips
                // used below are all created here, and touching them earlier would throw.
                this.InitializeComponent();

                // We need to turn on translucency so the labeling knows underlying styles in order to place labels better
                this.Map.Map.DrawingAttributes.EnableTranslucency = true;

                // The singleton label helper is pointed at this control before any manager is
                // built, so managers created next can reach the map through it.
                CustomLabelHelper.Instance.MapControl = this;

                // Each manager receives this control in its constructor and keeps it, so all of
                // them work on the same map instance.
                _tabFileManager = new TabFileManager(this);
                _shapeManager = new LANVARIO.Map.Manager.ShapeManager(this);
                _plotAnAddress = new PlotAnAddress(this);
                _customViewManager = new Manager.CustomViewManager(this, StatusDisplayType.Zoom);
                _layerControlManager = new LANVARIO.Map.Manager.LayerControlManager(this);
                _legendManager = new LANVARIO.Map.Manager.LegendManager(this);
                _workspaceManager = new WorkspaceManager(this);
                _mapConfigFileManager = new MapConfigFileManager(this);
                _layerPreferences = new LayerPreferences(this);
                mapConfigManager = new MapConfigurationManager();

                // The right-click layer controls also get this control, like the managers above.
                RtClkLayerControl = new LayerControls(this);

                // ThemeManager is a singleton, so setting its MapControl here makes it operate on
                // the most recently constructed MapControl.
                ThemeManager.Instance.MapControl = this;

                // These are the initial form state values; the settings Apply handler later
                // compares DataFileDisplay against this same radio button name to decide which
                // branch to take.
                CustomLabelHelper.Instance.StateOfForm.Type = AreaType.Tract;
                CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = "radioBtnUserDefineAssessment";
                // The settings form, layer tree and progress bar start hidden and are shown on
                // demand; the layer tree starts at y 25, but the resize handler below moves it to
                // y 0.
                mapConfigSettingForm1.Hide();
                mapConfigSettingForm1.WorkspaceManager = _workspaceManager;
                layerTreeControl.Hide();
                layerTreeControl.Location = new System.Drawing.Point(lnkLayerControl.Location.X, 25);
                mapConfigSettingForm1.Height = this.Map.Height;
                layerTreeControl.Height = this.Map.Height;
                progressBar.Hide();

                // Runs on every map resize, so the overlay panels, tool strips and grid atlas
                // rulers always match the current map size.
                this.Map.Resize += delegate(object sender, EventArgs resizeEvent)
                {
                    // The layer tree is aligned under its link horizontally, and its inner tree is
                    // kept 50 pixels shorter than the map.
                    layerTreeControl.Location = new System.Drawing.Point(lnkLayerControl.Location.X, 0);
                    layerTreeControl.Height = this.Map.Height;
                    layerTreeControl.Tree.Height = this.Map.Height - 50;
                    mapConfigSettingForm1.Height = this.Map.Height;
                    tableLayoutPanel2.Width = map.Width;
                    if (MapToolControl != null)
                    {
                        // Controls.Find with true searches nested children, so the tool strips are
                        // found wherever they sit inside MapToolControl.
                        Control[] MapToolStrip = MapToolControl.Controls.Find("mapToolStrip", true);
                        Control[] PMMMapToolStrip = MapToolControl.Controls.Find("PMMmapToolStrip", true);
                        if (MapToolStrip.Length > 0)
                        {
                            // The main tool strip takes the width left after the PMM strip, which
                            // is then pinned to the right edge; with an 800 pixel tool control and
                            // a 200 pixel PMM strip, the main strip becomes 600 wide and the PMM
                            // strip sits at x 600.
                            MapToolStrip[0].Width = MapToolControl.Width - PMMMapToolStrip[0].Width;
                            MapToolStrip[0].Height = MapToolControl.Height;
                        }

                        if (PMMMapToolStrip.Length > 0)
                        {
                            PMMMapToolStrip[0].Location = new System.Drawing.Point(MapToolControl.Width - PMMMapToolStrip[0].Width, PMMMapToolStrip[0].Location.Y);
                            PMMMapToolStrip[0].Height = MapToolControl.Height;
                        }
                    }
                    // The second atlas grid control follows the map height and the first follows
                    // its width, and grid1 takes both, so it covers the map area.
                    this.gridAltasControl2.Height = this.Map.Height;
                    this.gridAltasControl1.Width = this.Map.Width;
                    this.grid1.Height = this.gridAltasControl2.Height;
                    this.grid1.Width = this.gridAltasControl1.Width;

                };
                #region Apply Map config setting

                // Handles the settings form Apply: redraws the grid atlas, applies grid
                // visibility, applies the settings to the map, restores the active tool and then
                // adjusts the PMM panels.
                mapConfigSettingForm1.ApplyClick += delegate(object sender, ApplyMapSettingsEventArgs applyMapSettings)
                {
                    //----Handling all scenarios
                    //----Re-arrange atlas grid according to map size state(whether atlas is already displaying or not)
                    //----Apply grid, if required
                    //----Apply requisted map tool
                    //----Apply Standard theme for the default case
                    DisplayGridAtlas(this.IsPremiumGridAtlasMapSession);

                    // Called after DisplayGridAtlas so grid visibility is applied to the atlas
                    // layout just chosen.
                    ShowHideGrid();

                    // The standard theme is used only when the last thematic shading is the
                    // active-filter entry of the current file and has no aggregate expression; any
                    // other combination passes false.
                    bool IsStdTheme = false;

                    if ((mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.VarName == "Current File: Active Filter")
                                              && (mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.AggregateExpr.Equals(string.Empty)))
                    {
                        IsStdTheme = true;
                    }
                    // The tab file manager applies the chosen settings, with IsStdTheme selecting
                    // the standard theme path.
                    _tabFileManager.ApplyMapSettingsOnMap(applyMapSettings, IsStdTheme);
                    // Reactivates the saved default tool, since applying settings may have changed
                    // the active one.
                    LoadDefaultActiveMapTool();
                    #region Handle, If 'Data File Item:' is selected
                    //----Added this check to find out if PMMSplitContanire is open
                    if (showSpliContainer)
                    {
                        // Any DataFileDisplay other than the user-defined assessment radio button
                        // means a census item was picked, so the assessment area panel is taken
                        // down unless a branch location or time scale session is open.
                        if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay != "radioBtnUserDefineAssessment")
                        {
                            // NOTE: If 'Data File Item:' was previously selected and the user selects a Census data item then we need to remove the Assessment Area map...
                            if (!this.IsPremiumBranchLocationMapSession && !this.IsPremiumTimeScaleMapSession)
                            {
                                //----Saving Grid opened session
                                bool isPreviousSessionHaveAtlasGrid = false;
                                //----Check if last active session was 'Atlas Grid Map'
                                if (this.IsPremiumGridAtlasMapSession)
                                {
                                    // The atlas grid flag is read before the module is removed so
                                    // the grid can be restored afterwards.
                                    isPreviousSessionHaveAtlasGrid = true;
                                }

                                // Removing the module and then re-enabling the PMM controls leaves
                                // the panel area in its default state.
                                this.RemovePreminumMappingModule();
                                this.EnableAllPMMControls();

                                //----Since PMM is being removed 'DisplayGridAtlas()' couldn't add it back again. Adding it manually(if required)
                                if (isPreviousSessionHaveAtlasGrid)
                                {
                                    this.DisplayGridAtlas(true);
                                }
                            }

                            // The outline is cleared in both branches, so an outline from the
                            // previous selection never stays on the map.
                            this.ClearOutline(); //5133

                        }
                        else
                        {
                            // Clears the outline first, then redraws it only when the assessment
                            // area map is the last control in the panel and the outline has not
                            // been cleared by the user.
                            this.ClearOutline();
                            //5133
                            if (this.tableLayoutPanel2.Controls[this.tableLayoutPanel2.Controls.Count - 1] is LANVARIO.Map.Controls.PMMAssessmentAreaMap && !this.isOutlineLayerCleared)
                            {
                                this.Outline(true);
                            }

                            // The tract check box only applies to the Census Tract breakdown; for
                            // any other area it is forced off and locked.
                            if (mapConfigSettingForm1.SelectedGeoBreakDownArea != "Census Tract")
                            {
                                this.pmmAssessmentAreaMap.CheckBoxTract.Checked = false;
                                this.pmmAssessmentAreaMap.CheckBoxTract.Enabled = false;
                            }
                            else
                            {
                                // For Census Tract the box is unlocked, and if it was checked it
                                // is flipped off and back on.
                                this.pmmAssessmentAreaMap.CheckBoxTract.Enabled = true;
                                if (this.pmmAssessmentAreaMap.CheckBoxTract.Checked)
                                {
                                    // Each Checked change raises CheckedChanged, so this double
                                    // flip ends checked but makes its handlers run twice against
                                    // the new settings.
                                    this.pmmAssessmentAreaMap.CheckBoxTract.Checked = !this.pmmAssessmentAreaMap.CheckBoxTract.Checked;
                                    this.pmmAssessmentAreaMap.CheckBoxTract.Checked = !this.pmmAssessmentAreaMap.CheckBoxTract.Checked;
                                }
                            }
                        
                            // With no current theme and no pending theme apply, there is nothing
                            // left for the PMM panel to show, so it is removed.
                            if (ThemeManager.Instance.GetTheme == null && ThemeManager.Instance.ApplyTheme == false)// 3756
                            {
                                this.RemovePreminumMappingModule();
                                this.EnableAllPMMControls();
                            }
                        
                        }
                    }
                    #endregion
                };
                #endregion
                
              
                #region Map settings dialog --> Apply button click event -->

                // A second settings event that only reloads the legend, kept apart from the full
                // ApplyClick handling above.
                mapConfigSettingForm1.ApplyClicked += delegate(object sender, EventArgs appEvent)
                {
                    RefreshLoadLegend();
                };
                #endregion

                #region Layer Tree -->Apply button click event 
                // Layer tree Apply: the tree and the rest of the control are disabled while layers
                // are shown or hidden and modified options applied, so the user cannot edit during
                // the update.
                layerTreeControl.ApplyButtonClicked += delegate(object senderApply, ApplyEventArgs appEvent)
                {
                    ShowProgressBar();
                    layerTreeControl.Enabled = false;
                    this.EnableDisableControls(false);
                    // Layer visibility comes from the tree passed in the event, and pending option
                    // edits are applied after that.
                    _layerControlManager.ShowHideAllLayers(appEvent.Tree);
                    _layerControlManager.ApplyModifiedLayerOptions();
                    // The progress values are fixed steps, not measured work.
                    SetProgressBarValue(30);
                    SetProgressBarValue(60);
                    RefreshLoadLegend();
                    SetProgressBarValue(100);
                    // The tree closes and the controls are re-enabled only after the legend has
                    // been reloaded.
                    layerTreeControl.Hide();
                    HideProgressBar();
                    layerTreeControl.Enabled = true;
                    this.EnableDisableControls(true);

                };
                #endregion

                // Check boxes let each tree node switch a layer on or off, which ShowHideAllLayers
                // reads on Apply.
                this.layerTreeControl.Tree.CheckBoxes = true;
                // Registers a Win32 WinEvent hook for object name-change events only; flags 0 mean
                // an out-of-context callback, and process and thread 0 mean events from every
                // process and thread go to procDelegate.
                IntPtr hhook = SetWinEventHook(EVENT_OBJECT_NAMECHANGE, EVENT_OBJECT_NAMECHANGE, IntPtr.Zero, procDelegate, 0, 0, 0);
                // The hook handle is released when the control is disposed, so the callback is not
                // left registered after the control goes away.
                this.Disposed += delegate(object sender, EventArgs e)
                {
                    UnhookWinEvent(hhook);
                };
                #region Layer Tree -->Link Clicked event

                // Tree link handler; appEventNode is set just before layerTreeControl_LinkClick
                // runs and cleared right after, so that method reads the clicked node from this
                // field.
                layerTreeControl.LinkClicked += delegate(object senderApply, TreeViewEventArgs appEvent)
                {
                    appEventNode = appEvent.Node as TriStateTreeNode;
                    // Clicking the Existing Files or Add Branches node resets isClicked to 0,
                    // which allows the link action below to run.
                    if (appEventNode.Text == "Existing Files" || appEventNode.Text == "Add Branches")
                    {
                        isClicked = 0;
                    }
                    // When isClicked is 0, only one of the two calls runs: this one when the node
                    // matches the last mouse node, otherwise the next one, because each sets
                    // isClicked to 1 before calling.
                    if (isClicked == 0 && appMouseEventNode != null && appEvent != null  && appMouseEventNode.Text.Equals(appEvent.Node.Text))
                    {
                        isClicked = 1;
                        appEventNode = appEvent.Node as TriStateTreeNode;
                        layerTreeControl_LinkClick(senderApply, null);
                        appEventNode = null;
                    }
                    if (isClicked == 0 && appEvent != null )
                    {
                        isClicked = 1;
                        appEventNode = appEvent.Node as TriStateTreeNode;
                        layerTreeControl_LinkClick(senderApply, null);
                        appEventNode = null;
                    }

                };
                // The tree's own click delegate goes to the same handler without the isClicked
                // guard.
                layerTreeControl.LinkClick += new View.ClickDelegate(layerTreeControl_LinkClick);
                #endregion

                #region Map Event -->ViewChangedEvent
      
                // Reloads the legend on every map view change, so legend entries follow zoom and
                // pan.
                this.map.Map.ViewChangedEvent += delegate(object sender, ViewChangedEventArgs e)
                {                    
                    // Callers set MapViewChangedEventDisabled to skip legend reloads during view
                    // changes they make themselves.
                    if (this.MapViewChangedEventDisabled)
                    {
                        return;
                    }

                    // A disposed or disposing legend control cannot be refreshed, so view changes
                    // during teardown are ignored.
                    if (this.legendControl.IsDisposed || this.legendControl.Disposing)
                    {
                        return;
                    }

                    if (this.legendControl.InvokeRequired)
                    {
                        this.RefreshLoadLegend();
                    }
                    else
                    {
                        this.RefreshLoadLegend();
                    }
                };
                #endregion

                #region Create Arrow select and Ruler tools
                // Creating a new map tool set that includes all layers
                ISelectMapToolProperties arrowSelectProperties = new SelectMapToolProperties(MapInfo.Mapping.MapLayerFilterFactory.FilterForTools(map.Viewer, MapLayerFilterFactory.FilterNoLayers(), null,
                    "ArrowSelectFilter", null), this.map.Tools.SelectMapToolProperties.EditableLayerFilter, this.map.Tools.SelectMapToolProperties.Selection, this.map.Tools.SelectMapToolProperties.EditMode,
                    this.map.Tools.SelectMapToolProperties.DynamicSelectionEnabled, this.Map.Tools.SelectMapToolProperties.LabelsAreEditable, this.Map.Tools.SelectMapToolProperties.MoveDuplicateNodesMode, this.map.Tools.SelectMapToolProperties.DeleteDuplicateNodesMode);

                Cursor arrowSelect;

                // The cursor is built from resource bytes through a memory stream that the using
                // block disposes once the cursor exists.
                using (MemoryStream arrowSelectStream = new MemoryStream(LANVARIO.Map.Properties.Resources.arrow_rm)) 
                {
                    arrowSelect = new Cursor(arrowSelectStream);
                }
                // A point-select tool built on the map's viewer, handle and tool collection, using
                // the select properties above.
                MapTool arrowSelectMapTool = new SelectPointMapTool(
                                                           map.Viewer,
                                                           map.Handle.ToInt32(),
                                                           map.Tools,
                                                           map.Tools.MouseToolProperties,
                                                           map.Tools.MapToolProperties,
                                                           arrowSelectProperties);
               

                // The same cursor is used for all three cursor states.
                arrowSelectMapTool.SetCursors(arrowSelect, arrowSelect, arrowSelect);

                // Registered under the name ArrowSelect, which is the key other code uses to find
                // or activate it.
                map.Tools.Add("ArrowSelect", arrowSelectMapTool);

                this.Map.MouseDown += new System.Windows.Forms.MouseEventHandler(Map_MouseDown);
                // The change-text-style menu item and its separator are hidden from the start.
                this.changeTextStyleToolStripMenuItem.Visible = false;
                this.changeTextStyleToolStripSeparator.Visible = false;

                Cursor ruler;

                using (MemoryStream arrowSelectStream = new MemoryStream(LANVARIO.Map.Properties.Resources.MapInfoWebDistance))
                {
                    ruler = new Cursor(arrowSelectStream);
                }
                // The ruler is a polyline tool on the same map viewer and tool collection, with
                // its own distance cursor.
                MapTool rulerDistanceTool = new CustomPolylineMapTool(
                                                           true, true, true,
                                                           map.Viewer,
                                                           map.Handle.ToInt32(),
                                                           map.Tools,
                                                           map.Tools.MouseToolProperties,
                                                           map.Tools.MapToolProperties
                                                         );

                rulerDistanceTool.SetCursors(ruler, ruler, ruler);

                // The Ruler key must match the Ruler cases in the Activated and Used handlers
                // below, which drive the distance display.
                map.Tools.Add("Ruler", rulerDistanceTool);
                #endregion

                #region Toolchanged events
                // Runs when a tool becomes active and prepares the state it needs before the user
                // first clicks.
                map.Tools.Activated += delegate(object sender, ToolActivatedEventArgs e)
                {
                    switch (e.ToolName)
                    {
                        //----Disabling Info tips since MapInfo is not rendering it properly for Regular Map Labels. (Some time mixed up and overlaying)
                        case "Select":
                            // Info tips are turned off on the Select tool each time it is
                            // activated.
                            SelectMapTool selectMapTool = this.map.Tools["Select"] as SelectMapTool;
                            if (selectMapTool != null)
                            {
                                selectMapTool.UseDefaultInfoTipsEnabled = false;
                                selectMapTool.InfoTipsEnabled = false;
                            }
                            break;
                        case "Ruler":
                            //2714 changes
                            if (_rulerView == null) 
                                _rulerView = new RulerView();    
                            
                            // The ruler view is created on first use and reset on each activation,
                            // and custom view is disabled while measuring.
                            _rulerView.Reset();
                            _rulerView.DistanceLabel = "Distance:";
                            _customViewManager.DisableCustomView();
                            break;
                        // AddCircle reuses the ruler view to show the radius, makes sure the
                        // cosmetic layer exists and is visible, and sets the insert style for
                        // circles.
                        case "AddCircle":
                            //2714 changes
                            if (_rulerView == null) 
                                _rulerView = new RulerView();
                            _rulerView.Reset();
                            _rulerView.DistanceLabel = "Radius:";
                            _shapeManager.CreateCosmeticLayer();
                            this._layerControlManager.ShowHideLayer("User Defined Features", true);
                            _shapeManager.SetInsertToolStyle(e.ToolName);
                            this._customViewManager.DisableCustomView();
                            break;
                        // The other drawing tools ensure the cosmetic layer exists and is shown,
                        // set their insert style and re-enable custom view.
                        case "AddPoint":
                        case "AddLine":
                        case "AddRectangle":
                        case "AddPolygon":
                        case "AddText":
                            this._shapeManager.CreateCosmeticLayer();
                            this._layerControlManager.ShowHideLayer("User Defined Features", true);
                            _shapeManager.SetInsertToolStyle(e.ToolName);
                            this._customViewManager.EnableCustomView();
                            break;
                        // Every other tool re-enables custom view, undoing the disable done for
                        // Ruler and AddCircle.
                        default:
                            this._customViewManager.EnableCustomView();
                            break;
                    }
                };

                #endregion

                #region FeatureSelected event
                // Selecting a feature records the tool as the default and, for the four selection
                // tools, makes the theme layer selectable.
                this.map.Tools.FeatureSelected += delegate(object sender, FeatureSelectedEventArgs e)
                {
                    this.DefaultActiveMapTool = e.ToolName;

                    switch (e.ToolName)
                    {
                        case "Select":
                            this.SetThemeLayerSelectable(true);
                            break;
                        case "SelectRadius":
                            this.SetThemeLayerSelectable(true);
                            break;
                        case "SelectRect":
                            this.SetThemeLayerSelectable(true);
                            break;
                        case "SelectPolygon":
                            this.SetThemeLayerSelectable(true);
                            break;
                        default:
                            break;
                    }
                };
                #endregion
                // Tool use records the tool as the default, then handles each stage reported in
                // ToolStatus.
                this.map.Tools.Used += delegate(object sender, ToolUsedEventArgs e)
                {
                    this.DefaultActiveMapTool = e.ToolName;

                    switch (e.ToolName)
                    {
                        case "SelectRadius":
                        case "SelectRect":
                        case "SelectPolygon":                            
                            // A selection tool turns theme layer selection off again at the From
                            // stage, the reverse of the FeatureSelected handler.
                            if (e.ToolStatus == ToolStatus.From)
                            {
                                this.SetThemeLayerSelectable(false);
                            }
                            break;
                        case "Ruler":
                            switch (e.ToolStatus)
                            {
                                // The first ruler click resets the view, stores the start point in
                                // display coordinates and begins tracking mouse moves for a live
                                // distance.
                                case ToolStatus.From:
                                    this._rulerView.Reset();
                                    this._rulerView.StartPoint = new MapInfo.Geometry.Point(this.map.Map.GetDisplayCoordSys(), e.MapCoordinate);
                                    this.map.MouseMove += Map_MouseMove;
                                    break;
                                // Each later click moves the start to the clicked point and adds
                                // the finished segment to the total.
                                case ToolStatus.To:
                                    this._rulerView.StartPoint = new MapInfo.Geometry.Point(this.map.Map.GetDisplayCoordSys(), e.MapCoordinate);
                                    this._rulerView.UpdateTotal();
                                    break;
                                // Done and Cancel both unsubscribe the mouse move handler that
                                // From added.
                                case ToolStatus.Done:
                                    this.map.MouseMove -= Map_MouseMove;
                                    break;
                                case ToolStatus.Cancel:
                                    this.map.MouseMove -= Map_MouseMove;
                                    break;
                            }
                            break;
                        // AddCircle tracks the radius from the centre click until Done or Cancel,
                        // with no intermediate points.
                        case "AddCircle":
                            switch (e.ToolStatus)
                            {
                                case ToolStatus.From:
                                    this._rulerView.Reset();
                                    this._rulerView.StartPoint = new MapInfo.Geometry.Point(this.map.Map.GetDisplayCoordSys(), e.MapCoordinate);
                                    this.map.MouseMove += Map_MouseMove;
                                    break;
                                case ToolStatus.Done:
                                    this.map.MouseMove -= Map_MouseMove;
                                    break;
                                case ToolStatus.Cancel:
                                    this.map.MouseMove -= Map_MouseMove;
                                    break;
                            }
                            break;
                        case "Select":
                            switch (e.ToolStatus)
                            {
                                // A Select click turns theme layer selection off and stores the
                                // clicked point in display coordinates as _Labelpoint.
                                case ToolStatus.From:
                                    SetThemeLayerSelectable(false);
                                    //---Saving last selected point
                                    this._Labelpoint = new MapInfo.Geometry.Point(this.map.Map.GetDisplayCoordSys(), e.MapCoordinate);
                                    break;
                            }
                            break;
                        // After a zoom finishes, the pie theme is reapplied only when
                        // ReApplyPieOnZoomChange is set.
                        case "ZoomIn":
                            if (e.ToolStatus == ToolStatus.Done && this.ReApplyPieOnZoomChange)// 5990
                            {
                                this.mapConfigSettingForm1.ReApplyPieOnZoomChange();
                            }
                            break;
                        case "ZoomOut":
                            if (e.ToolStatus == ToolStatus.Done && this.ReApplyPieOnZoomChange)// 5990
                            {
                                this.mapConfigSettingForm1.ReApplyPieOnZoomChange();
                            }
                            break;
                        default:
                            break;
                    }
                };
                #region Labelling Attributes -->LegendControl --> ItemDblClick event

                // Double-clicking a legend item opens that layer's options dialog and applies the
                // changes if the dialog returns true; User Defined Features is skipped, but the
                // legend reloads either way.
                lanvarioLegendControl.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    // 2386 - For Custom Label implementation.
                    string layerCustomLabelName = e.Alias.ToString();
                    if (layerCustomLabelName != "User Defined Features")
                    {
                        // Pending option edits are cleared before the dialog opens, so only
                        // changes from this dialog get applied.
                        _layerControlManager.ClearModifiedLayerOptions();
                        if (_layerControlManager.ShowLayerOptionsDialog(layerCustomLabelName, true))
                        {
                            _layerControlManager.ApplyModifiedLayerOptions();
                        }
                    }

                    LoadLegend();
                };
                #endregion

                #region Labelling Attributes -->LegendControl --> ItemDblClick event
                // Same behaviour for the map_ legend control as for the designer legend above.
                map_LANVARIOLegend.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    // 2386 - For Custom Label implementation.
                    string layerCustomLabelName = e.Alias.ToString();
                    if (layerCustomLabelName != "User Defined Features")
                    {
                        _layerControlManager.ClearModifiedLayerOptions();
                        if (_layerControlManager.ShowLayerOptionsDialog(layerCustomLabelName, true))
                        {
                            _layerControlManager.ApplyModifiedLayerOptions();
                        }
                    }
                    LoadLegend();

                };
                #endregion


                // Key presses on this legend go to the same handler as those on the map and the
                // control.
                map_LANVARIOLegend.KeyDown += new System.Windows.Forms.KeyEventHandler(map_KeyDown);

                #region Range Theme ModifyTheme dialog ApplyClicked event --->

                // The range theme dialog opens only when a theme is applied and its last name is
                // not NotApplyOnMap.
                this.lanvarioLegendRangeTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    // 3548 - If applied on Map then only allow user to modifytheme from legend control
                    if (ThemeManager.Instance.ApplyTheme && ThemeManager.Instance.LastThemeName != "NotApplyOnMap")
                    {
                        // The preference is set to None before the dialog and to ModifyThemeDialog
                        // only after a confirmed apply, so a cancelled dialog leaves it at None.
                        Manager.ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.None;

                        if (Manager.ThemeManager.Instance.ShowModifyRangedThemeDlg())
                        {
                            Manager.ThemeManager.Instance.ApplyModifyRangedTheme();
                            Manager.ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.ModifyThemeDialog;
                            RefreshLoadLegend();
                        }
                    }
                };
                #endregion
                #region Range Theme ModifyTheme dialog ApplyClicked event --->

                // Same range theme handling for the map_ range legend.
                this.map_LANVARIOLegendRangeTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    // 3548 - If applied on Map then only allow user to modifytheme from legend control
                    if (ThemeManager.Instance.ApplyTheme && ThemeManager.Instance.LastThemeName != "NotApplyOnMap")
                    {
                        Manager.ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.None;

                        if (Manager.ThemeManager.Instance.ShowModifyRangedThemeDlg())
                        {
                            Manager.ThemeManager.Instance.ApplyModifyRangedTheme();
                            Manager.ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.ModifyThemeDialog;
                            RefreshLoadLegend();
                        }
                    }
                };
                #endregion

                #region Pie Theme ModifyTheme dialog ApplyClicked event --->

                // The pie dialog is skipped for the NotApplyOnMap and default theme names.
                this.lanvarioLegendPieChart.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.LastPieThemeName != "NotApplyOnMap" && ThemeManager.Instance.LastPieThemeName != "default")
                    {
                        // 5990 - Apply Pie Theme only If It says so or ReApplyPieOnZoomChange is true
                        PieApplyPrefrence LastPieApplyPrefrence = Manager.ThemeManager.Instance.IsModifyPieApply;
                        Manager.ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;

                        if (Manager.ThemeManager.Instance.ShowModifyPieThemeDlg(true))
                        {
                            Manager.ThemeManager.Instance.ApplyModifyPieTheme();
                            RefreshLoadLegend();

                        }
                        else
                        {
                            Manager.ThemeManager.Instance.IsModifyPieApply = LastPieApplyPrefrence;
                        }
                    }

                };
                #endregion
                #region Pie Theme ModifyTheme dialog ApplyClicked event --->

                // Same pie handling for the map_ pie legend.
                this.map_LANVARIOLegendPieTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.LastPieThemeName != "NotApplyOnMap" && ThemeManager.Instance.LastPieThemeName != "default")
                    {
                        // 5990 - Apply Pie Theme only If It says so or ReApplyPieOnZoomChange is true
                        PieApplyPrefrence LastPieApplyPrefrence = Manager.ThemeManager.Instance.IsModifyPieApply;
                        Manager.ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;

                        if (Manager.ThemeManager.Instance.ShowModifyPieThemeDlg(true))
                        {
                            Manager.ThemeManager.Instance.ApplyModifyPieTheme();
                            RefreshLoadLegend();

                        }
                        else
                        {
                            Manager.ThemeManager.Instance.IsModifyPieApply = LastPieApplyPrefrence;
                        }
                    }

                };
                #endregion
                #region Graduated map ModifyTheme dialog ApplyClicked event --->

                // The branch and graduated branch legends, designer and map_ alike, all call
                // pbw.LoadBranchPeer on double-click.
                this.lanvarioLegendBranchMap.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    pbw.LoadBranchPeer();

                };
                #endregion
                #region Standard map ModifyTheme dialog ApplyClicked event --->

                this.map_LANVARIOLegendBranchMapTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    pbw.LoadBranchPeer();
                };
                #endregion

                #region Graduated map ModifyTheme dialog ApplyClicked event --->

                this.lanvarioLegendBranchGraduatedMap.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    pbw.LoadBranchPeer();

                };
                #endregion
                #region Graduated map ModifyTheme dialog ApplyClicked event --->

                this.map_LANVARIOLegendBranchGraduatedMapTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    pbw.LoadBranchPeer();

                };
                #endregion
            
                #region Dot Density ModifyTheme dialog ApplyClicked event --->

                // The dot density dialog opens only while a dot density theme is applied.
                this.lanvarioLegendDotDenstiy.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    //"5735 : if apply clicked then only modify density dialog should come on legend click"
                    if (ThemeManager.Instance.ApplyDotDensity)
                    {
                        ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;

                        // After a confirmed dialog the theme is reapplied only if it is still
                        // enabled and a layer is chosen; the legend reloads either way.
                        if (Manager.ThemeManager.Instance.ShowModifyDotDensityThemeDlg())
                        {
                            if (Manager.ThemeManager.Instance.ApplyDotDensity && Manager.ThemeManager.Instance.DotDensitySelectedLayer != null)
                            {
                                ThemeManager.Instance.ApplyModifyDotDensityTheme(ThemeManager.Instance.IsLastDotDensityThemeDlgOpen);
                                ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;
                            }

                            RefreshLoadLegend();
                        }
                    }
                };
                #endregion


                // The map_ dot density legend also calls ShowDotDensityTheme(true) on the settings
                // form before reapplying.
                this.map_LANVARIOLegendDotDenstiyTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    //"5735 : if apply clicked then only modify density dialog should come on legend click"
                    if (ThemeManager.Instance.ApplyDotDensity)
                    {
                        ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;

                        if (Manager.ThemeManager.Instance.ShowModifyDotDensityThemeDlg())
                        {
                            if (Manager.ThemeManager.Instance.ApplyDotDensity && Manager.ThemeManager.Instance.DotDensitySelectedLayer != null)
                            {
                                mapConfigSettingForm1.ShowDotDensityTheme(true);
                                ThemeManager.Instance.ApplyModifyDotDensityTheme(ThemeManager.Instance.IsLastDotDensityThemeDlgOpen);
                                ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;
                            }

                            RefreshLoadLegend();
                        }
                    }
                };

                #region Thematic Overlay ModifyTheme dialog ApplyClicked event --->

                // Overlay handling follows the range theme pattern: preference None before the
                // dialog, ModifyOverlayDialog after a confirmed apply.
                this.lanvarioOverlayLegendControl.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    if (ThemeManager.Instance.ApplyThematicOverlay)
                    {
                        ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.None;

                        if (Manager.ThemeManager.Instance.ShowModifyOverlayThemeDlg())
                        {
                            Manager.ThemeManager.Instance.ApplyModifyThematicOverlayTheme();
                            ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.ModifyOverlayDialog;
                            RefreshLoadLegend();
                        }
                    }
                };
                #endregion
                #region Thematic Overlay ModifyTheme dialog ApplyClicked event --->

                // Same overlay handling for the map_ overlay legend.
                this.map_LANVARIOLegendOverlayTheme.ItemDblClick += delegate(object sender, LANVARIO.Map.Controls.ItemClickEventArgs e)
                {
                    if (ThemeManager.Instance.ApplyThematicOverlay)
                    {
                        ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.None;

                        if (Manager.ThemeManager.Instance.ShowModifyOverlayThemeDlg())
                        {
                            Manager.ThemeManager.Instance.ApplyModifyThematicOverlayTheme();
                            ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.ModifyOverlayDialog;
                            RefreshLoadLegend();
                        }
                    }
                };
                #endregion

                #region Selcet AtlasMap in GridAltas Map ComboBox event --->

                // Choosing All restores the map bounds to the default grid atlas mapping and
                // checks Show Grid; any other entry unchecks it. The grid is redrawn in both
                // cases.
                this.pmmGridAtlasMaps.GridList.SelectedIndexChanged += delegate(object sender, EventArgs e)
                {
                    if(this.pmmGridAtlasMaps.GridList.SelectedItem.Equals("All"))//Selected all
                    {
                        ThemeManager.Instance.MapControl.Map.Map.Bounds = ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.Bounds;//2860
                        this.pmmGridAtlasMaps.ShowGridCheckBox.Checked = true;
                    }
                    else
                    {
                        this.pmmGridAtlasMaps.ShowGridCheckBox.Checked = false;
                    }
                    //---Updating grid
                    this.ReDrawGrid();
                };
                #endregion

                #region Splitter Moved event --->

                // Moving the splitter changes the map size, so the atlas grid is laid out again to
                // match.
                this.splitContainer.SplitterMoved += delegate(object sender, SplitterEventArgs e)
                {
                    //---To display map in the fashion previous Altas grid map is coming
                    this.RefreshAltasGridOnMapSizeChange();
                };
                #endregion
                // The map, the control and the map_ legend all share one key handler.
                this.map.KeyDown += new System.Windows.Forms.KeyEventHandler(map_KeyDown);
                this.KeyDown += new System.Windows.Forms.KeyEventHandler(map_KeyDown);
                this.SizeChanged += new System.EventHandler(MapControl_SizeChanged);
            
            }
#pragma warning disable 168
            catch (Exception ex)
            {

                // Logs the declaring type, method, message, stack trace and any inner exception's
                // stack trace, then swallows the exception so construction completes.
                Logger.Write(string.Format("{0}.{1}.{2}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod(), "Message: " + ex.Message + ", stackTrace = " + ex.StackTrace + ", inner exception = " + (ex.InnerException != null ? ex.InnerException.StackTrace : string.Empty)));
            }
                #pragma warning restore 168

        }
        #endregion
    }
}
