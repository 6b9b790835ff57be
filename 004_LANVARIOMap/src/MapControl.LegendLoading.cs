/*
 * Builds the map's side legend panel. It reads which thematic layers are on the map, asks the
 * legend manager for range, overlay, pie-chart and dot-density legends, and stacks the resulting
 * controls and their link labels vertically under the legend title, with the main legend control
 * and the branch-map legends below them. LoadLegend drives the sequence and calls the four theme
 * helpers in the order range, overlay, pie, dot. It passes each helper the flags returned by the
 * earlier ones, so each can re-lay out every legend already shown. CleanLegends empties a control
 * and collapses it to zero height so an unused legend takes no room in the stack. The remaining
 * methods are small UI entry points: raising the show-legend-on-map event, opening the preferences
 * and custom-coordinate dialogs, and refreshing the map after an activity-year change.
 */
namespace LANVARIO.Map
{
	public partial class MapControl : System.Windows.Forms.UserControl
	{
		#region Public Methods

        /// <summary>
        /// This function is used to Load the Legend.
        /// </summary>
        public void LoadLegend()
        {
            // The whole build sits in one try block, so a failure in any helper stops the
            // remaining layout steps, but the finally block still calls SwapLayerIndexOnMap.
            try
            {
                // Logs the reflected type and method signature joined by a dot, for example
                // "LANVARIO.Map.MapControl.Void LoadLegend()".
                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

                // These four flags hold the helpers' results; they feed the later helpers and the
                // empty-panel test below.
                bool rangeThemeLegend = false;
                bool pieThemeLegend = false;
                bool dotThemeLegend = false;
                bool overlayThemeLegend = false;

                // These four flags say whether each thematic layer is on the map, as read from the
                // dictionary below; they stay false unless the dictionary says otherwise.
                bool rangeThemeLegendLayer = false;
                bool overlayThemeLegendLayer = false;
                bool pieThemeLegendLayer = false;
                bool dotThemeLegendLayer = false;

                // SwapLayerIndexOnMap is called here and again in the finally block, so the two
                // calls bracket the legend build even when it throws. The returned dictionary maps
                // layer names to flags; a null dictionary leaves all four layer flags false.
                System.Collections.Generic.Dictionary<string, bool> _layerIndexDict = LANVARIO.Map.Manager.ThemeManager.Instance.SwapLayerIndexOnMap();
                if (_layerIndexDict != null)
                {

                    // Each lookup checks ContainsKey first, so an absent layer name yields false
                    // instead of a KeyNotFoundException.
                    overlayThemeLegendLayer = (_layerIndexDict.ContainsKey("LANVARIOTempThematicOverlayLayer")) ? _layerIndexDict["LANVARIOTempThematicOverlayLayer"] : false;
                    rangeThemeLegendLayer = (_layerIndexDict.ContainsKey("LANVARIOThemeLayer")) ? _layerIndexDict["LANVARIOThemeLayer"] : false;
                    pieThemeLegendLayer = (_layerIndexDict.ContainsKey("PieTheme")) ? _layerIndexDict["PieTheme"] : false;
                    dotThemeLegendLayer = (_layerIndexDict.ContainsKey("LANVARIOTempDotDensityLayer")) ? _layerIndexDict["LANVARIOTempDotDensityLayer"] : false;
                }

                // The return value of this first call is discarded; the legend used below comes
                // from the second call, made after legendControl.Map is set to the map.
                this._legendManager.CreateLegend(this.legendControl.Legend, this.lanvarioLegendControl);
                this.legendControl.Map = this.Map.Map;
                // tempLegend is the legend actually installed. When it is null, none of the theme
                // or branch legends are touched and only the Update/Refresh calls below run.
                MapInfo.Mapping.Legends.Legend tempLegend = this._legendManager.CreateLegend(this.legendControl.Legend, this.lanvarioLegendControl);
                // All four link labels start hidden. Each helper sets Visible to true only for the
                // legends it places, so a theme that is no longer shown loses its label.
                this.lnkLblDotTheme.Visible = false;
                this.lnkLblOverlayTheme.Visible = false;
                this.lnkLblPieTheme.Visible = false;
                this.lnkLblRangeTheme.Visible = false;

                if (tempLegend != null)
                {
                    this.legendControl.Legend = tempLegend;
                    // The call order matters: each helper receives the flags of those before it
                    // and re-positions every legend already shown, so the final layout comes from
                    // the last helper that shows its own legend. Pie runs before dot, and
                    // LoadPieThemeLegend collapses the dot-density control, which
                    // LoadDotThemeLegend then refills if its image exists.
                    rangeThemeLegend = LoadRangeThemeLegend(rangeThemeLegendLayer);
                    overlayThemeLegend = LoadOverlayThemeLegend(rangeThemeLegend, overlayThemeLegendLayer);
                    pieThemeLegend = LoadPieThemeLegend(rangeThemeLegend, overlayThemeLegend, pieThemeLegendLayer);
                    dotThemeLegend = LoadDotThemeLegend(rangeThemeLegend, pieThemeLegend, overlayThemeLegend, dotThemeLegendLayer);
                    // With no theme legend shown, the main legend control moves directly under the
                    // title. Only that one placement depends on this test; the branch-map block
                    // below runs in every case.
                    if (!rangeThemeLegend && !pieThemeLegend && !dotThemeLegend && !overlayThemeLegend)
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    ////New Assessment Area and Multi-hold discriposition branch legends
                    if ((LANVARIO.Map.Manager.ThemeManager.Instance.BranchMappingTheme != null) || (LANVARIO.Map.Manager.ThemeManager.Instance.colorByValue == "Default"))
                    {
                        // A branch legend is built when a branch mapping theme exists or
                        // colorByValue is exactly "Default" (ordinal, case-sensitive comparison).
                        // It is placed directly under the main legend control.
                        this._legendManager.CreateBranchMapLegend(this.lanvarioLegendBranchMap, this.legendControl.Legend);
                        this.lanvarioLegendBranchMap.Location = new System.Drawing.Point(this.lanvarioLegendControl.Location.X, this.lanvarioLegendControl.Location.Y + this.lanvarioLegendControl.Height);
                    }
                    else
                        this.CleanLegends(this.lanvarioLegendBranchMap);

                    // The graduated branch legend is stacked under the branch-map control. If that
                    // control was cleaned above, it sits at (-1,-1) with height 0, so this legend
                    // also lands at (-1,-1).
                    if (LANVARIO.Map.Manager.ThemeManager.Instance.BranchMappingRangedTheme != null)
                    {
                        this._legendManager.CreateBranchGraduatedMapLegend(this.lanvarioLegendBranchGraduatedMap, this.legendControl.Legend);
                        this.lanvarioLegendBranchGraduatedMap.Location = new System.Drawing.Point(this.lanvarioLegendBranchMap.Location.X, this.lanvarioLegendBranchMap.Location.Y + this.lanvarioLegendBranchMap.Height);
                    }
                    else
                        this.CleanLegends(this.lanvarioLegendBranchGraduatedMap);
                }
                // Every legend control is updated and repainted, including the ones cleaned above,
                // so emptied controls redraw as empty. This also runs when tempLegend was null.
                this.lanvarioLegendPieChart.Update();
                this.lanvarioLegendPieChart.Refresh();
                this.lanvarioLegendRangeTheme.Update();
                this.lanvarioLegendRangeTheme.Refresh();
                this.lanvarioLegendControl.Update();
                this.lanvarioLegendControl.Refresh();
                this.lanvarioLegendDotDenstiy.Update();
                this.lanvarioLegendDotDenstiy.Refresh();
                this.lanvarioOverlayLegendControl.Update();
                this.lanvarioOverlayLegendControl.Refresh();
                this.lanvarioLegendBranchMap.Update();
                this.lanvarioLegendBranchMap.Refresh();
                this.lanvarioLegendBranchGraduatedMap.Update();
                this.lanvarioLegendBranchGraduatedMap.Refresh();
            }
            catch (System.Exception ex)
            {
                // Errors go through the Enterprise Library policy named "ExceptionPolicy" and are
                // then shown in a message box, so a legend failure does not propagate to the
                // caller.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                System.Windows.Forms.MessageBox.Show("Legend Exception: " + ex.Message);
            }
            finally
            {
                // Runs whether or not the body threw; the dictionary it returns is not used here.
                LANVARIO.Map.Manager.ThemeManager.Instance.SwapLayerIndexOnMap();
            }
        }
        /// <summary>
        /// This function is used to Load RangeThemeLegend
        /// </summary>
        /// <returns>returns the flag range theme legend</returns>
        private bool LoadRangeThemeLegend(bool rangeThemeLegendLayer)
        {
            //Check the range theme legend 
            if (LANVARIO.Map.Manager.ThemeManager.Instance.GetTheme != null && rangeThemeLegendLayer)
            {
                // Reached only when a range theme exists and its layer is on the map; the
                // background is set before ShowLegend fills the control.
                this.lanvarioLegendRangeTheme.BackColor = System.Drawing.Color.White;
                // ShowLegend reports whether the range legend has anything to show, and in this
                // branch that result is the method's return value.
                bool rangeThemeLegend = this.ShowLegend(this.lanvarioLegendRangeTheme);
                if (rangeThemeLegend)
                {
                    // The range legend starts right under the title, its link label 5 px to the
                    // right and 4 px below it, and the main legend control 4 px below the label.
                    // With the title at (10,20) and height 15, the range control goes to (10,35).
                    // With a height of 100 the label goes to (15,139), and with a label height of
                    // 13 the main control goes to (15,156).
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height + 4);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height + 4);
                }
                else
                {
                    // Nothing to show: the range control collapses and the main legend control
                    // takes the top slot under the title.
                    this.CleanLegends(this.lanvarioLegendRangeTheme);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                }
                return rangeThemeLegend;
            }
            else
            {
                // Without a range theme or layer, the range control is collapsed and any range
                // frames left in the MapInfo legend are dropped.
                this.CleanLegends(this.lanvarioLegendRangeTheme);

                // The loop runs from the last frame down to index 0, so removing a frame does not
                // shift the indices still to be visited; with three frames it checks indices 2, 1
                // and 0. A frame matching either alias is removed, by reference or by index.
                for (int count = this.legendControl.Legend.Frames.Count - 1; count >= 0; count--)
                {
                    if (this.legendControl.Legend.Frames[count].Alias == "Range_Legend_Alias")
                        this.legendControl.Legend.Frames.Remove(this.legendControl.Legend.Frames[count]);

                    else if (this.legendControl.Legend.Frames[count].Alias == "RangeLegend_Alias")
                        this.legendControl.Legend.Frames.RemoveAt(count);
                }
                return false;
            }
        }

        /// <summary>
        /// This function is used to Load OverlayThemeLegend
        /// </summary>
        /// <returns>returns the flag overlay theme legend</returns>
        private bool LoadOverlayThemeLegend(bool rangeThemeLegend, bool overlayThemeLegendLayer)
        {
            // Reached only when an overlay theme exists and its layer is on the map. Otherwise the
            // overlay control is collapsed and its frames are removed.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.GetThemeOverlayTheme != null && overlayThemeLegendLayer)
            {
                // CreateOverlayLegend fills the overlay control from the MapInfo legend and
                // reports whether it produced a legend; that result is returned below.
                bool overlayThemeLegend = this._legendManager.CreateOverlayLegend(this.lanvarioOverlayLegendControl, this.legendControl.Legend);
                this.lanvarioOverlayLegendControl.BackColor = System.Drawing.Color.White;
                // These branches also re-place the range legend, replacing the layout set by
                // LoadRangeThemeLegend. Here each link label sits directly below its legend and
                // the next control directly below the label, without the 4-pixel gaps used there.
                if (rangeThemeLegend && overlayThemeLegend)
                {
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                }
                else if (rangeThemeLegend && !overlayThemeLegend)
                {
                    // Range legend without an overlay legend: only the range legend and its label
                    // stay above the main control.
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                }
                else if (!rangeThemeLegend && overlayThemeLegend)
                {
                    // Overlay legend without a range legend: the overlay control takes the top
                    // slot under the title.
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                }
                else
                {
                    // Neither legend is shown: the range-theme control is collapsed and the main
                    // legend control goes directly under the title.
                    this.CleanLegends(this.lanvarioLegendRangeTheme);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                }
                return overlayThemeLegend;
            }
            else
            {
                // Frames are removed walking backwards, for the same reason as in
                // LoadRangeThemeLegend; here the overlay aliases are matched.
                this.CleanLegends(this.lanvarioOverlayLegendControl);
                for (int count = this.legendControl.Legend.Frames.Count - 1; count >= 0; count--)
                {
                    if (this.legendControl.Legend.Frames[count].Alias == "RangeOverlay_Legend_Alias")
                        this.legendControl.Legend.Frames.Remove(this.legendControl.Legend.Frames[count]);

                    else if (this.legendControl.Legend.Frames[count].Alias == "LegendFrame1")
                        this.legendControl.Legend.Frames.Remove(this.legendControl.Legend.Frames[count]);
                }
                return false;
            }
        }

        /// <summary>
        /// This function is used to Load DotThemeLegend
        /// </summary>
        /// <returns>returns the flag dot theme legend</returns>
        private bool LoadDotThemeLegend(bool rangeThemeLegend, bool pieThemeLegend, bool overlayThemeLegend, bool dotThemeLegendLayer)
        {
            bool dotThemeLegend;
            // The dot-density image is built whenever the MapInfo legend exists, before the layer
            // flag is checked. A null Legend gives a null image, and the dot control is collapsed.
            System.Drawing.Image legendImg = (this.legendControl.Legend != null) ? this._legendManager.CreateDotDensityThemeLegends(this.legendControl.Legend, null) : null;
            if (legendImg != null && dotThemeLegendLayer)
            {
                // The control is cleared before the add, so repeated calls leave exactly one item:
                // the image with empty text.
                this.lanvarioLegendDotDenstiy.BackColor = System.Drawing.Color.White;
                this.lanvarioLegendDotDenstiy.Clear();
                this.lanvarioLegendDotDenstiy.Add(new LANVARIO.Map.Controls.LanvarioSideLegendItem(legendImg, string.Empty));
                dotThemeLegend = true;
                // Eight cases cover every combination of the three earlier flags. Each stacks the
                // visible legends in the fixed order range, overlay, pie, dot, then the main
                // legend control. Each link label sits 5 px right of its legend and directly below
                // it; only the pie label adds a 5-pixel gap.
                if (rangeThemeLegend && pieThemeLegend && overlayThemeLegend)
                {
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    // X drifts 5 px right per label: with the title at X=10, range sits at 10,
                    // overlay at 15, pie at 20, dot at 25 and the main control at 30.
                    this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                    this.lnkLblPieTheme.Visible = true;
                    this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    //LANVARIO default theme
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (rangeThemeLegend && pieThemeLegend && !overlayThemeLegend)
                {
                    // Range and pie without overlay: the overlay link label is hidden explicitly,
                    // and the pie legend follows the range label directly.
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                    this.lnkLblOverlayTheme.Visible = false;
                    this.lnkLblPieTheme.Visible = true;
                    this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (rangeThemeLegend && !pieThemeLegend && overlayThemeLegend)
                {
                    // Range and overlay without pie: the dot legend follows the overlay link label
                    // directly.
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (!rangeThemeLegend && pieThemeLegend && overlayThemeLegend)
                {
                    // Overlay and pie without range: the overlay control takes the top slot under
                    // the title.
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                    this.lnkLblPieTheme.Visible = true;
                    this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (rangeThemeLegend && !pieThemeLegend && !overlayThemeLegend)
                {
                    // Range only before dot: the dot legend follows the range link label.
                    this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblRangeTheme.Visible = true;
                    this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (!rangeThemeLegend && pieThemeLegend && !overlayThemeLegend)
                {
                    // Pie only before dot: the pie control takes the top slot and the dot legend
                    // follows its label.
                    this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblPieTheme.Visible = true;
                    this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else if (!rangeThemeLegend && !pieThemeLegend && overlayThemeLegend)
                {
                    // Overlay only before dot: the dot legend follows the overlay link label.
                    this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblOverlayTheme.Visible = true;
                    this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                }
                else
                {
                    // No earlier legend is shown: the dot-density legend takes the top slot under
                    // the title.
                    this.lanvarioLegendDotDenstiy.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                    this.lnkLblDotTheme.Visible = true;
                    this.lnkLblDotTheme.Location = new System.Drawing.Point(this.lanvarioLegendDotDenstiy.Location.X + 5, this.lanvarioLegendDotDenstiy.Location.Y + this.lanvarioLegendDotDenstiy.Height);
                    this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblDotTheme.Location.X, this.lnkLblDotTheme.Location.Y + this.lnkLblDotTheme.Height);
                    dotThemeLegend = true;
                }
                return dotThemeLegend;
            }
            else
            {
                // No image or no dot layer: the dot control is collapsed and false is returned.
                this.CleanLegends(this.lanvarioLegendDotDenstiy);
                return false;
            }
        }

        /// <summary>
        /// This function is used to Load PieThemeLegend
        /// </summary>
        /// <returns>returns the flag pie theme legend</returns>
        private bool LoadPieThemeLegend(bool rangeThemeLegend, bool overlayThemeLegend, bool pieThemeLegendLayer)
        {
            // Reached only when a pie theme exists and its layer is on the map.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.GetPieTheme != null && pieThemeLegendLayer)
            {
                this.lanvarioLegendPieChart.BackColor = System.Drawing.Color.White;
                // Cleared first, so the items added below replace those from an earlier call
                // instead of adding to them.
                this.lanvarioLegendPieChart.Clear();
                // Each image in the returned list becomes one side-legend item with empty text.
                System.Collections.Generic.List<System.Drawing.Image> legendImg = this._legendManager.CreatePieThemeLegends(this.legendControl.Legend, null);
                // An empty list counts as no pie legend, and the method takes the collapse path.
                if (legendImg.Count > 0)
                {
                    foreach (System.Drawing.Image image in legendImg)
                    {
                        this.lanvarioLegendPieChart.Add(new LANVARIO.Map.Controls.LanvarioSideLegendItem(image, string.Empty));
                    }
                    // Same stacking rules as the overlay helper, extended with the pie control
                    // after the range and overlay legends. The pie link label sits 5 px below the
                    // chart rather than directly below it; for example, a chart at Y=200 with
                    // height 80 puts its label at Y=285.
                    if (rangeThemeLegend && overlayThemeLegend)
                    {
                        this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                        this.lnkLblRangeTheme.Visible = true;
                        this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);
                        this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                        this.lnkLblOverlayTheme.Visible = true;
                        this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                        this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                        this.lnkLblPieTheme.Visible = true;
                        this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                        this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    }
                    else if (rangeThemeLegend && !overlayThemeLegend)
                    {
                        this.lanvarioLegendRangeTheme.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                        this.lnkLblRangeTheme.Visible = true;
                        this.lnkLblRangeTheme.Location = new System.Drawing.Point(this.lanvarioLegendRangeTheme.Location.X + 5, this.lanvarioLegendRangeTheme.Location.Y + this.lanvarioLegendRangeTheme.Height);

                        this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblRangeTheme.Location.X, this.lnkLblRangeTheme.Location.Y + this.lnkLblRangeTheme.Height);
                        this.lnkLblPieTheme.Visible = true;
                        this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                        this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    }
                    else if (!rangeThemeLegend && overlayThemeLegend)
                    {
                        this.lanvarioOverlayLegendControl.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                        this.lnkLblOverlayTheme.Visible = true;
                        this.lnkLblOverlayTheme.Location = new System.Drawing.Point(this.lanvarioOverlayLegendControl.Location.X + 5, this.lanvarioOverlayLegendControl.Location.Y + this.lanvarioOverlayLegendControl.Height);
                        this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lnkLblOverlayTheme.Location.X, this.lnkLblOverlayTheme.Location.Y + this.lnkLblOverlayTheme.Height);
                        this.lnkLblPieTheme.Visible = true;
                        this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                        this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    }
                    else
                    {
                        // Neither range nor overlay is shown: the pie legend takes the top slot
                        // under the title.
                        this.lanvarioLegendPieChart.Location = new System.Drawing.Point(this.lbllegendTitle.Location.X, this.lbllegendTitle.Location.Y + this.lbllegendTitle.Height);
                        this.lnkLblPieTheme.Visible = true;
                        this.lnkLblPieTheme.Location = new System.Drawing.Point(this.lanvarioLegendPieChart.Location.X + 5, this.lanvarioLegendPieChart.Location.Y + this.lanvarioLegendPieChart.Height + 5);
                        this.lanvarioLegendControl.Location = new System.Drawing.Point(this.lnkLblPieTheme.Location.X, this.lnkLblPieTheme.Location.Y + this.lnkLblPieTheme.Height);
                    }
                    bool pieThemeLegend = true;
                    // The dot-density control is collapsed even when a pie legend is shown.
                    // LoadDotThemeLegend, called next in LoadLegend, refills and re-places it if
                    // its image exists.
                    this.CleanLegends(this.lanvarioLegendDotDenstiy);
                    return pieThemeLegend;
                }
                else
                {
                    bool pieThemeLegend = false;
                    // No pie images: both the pie and dot-density controls collapse.
                    this.CleanLegends(this.lanvarioLegendPieChart);
                    this.CleanLegends(this.lanvarioLegendDotDenstiy);
                    return pieThemeLegend;
                }

            }
            else
            {
                // No pie theme or no pie layer: the same collapse of the pie and dot-density
                // controls.
                this.CleanLegends(this.lanvarioLegendPieChart);
                this.CleanLegends(this.lanvarioLegendDotDenstiy);
                return false;
            }
        }

        //Raise an event to show legend on exported image

        public void ShowLegendOnMapChanged(bool showLegend)
        {
            // Wraps the flag in event args and passes them to OnShowLegendOnMap.
            LANVARIO.Map.Events.ShowLegendOnMapEventArgs e = new LANVARIO.Map.Events.ShowLegendOnMapEventArgs();
            e.ShowLegendOnMap = showLegend;
            this.OnShowLegendOnMap(e);
        }

        /// <summary>
        /// Empties the control, parks it at (-1,-1) and sets its height to 0. A control placed
        /// below it using Y plus Height then gets no extra space; for example, a legend stacked
        /// under a cleaned one lands at Y = -1 + 0 = -1.
        /// </summary>
        public void CleanLegends(LANVARIO.Map.Controls.LANVARIOLegendControl legendControl)
        {
            legendControl.Clear();
            legendControl.Location = new System.Drawing.Point(-1, -1);
            legendControl.Height = 0;
        }
        /// <summary>
        /// Same collapse for the side-legend controls (pie chart and dot density), which hold image
        /// items.
        /// </summary>
        public void CleanLegends(LANVARIO.Map.Controls.LanvarioSideLegendControl legendControl)
        {
            legendControl.Clear();
            legendControl.Location = new System.Drawing.Point(-1, -1);
            legendControl.Height = 0;
        }

        /// <summary>
        /// To shows Map Layer Preferences
        /// </summary>
        public void Preferences()
        {
            // Errors here are handled by the exception policy only; no message box is shown.
            try
            {
                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                // ShowDialog is modal and blocks until the preferences dialog closes.
                this._layerPreferences.ShowDialog();
            }
            catch (System.Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// To shows Custom Traveller Polygon's custom coordinate
        /// </summary>
        public void CustomCoordinates()
        {
            // There is no try block here, so an exception from the dialog reaches the caller.
            Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
            // The dialog is shown only when the theme manager holds one; otherwise the call only
            // logs.
            if (LANVARIO.Map.Manager.ThemeManager.Instance._customCoordinate != null) LANVARIO.Map.Manager.ThemeManager.Instance._customCoordinate.ShowDialog();
        }




		#endregion
        /// <summary>
        /// To shows Map Activity Year Change
        /// </summary>
        public void ActivityYearChange()
        {
            try
            {
                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));
                // InitDefaultSetting runs before DefaultLar, DefaultCensusYear and
                // DefaultActivityYear are read below.
                InitDefaultSetting();
                // Premium map controls are shown or hidden from the current user's license flag.
                MapToolControl.ShowHidePMMControls(CurrentUser.IsPremimumMapLicensned);
                this.mapConfigSettingForm1.CensusYear = this.DefaultLar.CensusYear;
                // The refresh path follows the DataFileDisplay string, compared exactly against
                // three radio-button names. Any other value skips the map refresh, but the steps
                // after it still run.
                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCurrentFile")
                {
                    this.CurrentFileAreaRefreshMap(this.DefaultCensusYear, this.DefaultActivityYear);
                }
                else if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
                {
                    this.AssessmenteAreaRefreshMap(this.DefaultCensusYear, this.DefaultActivityYear);
                }
                else if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCustomArea")
                {
                    this.CustomAreaRefreshMap(this.DefaultCensusYear, this.DefaultActivityYear);
                }

                SetCurrentLARFilterText();

                // The time-scale steps run only when pmmTimeScaleMaps exists; controls are enabled
                // before its date field list is filled.
                if (pmmTimeScaleMaps != null)
                {
                    this.EnableDisableControls(true);
                    pmmTimeScaleMaps.FillTimeScaleDateFieldList(false);
                }

                LANVARIO.Map.Controls.CustomLabelHelper.Instance.ShowLabelToolTip();
                // The legend is rebuilt last, after the map refresh, the filter text and the
                // tooltip.
                RefreshLoadLegend();
            }
            catch (System.Exception ex)
            {
                // Failures are logged through the exception policy and shown in a message box, so
                // the year change does not propagate an exception.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                System.Windows.Forms.MessageBox.Show("Activity Year Changed Map Exception: " + ex.Message);
            }
         }


        
    }


}//end of namespace
