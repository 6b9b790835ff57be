/*
 * A toolbar strip that edits and toggles the atlas grid held on the shared
 * ThemeManager.Instance.MapControl. Its constructor builds one MapInfo area style dialog and adds
 * a Display Grid Labels check box to it. When the dialog's style tab control is found, it also
 * removes that control's first tab, and it moves the accept button. The same dialog is reused on
 * every Change Grid Display Options click, and its result goes through Apply, which copies the
 * border style into DefaultGridAtlasMapping and redraws the grid. The Show Grid box turns display
 * on or off, and the ShowGrid event keeps that box in step with the map. Customize Grid opens
 * PMMCustomizeGrid, and Print/Export is forwarded to PrintDialogClicked.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;


namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The GridList and ShowGridCheckBox properties let outside code read or drive the same
    /// controls that the handlers here use.
    /// </summary>
    public class PMMGridAtlasMaps : UserControl
    {
        #region fields
        /// <summary>
        /// Created once in the constructor and reused for every display-options click, so the
        /// rearranged layout is set up a single time.
        /// </summary>
        private MapInfo.Windows.Dialogs.AreaStyleDlg areaStyleDialog = null;
        /// <summary>
        /// Lives inside areaStyleDialog, not on this control; toggling it writes ShowGridLabels at
        /// once, whichever button then closes the dialog.
        /// </summary>
        CheckBox checkBox = new CheckBox();

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.LinkLabel linkCustomizeGrid;
        private System.Windows.Forms.LinkLabel linkPrintExport;
        private System.Windows.Forms.LinkLabel linkChangeGridDisplay;
        private System.Windows.Forms.ComboBox cmbGridList;
        private System.Windows.Forms.Label labelDisplay;
        private System.Windows.Forms.CheckBox chkbShowGrid;
        #endregion



        public PMMGridAtlasMaps()
        {
            InitializeComponent();
            checkBox.Text = "Display Grid Labels";
            checkBox.AutoSize = true;
            
            areaStyleDialog = new MapInfo.Windows.Dialogs.AreaStyleDlg();
            areaStyleDialog.ShowIcon = false;
            areaStyleDialog.StartPosition = FormStartPosition.CenterScreen;
            checkBox.CheckedChanged += new EventHandler(checkBox_CheckedChanged);
            // The box is added before the searches below; Controls.Find with true also searches
            // nested controls, so it reaches the tab control and the accept button at any depth.
            areaStyleDialog.Controls.Add(checkBox);
            Control[] tabcontrol = areaStyleDialog.Controls.Find("tabControlStyle", true);

            if (tabcontrol.Length != 0)
            {
                checkBox.Left = 10;
                // Puts the box 10 pixels below the tab control, e.g. Top 310 for a tab control 300
                // pixels high.
                checkBox.Top = tabcontrol[0].Height + 10;
                MapInfo.Windows.Controls.TabControl tc = tabcontrol[0] as MapInfo.Windows.Controls.TabControl;
                // Removes the first tab page; the later lookup of tabPage2 goes by name, not by
                // index.
                tc.TabPages.RemoveAt(0);
            }
            Control[] controls = areaStyleDialog.Controls.Find("buttonAccept", true);
            if (controls != null && controls.Length != 0)
            {
                // Places the accept button 5 pixels to the right of the check box's right edge.
                controls[0].Left = checkBox.Left+checkBox.Width+5;
            }

            // The handler is private and subscribed here, so ShowGrid is not null once the control
            // is built, and OnShowGridHandler can raise it without a null check.
            ShowGrid += new Manager.ShowGridHandler(MapControl_ShowGrid);

            areaStyleDialog.Width += 50;
        }

        #region Properties
        /// <summary>
        /// The combo box whose Text chkbShowGrid_CheckedChanged compares with All.
        /// </summary>
        public ComboBox GridList
        {
            get
            {
                return cmbGridList;
            }
        }

        /// <summary>
        /// Setting Checked on this box from outside runs chkbShowGrid_CheckedChanged, just as a
        /// user click would.
        /// </summary>
        public CheckBox ShowGridCheckBox
        {
            get
            {
                return chkbShowGrid;
            }
        }
        #endregion

        #region Member Functions
        /// <summary>
        /// Matches a LinkLabel click handler, so the link's sender and event arguments pass
        /// straight through to subscribers.
        /// </summary>
        public delegate void PrintDialogDelegate(object sender, LinkLabelLinkClickedEventArgs e);
        #endregion

        public event Manager.ShowGridHandler  ShowGrid;

        public event PrintDialogDelegate PrintDialogClicked;

        /// <summary>
        /// This control's own MapControl_ShowGrid is always among the subscribers, so raising the
        /// event makes the Show Grid box follow e.IsShow.
        /// </summary>
        public virtual void OnShowGridHandler(Manager.ShowGridEventArgs e)
        {
            ShowGrid(this, e);
        }

        void MapControl_ShowGrid(object sender, Manager.ShowGridEventArgs e)
        {
            // Assigning Checked raises chkbShowGrid_CheckedChanged, which pushes the new state to
            // the map; the comparison limits this to real changes.
            if (chkbShowGrid.Checked != e.IsShow)
                chkbShowGrid.Checked = e.IsShow;
        }

        /// <summary>
        /// Seeds the style dialog from the stored grid settings, shows it modally and passes the
        /// result through Apply; any exception goes to the Enterprise Library policy named
        /// ExceptionPolicy instead of leaving the click handler.
        /// </summary>
        private void linkChangeGridDisplay_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // If the value differs, this fires checkBox_CheckedChanged, which writes it
                // straight back to ShowGridLabels.
                checkBox.Checked = LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.ShowGridLabels;
                Control[] tabcontrol = null;
                Control[] tabpage2 = null;
                Control[] linestylecontrol = null;
                Control[] colorControl = null;
                Control[] lineWidthControl = null;
                if(ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineStyle!=null)
                {
                    // The dialog gets a clone of the stored LineStyle, and the stored mapping is
                    // reassigned only in Apply.
                    areaStyleDialog.AreaStyle = ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineStyle.Clone() as MapInfo.Styles.AreaStyle ;
                    // Only while the preference is Default are the translucency slider and the
                    // width unit combo inside the dialog set from DefaultGridBorderStyle; the
                    // preference is then set to LayerPrefrence, so later openings skip this
                    // seeding.
                    if(ThemeManager.Instance.IsModifyGridApply == GridAtlasApplyPrefrence.Default)
                    {
                        Control[] dialogcontrol =areaStyleDialog.Controls.Find("tabControlStyle", true);
                        if (dialogcontrol != null && dialogcontrol.Length != 0)
                        {
                            tabcontrol = dialogcontrol[0].Controls.Find("tabPage2", true);
                        }
                        linestylecontrol = tabcontrol[0].Controls.Find("lineStyleControl", true);
                        if (linestylecontrol != null && linestylecontrol.Length != 0)
                        {
                            colorControl = linestylecontrol[0].Controls.Find("colorListBox1", true);
                            lineWidthControl = linestylecontrol[0].Controls.Find("lineWidthControl1", true);
                        }
                        if (colorControl != null && colorControl.Length != 0)
                        {
                            Control[] trackBarControl = colorControl[0].Controls.Find("trackBarValuePickerTranslucency", true);
                            if (trackBarControl != null && trackBarControl.Length != 0)
                            {
                                Control[] trackBarControlProprty = trackBarControl[0].Controls.Find("trackBar", true);
                                if (trackBarControlProprty != null && trackBarControlProprty.Length != 0)
                                {
                                    System.Windows.Forms.TrackBar tb = trackBarControlProprty[0] as System.Windows.Forms.TrackBar;
                                    if (tb != null)
                                    {
                                        // Transparency is converted to int for the slider's Value,
                                        // which must lie between the slider's Minimum and Maximum
                                        // or the assignment throws into the catch below.
                                        tb.Value = Convert.ToInt32(ThemeManager.Instance.MapControl.DefaultGridBorderStyle.Transparency);
                                    }
                                }
                            }
                        }


                        if (lineWidthControl != null && lineWidthControl.Length != 0)
                        {
                            Control[] lineWidthComboBox = lineWidthControl[0].Controls.Find("comboBoxUnit", true);
                            if(lineWidthComboBox !=null && lineWidthComboBox.Length !=0)
                            {
                                MapInfo.Windows.Controls.ComboBox combooBox = lineWidthComboBox[0] as MapInfo.Windows.Controls.ComboBox;
                                // LineWidthUnitType is used directly as the combo's item index.
                                combooBox.SelectedIndex = ThemeManager.Instance.MapControl.DefaultGridBorderStyle.LineWidthUnitType;
                            }
                            
                        }


                        ThemeManager.Instance.IsModifyGridApply = GridAtlasApplyPrefrence.LayerPrefrence;
                    }
                }
                // OK and cancel both end in Apply; on cancel the stored style is first loaded back
                // into the dialog, so Apply redraws with the unchanged style.
                if (areaStyleDialog.ShowDialog() == DialogResult.OK)
                {
                Apply();
                }
                else
                {
                    //A I 2147 Fixed Inconistency in GridAtlas Map preferences
                    areaStyleDialog.AreaStyle = ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineStyle.Clone() as MapInfo.Styles.AreaStyle; 
                    Apply();
                }

            }
            catch (Exception ex)
            {
                
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                
            }
        }

        /// <summary>
        /// Apply the changes on Grid.
        /// </summary>
        public void Apply()
        {
            // A D 2235 For fixed properly Atlas Grid  - Setting default values before applying next for grids
            if (areaStyleDialog.AreaStyle == null)
            {
                // When the dialog holds no style, a clone of the stored style is used, so the
                // casts below have something to read.
                areaStyleDialog.AreaStyle = ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineStyle.Clone() as MapInfo.Styles.AreaStyle;
            }
            var lineStyle = areaStyleDialog.AreaStyle.Border as MapInfo.Styles.SimpleLineStyle;
            // Border patterns above 29 are refused with a message, and nothing is stored or
            // redrawn; e.g. pattern 30 leaves the grid as it was.
            if (lineStyle.Pattern > 29)
            {
                MessageBox.Show("This line style is not supported with grid atlas map.");
                return;
            }
            var interiorStyle = areaStyleDialog.AreaStyle.Interior as MapInfo.Styles.SimpleInterior;


            // The fields below are written only after the pattern check passes, and all of them
            // come from the same dialog style.
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineStyle = areaStyleDialog.AreaStyle.Clone() as MapInfo.Styles.AreaStyle;
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineColor = lineStyle.Color;
            // Casting truncates the width, e.g. 2.5 becomes 2.
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineWidth = (int)lineStyle.Width.Value;
            // LineType is 0 for pixel widths and 1 for any other unit; LineOpacity below is 0 when
            // the interior is transparent, else 1.
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineType = lineStyle.Width.Unit == MapInfo.Styles.LineWidthUnit.Pixel ? 0 : 1;
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LineOpacity = interiorStyle.Transparent ? 0 : 1;
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.LinePattern = lineStyle.Pattern;



            // Redraws with the settings just stored.
            ThemeManager.Instance.MapControl.ReDrawGrid();

        }


        /// <summary>
        /// Writes the label setting as soon as the box in the style dialog is toggled, before the
        /// dialog closes.
        /// </summary>
        void checkBox_CheckedChanged(object sender, EventArgs e)
        {
            ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.ShowGridLabels = (sender as System.Windows.Forms.CheckBox).Checked;
        }

        private void linkCustomizeGrid_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            //A D 2235 For fixed properly Atlas Grid
            PMMCustomizeGrid pmmCustomizeGrid = new PMMCustomizeGrid();
            // Shown modally with this control as owner; the dialog writes the sizes to the map
            // itself, so nothing is read back here.
            pmmCustomizeGrid.ShowDialog(this);
        }

        private void linkPrintExport_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Forwards the link label as sender together with its click arguments; with no
            // subscriber the click does nothing.
            if (PrintDialogClicked != null)
                PrintDialogClicked(sender, e);
        }

        private void chkbShowGrid_CheckedChanged(object sender, EventArgs e)
        {
            bool showGrid = chkbShowGrid.Checked;
            // The checked state is recorded on the map control before any drawing happens.
            ThemeManager.Instance.MapControl.IsShowGridOptionChecked = chkbShowGrid.Checked;

            if (chkbShowGrid.Checked)
            {
                // Checking selects the default grid map tool in every session, but the grid itself
                // is drawn here only outside premium branch-location and premium time-scale
                // sessions.
                ThemeManager.Instance.MapControl.SetDefaultGridMapTool();                
                //Default Grid showing before selecting save file path
                if (!ThemeManager.Instance.MapControl.IsPremiumBranchLocationMapSession
                    && !ThemeManager.Instance.MapControl.IsPremiumTimeScaleMapSession)
                {
                    if (GridList.Text.Equals("All"))
                    {
                        // With All selected, the grid bounds are reset to the map's current bounds
                        // before the grid is displayed.
                        ThemeManager.Instance.MapControl.DefaultGridAtlasMapping.Bounds = ThemeManager.Instance.MapControl.Map.Map.Bounds;
                        ThemeManager.Instance.MapControl.DisplayGridAtlas(showGrid);
                    }

                    if (showGrid)
                    {
                        // If the legend is on the map it is brought forward, and then the grid
                        // atlas tool is set with false.
                        if (ThemeManager.Instance.MapControl.isLegendOnMap) ThemeManager.Instance.MapControl.ShowLegendOnMapBringToMap();
                        ThemeManager.Instance.MapControl.MapToolControl.SetGridAtlasTool(false);
                    }
                }
            }
            // A D 2235 For fixed properly Atlas Grid
            else
            {
                // Unchecking hides the grid whatever the session type.
                ThemeManager.Instance.MapControl.DisplayGridAtlas(showGrid);
            }
        }

        #region Component Designer generated code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: cmbGridList is a drop-down list with the single item All and no
        /// selection set here, so its Text stays empty until an item is chosen; the links and the
        /// Show Grid box are wired to their handlers here.
        /// </summary>
        private void InitializeComponent()
        {
            this.linkCustomizeGrid = new System.Windows.Forms.LinkLabel();
            this.linkPrintExport = new System.Windows.Forms.LinkLabel();
            this.linkChangeGridDisplay = new System.Windows.Forms.LinkLabel();
            this.cmbGridList = new System.Windows.Forms.ComboBox();
            this.labelDisplay = new System.Windows.Forms.Label();
            this.chkbShowGrid = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // linkCustomizeGrid
            // 
            this.linkCustomizeGrid.AutoSize = true;
            this.linkCustomizeGrid.Location = new System.Drawing.Point(21, 10);
            this.linkCustomizeGrid.Name = "linkCustomizeGrid";
            this.linkCustomizeGrid.Size = new System.Drawing.Size(77, 13);
            this.linkCustomizeGrid.TabIndex = 7;
            this.linkCustomizeGrid.TabStop = true;
            this.linkCustomizeGrid.Text = "Customize Grid";
            this.linkCustomizeGrid.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkCustomizeGrid_LinkClicked);
            // 
            // linkPrintExport
            // 
            this.linkPrintExport.AutoSize = true;
            this.linkPrintExport.Location = new System.Drawing.Point(21, 39);
            this.linkPrintExport.Name = "linkPrintExport";
            this.linkPrintExport.Size = new System.Drawing.Size(63, 13);
            this.linkPrintExport.TabIndex = 8;
            this.linkPrintExport.TabStop = true;
            this.linkPrintExport.Text = "Print/Export";
            this.linkPrintExport.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkPrintExport_LinkClicked);
            // 
            // linkChangeGridDisplay
            // 
            this.linkChangeGridDisplay.AutoSize = true;
            this.linkChangeGridDisplay.Location = new System.Drawing.Point(395, 10);
            this.linkChangeGridDisplay.Name = "linkChangeGridDisplay";
            this.linkChangeGridDisplay.Size = new System.Drawing.Size(145, 13);
            this.linkChangeGridDisplay.TabIndex = 9;
            this.linkChangeGridDisplay.TabStop = true;
            this.linkChangeGridDisplay.Text = "Change Grid Display Options ";
            this.linkChangeGridDisplay.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkChangeGridDisplay_LinkClicked);
            // 
            // cmbGridList
            // 
            this.cmbGridList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cmbGridList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cmbGridList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbGridList.FormattingEnabled = true;
            this.cmbGridList.Items.AddRange(new object[] {
            "All"});
            this.cmbGridList.Location = new System.Drawing.Point(255, 7);
            this.cmbGridList.Name = "cmbGridList";
            this.cmbGridList.Size = new System.Drawing.Size(56, 21);
            this.cmbGridList.TabIndex = 10;
            // 
            // labelDisplay
            // 
            this.labelDisplay.AutoSize = true;
            this.labelDisplay.Location = new System.Drawing.Point(207, 11);
            this.labelDisplay.Name = "labelDisplay";
            this.labelDisplay.Size = new System.Drawing.Size(44, 13);
            this.labelDisplay.TabIndex = 11;
            this.labelDisplay.Text = "Display:";
            // 
            // chkbShowGrid
            // 
            this.chkbShowGrid.AutoSize = true;
            this.chkbShowGrid.Location = new System.Drawing.Point(634, 13);
            this.chkbShowGrid.Name = "chkbShowGrid";
            this.chkbShowGrid.Size = new System.Drawing.Size(75, 17);
            this.chkbShowGrid.TabIndex = 13;
            this.chkbShowGrid.Text = "Show Grid";
            this.chkbShowGrid.UseVisualStyleBackColor = true;
            this.chkbShowGrid.CheckedChanged += new System.EventHandler(this.chkbShowGrid_CheckedChanged);
            // 
            // PMMGridAtlasMaps
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkbShowGrid);
            this.Controls.Add(this.labelDisplay);
            this.Controls.Add(this.cmbGridList);
            this.Controls.Add(this.linkChangeGridDisplay);
            this.Controls.Add(this.linkPrintExport);
            this.Controls.Add(this.linkCustomizeGrid);
            this.Name = "PMMGridAtlasMaps";
            this.Size = new System.Drawing.Size(863, 73);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
