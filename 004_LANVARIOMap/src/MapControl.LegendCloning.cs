/*
 * Builds the range-theme legend as an image, then restacks the side-legend panels around the map.
 * ShowLegend turns the current ranged theme's bin list into custom legend rows. It swaps any
 * earlier range frame in legendControl's legend for the new frame and draws that frame into a
 * bitmap on the given side-legend control. When isLegendOnMap is set, its finally block runs
 * CloneLegend. CloneLegend rebuilds the legend and calls the range, overlay, pie and dot helpers
 * in that order, each getting the earlier helpers' results, so panels stack from the map's
 * top-left on first layout or go back to saved locations later. ReloadMap asks the user whether to
 * reset the map after area changes.
 */
namespace LANVARIO.Map
{
    using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
    using Microsoft.Practices.EnterpriseLibrary.Logging;
    using LANVARIO.Map.Controls;
    using LANVARIO.Map.Entities;
    using LANVARIO.Map.Manager;
    using MapInfo.Mapping.Thematics;
    using LANVARIO.Map.View;
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Reflection;
    using System.Windows.Forms;

    public partial class MapControl : UserControl
    {
        /// <summary>
        /// True only while CloneRangeThemeLegend is inside its call to ShowLegend; ShowLegend's
        /// finally block reads it so that the nested call does not run CloneLegend a second time.
        /// </summary>
        private bool isCloningRangeLegend;
        /// <summary>
        /// Returns true only when at least one legend row was built and drawn into the target
        /// control. It returns false when the theme, theme layer or range frame settings are
        /// missing, when no rows result, or when an exception reaches the outer catch.
        /// </summary>
        public bool ShowLegend(LanvarioSideLegendControl lanvarioLegendTheme)
        {
            MapInfo.Mapping.Legends.CustomLegendFrameRow tempLegendFrame = null;
            // All three ThemeManager members are used below without further null checks. This
            // early return leaves the target control's current contents in place, because Clear
            // has not yet run.
            if ((ThemeManager.Instance.GetTheme == null || ThemeManager.Instance.ApplyThemeLayer == null) || ThemeManager.Instance.RangeThemeFrame == null)
            {
                return false;
            }
            try
            {
                // The target is cleared before any rows are built, so every path past this point
                // that returns false leaves the control empty.
                lanvarioLegendTheme.Clear();
                List<MapInfo.Mapping.Legends.CustomLegendFrameRow> customLegendFrameList = new List<MapInfo.Mapping.Legends.CustomLegendFrameRow>();
                List<string> list = new List<string>();
                // Each returned string is a pipe-delimited row that the loop below splits into
                // display text, a numeric field and a bin index.
                list = ThemeListItem(true, ThemeManager.Instance.GetTheme);

                //reverse the data if sorted in desending order
                if (!(ThemeManager.Instance.RangeThemeFrame.Assending))
                {
                    // ThemeListItem's order is flipped when the range frame is not ascending, so
                    // the rows come out in reverse.
                    list.Reverse();
                }
                // An exception while building rows is handled here and execution goes on. Rows
                // already collected are still turned into a frame below.
                try
                {
                    MapInfo.Mapping.FeatureLayer fl;
                    // The bin rows are added only when the named theme layer exists, is visible
                    // and does not have the excluded alias. The All Others row below is checked
                    // separately, so it can appear without any bin rows.
                    fl = this.Map.Map.Layers["LANVARIOThemeLayer"] as MapInfo.Mapping.FeatureLayer;
                    if ((fl != null) && fl.IsVisible && fl.Alias != "User Defined Features")
                    {
                        foreach (string row in list)
                        {
                            // Worked example: "10 - 20|5|1" splits into text "10 - 20", a second
                            // field parsed as the double 5, and bin index 1.
                            string[] colms = row.Split('|');
                            if (colms.Length != 0)
                            {
                                // A row whose second field parses below zero is dropped, unless
                                // the ranged theme allows empty ranges. A field that will not
                                // parse throws, and the inner catch handles it.
                                if ((ThemeManager.Instance.GetTheme as MapInfo.Mapping.Thematics.RangedTheme).AllowEmptyRanges || Convert.ToDouble(colms[1]) >= 0)
                                {
                                    // The row's swatch is a composite style built from the area
                                    // style of the bin picked by the third field. The empty label
                                    // passed here is replaced with the row text on the next line.
                                    tempLegendFrame = new MapInfo.Mapping.Legends.CustomLegendFrameRow(new MapInfo.Styles.CompositeStyle(ThemeManager.Instance.GetTheme.Bins[Convert.ToInt32(colms[2])].Style.AreaStyle), "");
                                    tempLegendFrame.Text = colms[0];
                                    customLegendFrameList.Add(tempLegendFrame);
                                }
                            }
                        }
                    }
                    // The All Others row is added last, after every bin row, and only when that
                    // bin holds at least one record.
                    if (ThemeManager.Instance.GetTheme.AllOthersBin.RecordCount > 0)
                    {
                        tempLegendFrame = new MapInfo.Mapping.Legends.CustomLegendFrameRow(new MapInfo.Styles.CompositeStyle(ThemeManager.Instance.GetTheme.AllOthersBin.Style.AreaStyle), "");
                        if (ThemeManager.Instance.RangeThemeFrame.ShowRangeCount)
                        {
                            // Worked example: with ShowRangeCount on and 7 records in the bin, the
                            // label becomes "All Others   (7)". Without the count it keeps the
                            // same trailing spaces.
                            tempLegendFrame.Text = "All Others   (" + ThemeManager.Instance.GetTheme.AllOthersBin.RecordCount.ToString() + ")";
                        }
                        else
                        {
                            tempLegendFrame.Text = "All Others   ";
                        }
                        customLegendFrameList.Add(tempLegendFrame);
                    }
                }
                catch(Exception ex)
                {
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
                if (customLegendFrameList.Count > 0)
                {
                    // The alias given here is one of the two aliases the removal loop below
                    // matches. That is how a later call finds and replaces this frame.
                    MapInfo.Mapping.Legends.LegendFrame legendFrame = MapInfo.Mapping.Legends.LegendFrameFactory.CreateCustomLegendFrame("Range rangedTheme", "Range_Legend_Alias", customLegendFrameList.ToArray());
                    #region *** Remove Previous Range Legend From Legend ***
                    // The loop walks backward so that RemoveAt does not shift frames that have not
                    // been checked yet. It removes frames with either of the two range aliases.
                    for (int i = this.legendControl.Legend.Frames.Count - 1; i >= 0; i--)
                    {
                        if (legendControl.Legend.Frames[i].Alias == "Range_Legend_Alias")
                        {
                            legendControl.Legend.Frames.RemoveAt(i);
                        }
                        else if (legendControl.Legend.Frames[i].Alias == "RangeLegend_Alias")
                        {
                            legendControl.Legend.Frames.RemoveAt(i);
                        }
                    }
                    #endregion *** Remove Previous Range Legend From Legend ***
                    // Inserting at index Count adds the new frame at the end of the frame list.
                    legendControl.Legend.Frames.Insert(legendControl.Legend.Frames.Count, legendFrame);
                    #region --- Set Legend Frame Values ---
                    // Title, styles and border are copied from the range frame settings before the
                    // bitmap is sized. The frame's Width and Height read below are taken after
                    // these settings are applied.
                    legendFrame.Title = ThemeManager.Instance.RangeThemeFrame.Title;
                    legendFrame.SubTitle = ThemeManager.Instance.RangeThemeFrame.SubTitle;
                    legendFrame.TitleStyle = ThemeManager.Instance.RangeThemeFrame.TitleStyle;
                    legendFrame.SubTitleStyle = ThemeManager.Instance.RangeThemeFrame.SubTitleStyle;
                    legendFrame.RowTextStyle = ThemeManager.Instance.RangeThemeFrame.RowTextStyle;
                    legendFrame.Border = ThemeManager.Instance.RangeThemeFrame.Border;
                    legendFrame.BorderLineStyle = ThemeManager.Instance.RangeThemeFrame.BorderStyle;
                    #endregion --- Set Legend Frame Values ---

                    Point locationControl = new Point(0, 0);
                    // The bitmap matches the frame's own size; a 200 by 150 frame gives a 200 by
                    // 150 image. The frame is then drawn at the origin of a rectangle of the same
                    // size.
                    Image img = new System.Drawing.Bitmap(legendFrame.Width, legendFrame.Height);
                    Graphics graphics = System.Drawing.Graphics.FromImage(img);
                    Rectangle rectangle;
                    rectangle = new System.Drawing.Rectangle();
                    rectangle.Width = legendFrame.Width;
                    rectangle.Height = legendFrame.Height;
                    legendFrame.Draw(graphics, rectangle, locationControl);
                    // The rendered bitmap is the only item in the target control, which was
                    // cleared above.
                    lanvarioLegendTheme.Add(new LanvarioSideLegendItem(img, string.Empty));
                    this.Update();
                    return true;
                }
                else
                {
                    this.Update();
                    return false;
                }
            }
            catch (Exception ex)
            {
                // Any failure outside the inner row-building block is handled by the exception
                // policy, and the method reports false.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                return false;
            }
            finally
            {
                // This runs after every path inside the try, including handled exceptions.
                // CloneLegend reaches ShowLegend again through CloneRangeThemeLegend, so
                // that re-entry does not clone the legend again.
                if (isLegendOnMap && !isCloningRangeLegend)
                {
                    CloneLegend();
                }
            }
        }

        /// <summary>
        /// Rebuilds the legend and lays out the range, overlay, pie, dot, main and branch legend
        /// panels. Any exception is handled by the exception policy and also shown to the user in a
        /// message box.
        /// </summary>
        private void CloneLegend()
        {
            try
            {
                // Logs the declaring type and the method signature on each call.
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodInfo.GetCurrentMethod()));
                bool isRangeThemeLegendLayer = false;
                bool isOverlayThemeLegendLayer = false;
                bool isPieThemeLegendLayer = false;
                bool isDotThemeLegendLayer = false;
                bool isRangeLayerOnMap = false;
                bool isPieLayerOnMap = false;
                bool isDotLayerOnMap = false;
                // A missing key counts as not on the map. A null dictionary leaves all three flags
                // false, so each clone helper takes its clearing path.
                Dictionary<string, bool> layerIndex1 = ThemeManager.Instance.SwapLayerIndexOnMap();
                if (layerIndex1 != null)
                {
                    isRangeLayerOnMap = layerIndex1.ContainsKey("LANVARIOThemeLayer") ? layerIndex1["LANVARIOThemeLayer"] : false;
                    isPieLayerOnMap = layerIndex1.ContainsKey("PieTheme") ? layerIndex1["PieTheme"] : false;
                    isDotLayerOnMap = layerIndex1.ContainsKey("LANVARIOTempDotDensityLayer") ? layerIndex1["LANVARIOTempDotDensityLayer"] : false;
                }

                this._legendManager.CreateLegend(this.legendControl.Legend, this.map_LANVARIOLegend);
                
                // The legend control is bound to the current map before the legend whose result is
                // kept is created.
                legendControl.Map = this.Map.Map;
                MapInfo.Mapping.Legends.Legend cloneLegends = _legendManager.CreateLegend(this.legendControl.Legend, this.map_LANVARIOLegend);
                // Every saved location starts at the map's top-left. These defaults apply only
                // during the first layout; after that the current panel positions replace them.
                locationOfLANVARIOLegend = new Point(this.Map.Location.X, this.Map.Location.Y);
                locationOfmap_LANVARIOLegendRangeTheme = new Point(this.Map.Location.X, this.Map.Location.Y);
                locationOfLANVARIOLegendRangeOverlayTheme = new Point(this.Map.Location.X, this.Map.Location.Y);
                locationOfLANVARIOLegendPieTheme = new Point(this.Map.Location.X, this.Map.Location.Y);
                locationOfLegendDotDenstiyTheme = new Point(this.Map.Location.X, this.Map.Location.Y);

                // After the first layout, the panels' current positions are saved so the clone
                // helpers can put each panel back where it was instead of restacking.
                if (isFirstTimeSetLayoutForLegend == false)
                {
                    locationOfLANVARIOLegend = map_LANVARIOLegend.Location;
                    locationOfmap_LANVARIOLegendRangeTheme = map_LANVARIOLegendRangeTheme.Location;
                    locationOfLANVARIOLegendRangeOverlayTheme = map_LANVARIOLegendOverlayTheme.Location;
                    locationOfLANVARIOLegendPieTheme = map_LANVARIOLegendPieTheme.Location;
                    locationOfLegendDotDenstiyTheme = map_LANVARIOLegendDotDenstiyTheme.Location;
                }
                // A null legend skips all theme and branch layout, but the refreshes below still
                // run.
                if (cloneLegends != null)
                {
                    // The helpers must run in this order. Each one receives the results of the
                    // ones before it and uses them to choose its stacking case.
                    legendControl.Legend = cloneLegends;
                    isRangeThemeLegendLayer = CloneRangeThemeLegend(isRangeLayerOnMap);
                    isOverlayThemeLegendLayer = CloneOverlayThemeLegend(isRangeThemeLegendLayer, isRangeLayerOnMap);
                    isPieThemeLegendLayer = ClonePieThemeLegend(isRangeThemeLegendLayer, isOverlayThemeLegendLayer, isPieLayerOnMap);
                    isDotThemeLegendLayer = CloneDotThemeLegend(isRangeThemeLegendLayer, isOverlayThemeLegendLayer, isPieThemeLegendLayer, isDotLayerOnMap);
                    // When no theme legend was shown, the main legend sits 2 pixels below the
                    // map's top edge.
                    if ((isRangeThemeLegendLayer == false && isPieThemeLegendLayer == false && isDotThemeLegendLayer == false) && isOverlayThemeLegendLayer == false)
                    {
                        map_LANVARIOLegend.Location = new Point(this.Map.Location.X, this.Map.Location.Y + 2); ;
                    }

                    //Branch Theme
                    if (ThemeManager.Instance.BranchMappingTheme != null || ThemeManager.Instance.colorByValue == "Default")
                    {
                        this._legendManager.CreateBranchMapLegend(this.map_LANVARIOLegendBranchMapTheme, this.legendControl.Legend);
                        this.map_LANVARIOLegendBranchMapTheme.Location = new Point(this.map_LANVARIOLegend.Location.X, this.map_LANVARIOLegend.Location.Y + this.map_LANVARIOLegend.Height);
                        
                    }
                    else
                    {
                        this.CleanLegends(this.map_LANVARIOLegendBranchMapTheme);
                    }
                    //Branch Graduated Theme
                    if (ThemeManager.Instance.BranchMappingRangedTheme != null)
                    {
                        // The graduated branch legend is placed under the branch panel's current
                        // location and height, whether or not that panel was just cleaned.
                        this._legendManager.CreateBranchGraduatedMapLegend(this.map_LANVARIOLegendBranchGraduatedMapTheme, this.legendControl.Legend);
                        this.map_LANVARIOLegendBranchGraduatedMapTheme.Location = new Point(this.map_LANVARIOLegendBranchMapTheme.Location.X, this.map_LANVARIOLegendBranchMapTheme.Location.Y + this.map_LANVARIOLegendBranchMapTheme.Height);
                    }
                    else
                    {
                        this.CleanLegends(this.map_LANVARIOLegendBranchGraduatedMapTheme);
                    }
                }
                
                // Each panel is updated and then refreshed so that its new contents and location
                // are repainted at once.
                map_LANVARIOLegendPieTheme.Update();
                map_LANVARIOLegendPieTheme.Refresh();

                map_LANVARIOLegendRangeTheme.Update();
                map_LANVARIOLegendRangeTheme.Refresh();

                map_LANVARIOLegend.Update();
                map_LANVARIOLegend.Refresh();

                map_LANVARIOLegendDotDenstiyTheme.Update();
                map_LANVARIOLegendDotDenstiyTheme.Refresh();

                map_LANVARIOLegendOverlayTheme.Update();
                map_LANVARIOLegendOverlayTheme.Refresh();
                //reset first time initialization for clone
                isFirstTimeSetLayoutForLegend = false;
            }                 
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                // The error is shown to the user after the policy handles it.
                MessageBox.Show("Legend Exception: " + ex.Message);
            }
        }

        /// <summary>
        /// The parameter is whether the range theme layer is on the map. The method returns
        /// ShowLegend's result, or false when no theme exists or the layer is absent.
        /// </summary>
        private bool CloneRangeThemeLegend(bool rangeThemeLegendLayer)
        {
            bool result = false;
            if (ThemeManager.Instance.GetTheme != null & rangeThemeLegendLayer)
            {
                // The flag is set before ShowLegend runs and is reset in finally even if
                // ShowLegend throws. This stops ShowLegend's finally block from calling
                // CloneLegend again.
                isCloningRangeLegend = true;
                try
                {
                    result = ShowLegend(this.map_LANVARIOLegendRangeTheme);
                }
                finally
                {
                    isCloningRangeLegend = false;
                }
                // First layout: the range panel goes at the map's top-left and the main legend
                // directly below it. Example: a map at (10,20) and a range panel 120 high put the
                // main legend at (10,140).
                if (isFirstTimeSetLayoutForLegend)
                {
                    if (result)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);                        
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                    }
                    else
                    {
                        CleanLegends(map_LANVARIOLegendRangeTheme);
                        map_LANVARIOLegend.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                    }
                }
                else
                {
                    // After the first layout, the positions saved by CloneLegend are restored. The
                    // range panel is cleaned when ShowLegend produced nothing.
                    if (result)
                    {
                        map_LANVARIOLegendRangeTheme.Location = locationOfmap_LANVARIOLegendRangeTheme;
                        map_LANVARIOLegend.Location = locationOfLANVARIOLegend;
                    }
                    else
                    {
                        CleanLegends(map_LANVARIOLegendRangeTheme);
                        map_LANVARIOLegend.Location = locationOfLANVARIOLegend;
                    }
                }
            }
            else
            {
                // Without a theme or the layer, the range panel is emptied and every frame with
                // either range alias is removed, walking backward so indices stay valid.
                CleanLegends(map_LANVARIOLegendRangeTheme);
                for (int i = this.legendControl.Legend.Frames.Count - 1; i >= 0; i--)
                {
                    if (legendControl.Legend.Frames[i].Alias == "Range_Legend_Alias")
                    {
                        legendControl.Legend.Frames.Remove(legendControl.Legend.Frames[i]);
                    }
                    else if (legendControl.Legend.Frames[i].Alias == "RangeLegend_Alias")
                    {
                        legendControl.Legend.Frames.RemoveAt(i);
                    }
                }
            }
            // The pie, dot and overlay panels are always emptied here. The later helpers fill them
            // again when their themes apply.
            this.CleanLegends(this.map_LANVARIOLegendPieTheme);
            this.CleanLegends(this.map_LANVARIOLegendDotDenstiyTheme);
            this.CleanLegends(this.map_LANVARIOLegendOverlayTheme);
            return result;
        }


        /// <summary>
        /// The second argument is the range-layer flag from CloneLegend, so the overlay legend is
        /// built only when the range layer is on the map.
        /// </summary>
        private bool CloneOverlayThemeLegend(bool rangeThemeLegend, bool overlayThemeLegendLayer)
        {
            bool result = false;
            if (ThemeManager.Instance.GetThemeOverlayTheme != null & overlayThemeLegendLayer)
            {
                result = _legendManager.CreateOverlayLegend(this.map_LANVARIOLegendOverlayTheme, legendControl.Legend);
                //rearrage legends
                if (isFirstTimeSetLayoutForLegend)
                {
                    if (rangeThemeLegend & result)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendOverlayTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);

                    }
                    else if (rangeThemeLegend && !result)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                    }
                    else if (!rangeThemeLegend & result)
                    {
                        map_LANVARIOLegendOverlayTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);                        
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                    }
                    else
                    {
                        // With neither legend present, the range panel is cleaned and the main
                        // legend goes to the map's top-left.
                        CleanLegends(map_LANVARIOLegendRangeTheme);
                        map_LANVARIOLegend.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                    }
                }
                else
                {
                    // After the first layout, all five panels go back to the positions CloneLegend
                    // saved.
                    map_LANVARIOLegendRangeTheme.Location = locationOfmap_LANVARIOLegendRangeTheme;
                    map_LANVARIOLegendOverlayTheme.Location = locationOfLANVARIOLegendRangeOverlayTheme;
                    map_LANVARIOLegendPieTheme.Location = locationOfLANVARIOLegendPieTheme;
                    map_LANVARIOLegendDotDenstiyTheme.Location = locationOfLegendDotDenstiyTheme;
                    map_LANVARIOLegend.Location = locationOfLANVARIOLegend;
                }
            }
            else
            {
                // Without an overlay theme, or when the range layer is absent, the overlay panel
                // is emptied and the frames with either overlay alias are removed.
                CleanLegends(map_LANVARIOLegendOverlayTheme);
                for (int i = this.legendControl.Legend.Frames.Count - 1; i >= 0; i--)
                {
                    if (legendControl.Legend.Frames[i].Alias == "RangeOverlay_Legend_Alias")
                    {
                        legendControl.Legend.Frames.Remove(legendControl.Legend.Frames[i]);
                    }
                    else if (legendControl.Legend.Frames[i].Alias == "LegendFrame1")
                    {
                        legendControl.Legend.Frames.Remove(legendControl.Legend.Frames[i]);
                    }
                }
            }
            // The pie and dot panels are emptied so that the later helpers can rebuild them.
            this.CleanLegends(this.map_LANVARIOLegendPieTheme);
            this.CleanLegends(this.map_LANVARIOLegendDotDenstiyTheme);
            return result;
        }

        /// <summary>
        /// Returns true only when the pie theme exists, its layer is on the map and the legend
        /// manager returns at least one image.
        /// </summary>
        private bool ClonePieThemeLegend(bool rangeThemeLegend, bool overlayThemeLegend, bool pieThemeLegendLayer)
        {
            bool result = false;
            if (ThemeManager.Instance.GetPieTheme != null & pieThemeLegendLayer)
            {
                // The panel is cleared before the images are added, so repeated calls do not pile
                // up duplicate items.
                map_LANVARIOLegendPieTheme.Clear();
                List<Image> images = _legendManager.CreatePieThemeLegends(legendControl.Legend, map_LANVARIOLegendPieTheme);
                if (images.Count > 0)
                {
                    foreach (var item in images)
                    {
                        map_LANVARIOLegendPieTheme.Add(new LanvarioSideLegendItem(item, string.Empty));
                    }
                    if (isFirstTimeSetLayoutForLegend)
                    {
                        // Four cases stack the panels in the order range, overlay, pie, then the
                        // main legend. Example: map at (0,0) with range 100 and overlay 50 high
                        // puts pie at (0,150) and, with pie 80 high, the main legend at (0,230).
                        if (rangeThemeLegend & overlayThemeLegend)
                        {
                            map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                            map_LANVARIOLegendOverlayTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                            map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                            map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        }
                        else if (rangeThemeLegend && !overlayThemeLegend)
                        {
                            map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                            map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                            map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        }
                        else if (!rangeThemeLegend & overlayThemeLegend)
                        {
                            map_LANVARIOLegendOverlayTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                            map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                            map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        }
                        else
                        {
                            map_LANVARIOLegendPieTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                            map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        }
                    }
                    else
                    {
                        // After the first layout, the saved positions of all five panels are
                        // restored.
                        map_LANVARIOLegendRangeTheme.Location = locationOfmap_LANVARIOLegendRangeTheme;
                        map_LANVARIOLegendOverlayTheme.Location = locationOfLANVARIOLegendRangeOverlayTheme;
                        map_LANVARIOLegendPieTheme.Location = locationOfLANVARIOLegendPieTheme;
                        map_LANVARIOLegendDotDenstiyTheme.Location = locationOfLegendDotDenstiyTheme;
                        map_LANVARIOLegend.Location = locationOfLANVARIOLegend;
                    }
                    result = true;
                }
                else
                {
                    // An empty image list counts as no pie legend, and the panel is cleaned.
                    result = false;
                    CleanLegends(map_LANVARIOLegendPieTheme);
                }
            }
            else
            {
                CleanLegends(map_LANVARIOLegendPieTheme);
            }

            // The dot panel is emptied here so CloneDotThemeLegend starts from a blank panel.
            this.CleanLegends(this.map_LANVARIOLegendDotDenstiyTheme);
            return result;
        }

        /// <summary>
        /// Returns true only when a dot-density image is produced and the dot layer is on the map.
        /// </summary>
        private bool CloneDotThemeLegend(bool rangeThemeLegend, bool overlayThemeLegend, bool pieThemeLegend, bool dotThemeLegendLayer)
        {
            bool result = false;
            // The image is requested before the layer flag is checked, so the legend manager is
            // called on every pass.
            Image image = _legendManager.CreateDotDensityThemeLegends(legendControl.Legend, map_LANVARIOLegendDotDenstiyTheme);
            if (image != null & dotThemeLegendLayer)
            {
                result = true;
                map_LANVARIOLegendDotDenstiyTheme.Clear();
                map_LANVARIOLegendDotDenstiyTheme.Add(new LanvarioSideLegendItem(image, string.Empty));
                if (isFirstTimeSetLayoutForLegend)
                {
                    // Eight cases cover every mix of the range, pie and overlay flags. The present
                    // panels stack as range, overlay, pie, dot, and the main legend sits under the
                    // dot panel.
                    if (rangeThemeLegend & pieThemeLegend & overlayThemeLegend)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendOverlayTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                        map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (rangeThemeLegend & pieThemeLegend && !overlayThemeLegend)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (rangeThemeLegend && !pieThemeLegend && overlayThemeLegend)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendOverlayTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (!rangeThemeLegend && pieThemeLegend && overlayThemeLegend)
                    {
                        map_LANVARIOLegendOverlayTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendPieTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (rangeThemeLegend && !pieThemeLegend && !overlayThemeLegend)
                    {
                        map_LANVARIOLegendRangeTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendRangeTheme.Location.X, map_LANVARIOLegendRangeTheme.Location.Y + map_LANVARIOLegendRangeTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (!rangeThemeLegend && pieThemeLegend && !overlayThemeLegend)
                    {
                        map_LANVARIOLegendPieTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendPieTheme.Location.X, map_LANVARIOLegendPieTheme.Location.Y + map_LANVARIOLegendPieTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else if (!rangeThemeLegend && !pieThemeLegend && overlayThemeLegend)
                    {
                        map_LANVARIOLegendOverlayTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(map_LANVARIOLegendOverlayTheme.Location.X, map_LANVARIOLegendOverlayTheme.Location.Y + map_LANVARIOLegendOverlayTheme.Height);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                    else
                    {
                        // With no other theme legend, the dot panel takes the map's top-left and
                        // the main legend goes under it.
                        map_LANVARIOLegendDotDenstiyTheme.Location = new Point(this.Map.Location.X, this.Map.Location.Y);
                        map_LANVARIOLegend.Location = new Point(map_LANVARIOLegendDotDenstiyTheme.Location.X, map_LANVARIOLegendDotDenstiyTheme.Location.Y + map_LANVARIOLegendDotDenstiyTheme.Height);
                    }
                }
                else
                {
                    // After the first layout, the saved positions of all five panels are restored.
                    map_LANVARIOLegendRangeTheme.Location = locationOfmap_LANVARIOLegendRangeTheme;
                    map_LANVARIOLegendOverlayTheme.Location = locationOfLANVARIOLegendRangeOverlayTheme;
                    map_LANVARIOLegendPieTheme.Location = locationOfLANVARIOLegendPieTheme;
                    map_LANVARIOLegendDotDenstiyTheme.Location = locationOfLegendDotDenstiyTheme;
                    map_LANVARIOLegend.Location = locationOfLANVARIOLegend;
                }
            }
            else
            {
                // Without an image or the layer, the dot panel is emptied.
                CleanLegends(map_LANVARIOLegendDotDenstiyTheme);
            }
            return result;
        }

        /// <summary>
        /// Warns that area changes prevent redrawing the map. OK resets the map to its defaults;
        /// Cancel goes back to the last saved settings.
        /// </summary>
        public void ReloadMap(bool isCensusChange)
        {
            try
            {
                DialogResult result;
                // The two prompts differ only in naming the census year or the activity year.
                if (isCensusChange)
                {
                    result = MessageBox.Show("There have been MSA and/or County changes in your selected Area(s) for the selected Census Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.", "Selected Year Change", MessageBoxButtons.OKCancel);
                }
                else
                {
                    result = MessageBox.Show("There have been MSA and/or County changes in your selected Area(s) for the selected Activity Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.", "Selected Year Change", MessageBoxButtons.OKCancel);
                }
                switch (result)
                {
                    case DialogResult.OK:
                        // The reset runs in this order: default map, cleared settings arguments,
                        // labels and thematics removed, thematic layer recreated, legend reloaded.
                        // The connection string is reset before the data-tree threads start for
                        // the default census year, and the settings are saved last.
                        LoadDefaultMap(false);
                        GetMapConfigurationSettings.applyMapSettingsEventArgs = null;
                        mapConfigSettingForm1.CleanLabelsFromMap();
                        mapConfigSettingForm1.CleanPieThematicfromMap();
                        mapConfigSettingForm1.CleanRangeThematicfromMap();
                        mapConfigSettingForm1.CleanDotDensityThematicfromMap();
                        _tabFileManager.CreateThematicLayer();
                        RefreshLoadLegend();
                        //bind connection objects
                        SQLDBManager.Instance.ConnectionString = this.DefaultConnectionString;
                        this.mapConfigSettingForm1.StartThreadsForDataTree(this.DefaultCensusYear);
                        SaveLastSetting();
                        break;
                    case DialogResult.Cancel:
                        // Cancel restores the last saved settings and clears the entire-map-area
                        // change flag.
                        SetLastSettingToCurrent();
                        isViewEntireMapAreaChange = false;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Failures anywhere in the dialog or reset are handled by the exception policy and
                // are not rethrown.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
    }
}
