using System;
using System.Windows.Forms;
using LANVARIO.Map.Manager;

namespace LANVARIO.Map
{
    /// <summary>
    /// Toolbar of the map's tools, placed by the host beside the map. "mapToolStrip" holds the map
    /// tools (each button's Tag is the tool name MapControl.SetMapTool takes) and the map commands;
    /// "PMMmapToolStrip" holds the premium mapping modules. The ToolBarManager keeps the active
    /// tool of each strip disabled.
    /// </summary>
    public partial class MapToolbarControl : UserControl
    {
        private readonly ToolBarManager toolBarManager = new ToolBarManager();

        public MapToolbarControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The map the tools act on; set by the host.
        /// </summary>
        public MapControl Map { get; set; }

        public ToolBarManager ToolBarManager
        {
            get { return toolBarManager; }
        }

        /// <summary>
        /// Opens the premium mapping module of the named button, as a click on it does.
        /// </summary>
        public void SelectPMMControl(string controlName)
        {
            ToolStripItem[] items = PMMmapToolStrip.Items.Find(controlName, false);
            if (items.Length > 0)
            {
                ShowPremiumModule(items[0]);
            }
        }

        public void ShowHidePMMControls(bool show)
        {
            PMMmapToolStrip.Visible = show;
        }

        public void SetGridAtlasTool(bool enabled)
        {
            _gridAtlasMap.Enabled = enabled;
        }

        /// <summary>
        /// Makes the named tool the toolbar's active tool and sets its button's state.
        /// </summary>
        public void DisableMapTool(string toolName, bool enabled)
        {
            ToolStripItem item = FindMapTool(toolName);
            if (item != null)
            {
                toolBarManager.SetMapTool(item);
                item.Enabled = enabled;
            }
        }

        /// <summary>
        /// Shows the named tool as the active one, without changing the map's tool.
        /// </summary>
        public void SetDefaultMapTool(string toolName)
        {
            ToolStripItem item = FindMapTool(toolName);
            if (item != null)
            {
                toolBarManager.SetMapTool(item);
            }
        }

        public void EnableDisable(bool enabled)
        {
            mapToolStrip.Enabled = enabled;
            PMMmapToolStrip.Enabled = enabled;
        }

        /// <summary>
        /// After the strips are enabled again, the active tool stays disabled, and so does the
        /// active premium module while its session is open.
        /// </summary>
        public void EnableDisableDoubleCheck(bool enabled)
        {
            if (!enabled)
            {
                return;
            }
            if (toolBarManager.ActiveTool != null)
            {
                toolBarManager.ActiveTool.Enabled = false;
            }
            if (toolBarManager.PMMActiveTool != null && Map != null
                && (Map.IsPremiumGridAtlasMapSession || Map.IsPremiumAssessmentMapSession || Map.IsPremiumTimeScaleMapSession || Map.IsPremiumBranchLocationMapSession))
            {
                toolBarManager.PMMActiveTool.Enabled = false;
            }
        }

        private ToolStripItem FindMapTool(string toolName)
        {
            foreach (ToolStripItem item in mapToolStrip.Items)
            {
                if (item.Tag != null && string.Equals(item.Tag.ToString(), toolName))
                {
                    return item;
                }
            }
            return null;
        }

        private void ShowPremiumModule(ToolStripItem item)
        {
            toolBarManager.SetPMMMapTool(item);
            if (Map != null)
            {
                Map.ShowSplitContainerPMM((PremiumMapType)item.Tag);
            }
        }

        private void RunCommand(object sender, Action<MapControl> command)
        {
            ThemeManager.Instance.mapToolType = MapToolType.NonActive;
            toolBarManager.PushMapTool((ToolStripItem)sender);
            if (Map != null)
            {
                command(Map);
            }
        }

        private void mapToolButton_Click(object sender, EventArgs e)
        {
            ToolStripItem item = (ToolStripItem)sender;
            ThemeManager.Instance.mapToolType = MapToolType.Active;
            toolBarManager.SetMapTool(item);
            if (Map != null)
            {
                Map.SetMapTool(item.Tag.ToString());
            }
        }

        /// <summary>
        /// A style button's Tag is the style picker's name, such as "LineStyle"; its add tool is
        /// "Add" and the shape, such as "AddLine".
        /// </summary>
        private void styleButton_Click(object sender, EventArgs e)
        {
            string styleToolName = ((ToolStripItem)sender).Tag.ToString();
            RunCommand(sender, map => map.DisplayStylePicker(styleToolName, "Add" + styleToolName.Replace("Style", string.Empty)));
        }

        private void pmmToolButton_Click(object sender, EventArgs e)
        {
            ShowPremiumModule((ToolStripItem)sender);
        }

        private void openToolStripButton_Click(object sender, EventArgs e)
        {
            RunCommand(sender, map => map.RefreshMap());
        }

        private void unselectToolStripButton_Click(object sender, EventArgs e)
        {
            RunCommand(sender, map => map.UnselectAllMapAreas());
        }

        private void eraseLabelToolStripButton_Click(object sender, EventArgs e)
        {
            RunCommand(sender, map => map.DeleteAllFeatureLabels());
        }

        private void legendBarToolStripButton_Click(object sender, EventArgs e)
        {
            RunCommand(sender, map => map.ShowLegendBar());
        }

        private void printToolStripButton_Click(object sender, EventArgs e)
        {
            RunCommand(sender, map => map.PrintMap());
        }
    }
}
