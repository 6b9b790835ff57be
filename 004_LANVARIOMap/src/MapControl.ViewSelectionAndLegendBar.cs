/*
 * Extends MapControl with the commands a host calls to change what the map shows and selects:
 * plotting a matched address, selecting or clearing theme areas, moving the view, toggling layers
 * and placing legends. The legend panels can be floated onto the map and dragged. ShowLegendOnMap
 * hooks the press, move, up and paint handlers, which share controlUnderDrag, controlImage,
 * mouseOffset and controlDragStarted. A press fills these fields, moves redraw a green outline,
 * and the release moves the legend to where the outline ended. Most commands log their own name
 * through Logger and route exceptions to the "ExceptionPolicy" policy before showing a message
 * box.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Resources;
using MapInfo.Engine;
using MapInfo.Data;
using MapInfo.Mapping;
using MapInfo.Geometry;
using MapInfo.Windows.Dialogs;
using MapInfo.Styles;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using DistanceUnit = MapInfo.Geometry.DistanceUnit;
using Rectangle = System.Drawing.Rectangle;
using System.Reflection;
using MapInfo.Windows.Controls;
using MapInfo.Tools;
using LANVARIO.Map.Controls;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        #region Custom/Expected Public Methods

        /// <summary>
        /// Returns true once any table in the default selection has an alias that contains STATE,
        /// TRACT, COUNTY, MSA or TR20, ignoring case, and also holds mostly area geometry;
        /// otherwise returns false, including when the selection is empty.
        /// </summary>
        private bool CheckForValidLayers()
        {
            for (int i = 0; i < Session.Current.Selections.DefaultSelection.Count; i++)
            {
                String layerName = Session.Current.Selections.DefaultSelection[i].Alias;

                // Both sides are upper-cased before matching, so an alias such as "us_County_10"
                // becomes "US_COUNTY_10" and matches "COUNTY"; a substring match also accepts
                // longer names such as "STATEPLANE".
                if (layerName.ToUpper().Contains(("State").ToString().ToUpper()) || layerName.ToUpper().Contains(("Tract").ToString().ToUpper()) || layerName.ToUpper().Contains(("county").ToString().ToUpper()) || layerName.ToUpper().Contains(("msa").ToString().ToUpper()) || layerName.ToUpper().Contains(("tr20").ToUpper()))
                {
                    // The cast assumes the table's "obj" column is a GeometryColumn; the alias
                    // check alone is not enough, because only tables that are mostly SimpleArea or
                    // SimpleRoundArea count.
                    GeometryType t = ((GeometryColumn)Session.Current.Selections.DefaultSelection[i].Table.TableInfo.Columns["obj"]).PredominantGeometryType;

                    if ((t == GeometryType.SimpleArea || t == GeometryType.SimpleRoundArea))
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Only writes its own method name to the log and changes nothing on the map.
        /// </summary>
        public void ClipRegionOn()
        {
            Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
        }

        /// <summary>
        /// Turns the "Selected_Area" layer on or off when the map has it, then passes the same flag
        /// to DisplaySelectedChanged in either case.
        /// </summary>
        public void ClipRegionOnOff(bool isShow)
        {
            Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());

            // The direct cast means a layer under this alias that is not a FeatureLayer throws
            // here instead of giving null.
            FeatureLayer selectedFeatureLayer = (FeatureLayer)Map.Map.Layers["Selected_Area"];
            if (selectedFeatureLayer != null)
            {
                selectedFeatureLayer.Enabled = isShow;
            }
            // This runs even when the layer is absent, so listeners still learn the requested
            // state.
            DisplaySelectedChanged(isShow);
        }

        /// <summary>
        /// Wraps the flag in DisplaySelectedAreaEventArgs and raises it through
        /// OnDisplaySelectedArea, so subscribers choose how to apply the area-only display.
        /// </summary>
        public void DisplaySelectedAreaChanged(bool areaOnly)
        {
            DisplaySelectedAreaEventArgs args = new DisplaySelectedAreaEventArgs();
            args.DisplaySelectedAreaOnly = areaOnly;
            OnDisplaySelectedArea(args);
        }

        /// <summary>
        /// Shows one marker for a geocoded address in the "LANVARIOTempPlotAnAddress" layer,
        /// labelled with the address. When zoom is true the map centres on the point at the default
        /// search width. When zoom is false the view moves only if the point lies outside the
        /// current bounds, and then keeps the current width.
        /// </summary>
        public void PlotAddress(MapInfo.Geometry.Point point, string strAddress, bool zoom)
        {
            try
            {
                // The plot layer is created through _shapeManager before it is looked up by alias,
                // so the lookup below depends on this call having added it to the map.
                _shapeManager.CreatePlotAddressLayer();
                FeatureLayer layer = Map.Map.Layers["LANVARIOTempPlotAnAddress"] as FeatureLayer;
                layer.Enabled = true;
                Feature ft = null;
                if (layer == null)
                    return;
                // Clearing the table first keeps at most one plotted address on the map; a second
                // call replaces the first marker.
                layer.Table.Clear();

                // The incoming point is rebuilt in the map's display coordinate system, so the X
                // and Y read below for the view centre share the units that SetView receives.
                point = new MapInfo.Geometry.Point(Map.Map.GetDisplayCoordSys(), point);
                if (point == null)
                    return;

                ft = new Feature(layer.Table.TableInfo.Columns);

                ft["Obj"] = point;
                // The "Info" text starts with "Matched To :" and a newline, so the tooltip shows
                // the address on its own line.
                ft["Info"] = "Matched To : \n" + strAddress;

                layer.Table.InsertFeature(ft);
                CustomLabelHelper.Instance.ShowLabelToolTip();


                // distanceCurrent keeps the present zoom width for the pan-only case; distance
                // takes DefaultAddressSearchZoomInMiles but pairs it with the map's current zoom
                // unit, not explicitly with miles.
                DPoint dp = new DPoint(point.X, point.Y);
                Distance distanceCurrent = new MapInfo.Geometry.Distance(Map.Map.Zoom.Value, Map.Map.Zoom.Unit);
                Distance distance = new MapInfo.Geometry.Distance(DefaultAddressSearchZoomInMiles, Map.Map.Zoom.Unit);
                // For example, with zoom false and the point already inside Map.Bounds, nothing
                // moves; with the point outside, the map recentres on it at the same width.
                if (zoom)
                {
                    Map.Map.SetView(dp, Map.Map.GetDisplayCoordSys(), distance);
                }
                else
                {
                    // A false result, including the false returned after an error inside
                    // FindIntersection, causes the recentre.
                    bool isIntersected = FindIntersection(Map.Map.Bounds, ft);
                    if (!isIntersected)
                    {
                        Map.Map.SetView(dp, Map.Map.GetDisplayCoordSys(), distanceCurrent);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure while plotting goes to the exception policy and is also shown to the
                // user, so the caller gets no exception.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Plot An Address Exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a rectangle geometry from the view bounds in the display coordinate system and
        /// tests whether the plotted feature's geometry intersects it; any exception is reported
        /// and gives false.
        /// </summary>
        bool FindIntersection(DRect rect, Feature point)
        {
            try
            {
                // The rectangle must use the same display coordinate system as the point built in
                // PlotAddress for the intersection test to compare like with like.
                Feature rectFt = new Feature(new MapInfo.Geometry.Rectangle(Map.Map.GetDisplayCoordSys(), rect), null);

                return rectFt.Geometry.Intersects(point.Geometry);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Plot An Address Exception in finding Intersection: " + ex.Message);
                return false;
            }

        }

        /// <summary>
        /// Applies the flag to the theme, temporary thematic overlay and temporary dot density
        /// layers when each is present. The "cbank2" layer is always turned on and made selectable,
        /// whatever the flag.
        /// </summary>
        public void SetThemeLayerSelectable(bool bSelectable)
        {
            try
            {
                Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());

                FeatureLayer Pbbithemelayer = Map.Map.Layers["LANVARIOThemeLayer"] as FeatureLayer;
                if (Pbbithemelayer != null)
                    LayerHelper.SetSelectable(Pbbithemelayer, bSelectable);

                FeatureLayer pbbitempthematicoverlaylayer = Map.Map.Layers["LANVARIOTempThematicOverlayLayer"] as FeatureLayer;
                if (pbbitempthematicoverlaylayer != null)
                    LayerHelper.SetSelectable(pbbitempthematicoverlaylayer, bSelectable);

                FeatureLayer pbbitempdotdensitylayer = Map.Map.Layers["LANVARIOTempDotDensityLayer"] as FeatureLayer;
                if (pbbitempdotdensitylayer != null)
                    LayerHelper.SetSelectable(pbbitempdotdensitylayer, bSelectable);

                // bSelectable is not used for this layer; it is forced on even when the other
                // layers are made unselectable.
                FeatureLayer fLayer = Map.Map.Layers["cbank2"] as FeatureLayer;
                if (fLayer != null)
                {
                    fLayer.Enabled = true;
                    LayerHelper.SetSelectable(fLayer, true);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("SetThemeLayerSelectable Exception : " + ex.Message);
            }
        }

        /// <summary>
        /// Selects every row of the "LANVARIOThemeLayer" table. Existing selections are cleared
        /// first, but only after the user answers Yes; No leaves the selection untouched and
        /// returns without searching.
        /// </summary>
        public void SelectAllMapAreas()
        {
            MapInfo.Data.IResultSetFeatureCollection fcFilter = null;
            try
            {
                Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
                FeatureLayer selectArea = Map.Map.Layers["LANVARIOThemeLayer"] as FeatureLayer;
                MapInfo.Data.Table t = Session.Current.Catalog.GetTable("LANVARIOThemeLayer");
                if (selectArea == null)
                    return;
                // The prompt appears only when something is already selected; with an empty
                // selection the search runs straight away.
                if (Session.Current.Selections.DefaultSelection.Count > 0)
                {
                    if (DialogResult.Yes == MessageBox.Show("Any existing Selections will be cleared before selecting your Map Area. Do you want to proceed?", "Information", MessageBoxButtons.YesNo))
                        Session.Current.Selections.DefaultSelection.Clear();
                    else
                        return;
                }
                // SearchAll with the "*" column list returns every row and every column of the
                // theme table.
                SearchInfo info = SearchInfoFactory.SearchAll();
                info.QueryDefinition.SetColumns(new string[] { "*" });
                fcFilter = Session.Current.Catalog.Search(t.Alias, info);
                // A null or empty result adds nothing to the selection.
                if ((fcFilter != null) && (fcFilter.Count > 0))
                {
                    foreach (IResultSetFeatureCollection resultSet in Session.Current.Selections.DefaultSelection)
                    {
                        foreach (Feature f in resultSet)
                        {

                            if (fcFilter.Contains(f))
                            {
                                //If any Layer has a selection then remove it, beacuse we dont want duplicated area on our selection
                                Session.Current.Selections.DefaultSelection.Remove(resultSet);
                                break;
                            }

                        }
                        break;
                    }

                    //Add Current Data To Selection Layer
                    Session.Current.Selections.DefaultSelection.Add(fcFilter);
                }
                // The finally block below still runs after this return and after the one in the
                // catch.
                return;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("SelectAllMapAreas Exception : " + ex.Message);
                return;
            }
            finally
            {
                if (null != fcFilter)
                {
                    fcFilter.Clear();
                    fcFilter.Close();
                }
            }
        }

        /// <summary>
        /// Clears the default selection and any selected labels on the map's label layers, then
        /// restores the saved default map tool if one exists. MapRefresh in the finally block
        /// redraws the map on every exit, even after an error.
        /// </summary>
        public void UnselectAllMapAreas()
        {
            try
            {
                Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
                Session.Current.Selections.DefaultSelection.Clear();

                // Only DataTableLabel layers are enumerated, so the cast to LabelLayer applies
                // just to those layers.
                foreach (object lyr in Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.DataTableLabel)))
                {
                    ((LabelLayer)lyr).ClearSelection();
                }

                // Switching back to the saved tool also passes false to
                // MapToolControl.DisableMapTool for that tool name.
                if (!string.IsNullOrEmpty(DefaultSavedActiveMapTool))
                {
                    SetMapTool(DefaultSavedActiveMapTool);
                    MapToolControl.DisableMapTool(DefaultSavedActiveMapTool, false);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("UnselectAllMapAreas Exception: " + ex.Message);
                return;
            }
            finally
            {
                MapRefresh();
            }
        }

        /// <summary>
        /// Logs the call and hands the work to _customViewManager, which shows the custom view
        /// dialog.
        /// </summary>
        public void CustomView()
        {
            Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());

            _customViewManager.ShowCustomViewDialog();

        }

        /// <summary>
        /// Fits the view to MapState.currentResultSetFeatureCollection when one is set; otherwise
        /// it centres on DefaultZoomCenter at its zoom, in miles. In a premium grid atlas session
        /// the grid list is reset to "All".
        /// </summary>
        public void ViewEntireMapArea()
        {
            try
            {
                Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
                // This branch sets the view on the first map in the session's MapFactory instead
                // of going through this.Map.
                if (MapState.currentResultSetFeatureCollection != null)
                {
                    Session.Current.MapFactory[0].SetView(MapState.currentResultSetFeatureCollection);

                }
                else
                {
                    // DPoint takes X then Y, so longitude comes first and latitude second.
                    DPoint dpoint = new DPoint(DefaultZoomCenter.Longitude, DefaultZoomCenter.Latitude);
                    this.Map.Map.SetView(dpoint, Map.Map.GetDisplayCoordSys(), new MapInfo.Geometry.Distance(DefaultZoomCenter.Zoom, MapInfo.Geometry.DistanceUnit.Mile));
                }

                // Resetting the list text to "All" keeps the grid atlas picker matching the full
                // view just set.
                if (IsPremiumGridAtlasMapSession)
                {
                    pmmGridAtlasMaps.GridList.Text = "All";
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Toolbar Map : " + ex.Message);
            }
        }

        /// <summary>
        /// Only writes its own method name to the log; the year argument is not used.
        /// </summary>
        public void SetYear(string year)
        {
            Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
        }

        #endregion

        #region Custom/Unexpected Public Methods And Properties

        /// <summary>
        /// Toggles the floating legends on the map. On show, it frames them with single borders,
        /// wires the drag and paint handlers, adds them to the map, shows them and calls
        /// CloneLegend. On hide, it unwires the same handlers, removes the controls and marks the
        /// next show as a first layout.
        /// </summary>
        public void ShowLegendOnMap()
        {
            Logger.Write(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType + "." + System.Reflection.MethodBase.GetCurrentMethod());
            // isLegendOnMap is the only toggle state, so showing and hiding must stay paired;
            // wiring the handlers twice would run each handler twice per event.
            if (!isLegendOnMap)
            {
                ShowLegendOnMapBringToMap();
                if (lastSelectedLegendOnMap != null)
                {
                    lastSelectedLegendOnMap.BackColor = Color.White;
                }
                map_LANVARIOLegend.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendRangeTheme.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendOverlayTheme.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendPieTheme.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendDotDenstiyTheme.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendBranchMapTheme.BorderStyle = BorderStyle.FixedSingle;
                map_LANVARIOLegendBranchGraduatedMapTheme.BorderStyle = BorderStyle.FixedSingle;
                
                // The paint, move and up handlers are attached to the map control because the
                // mouse is captured on the map while a legend is dragged.
                Map.Paint += new PaintEventHandler(mainForm_Paint);
                Map.MouseMove += new MouseEventHandler(mainForm_MouseMove);
                Map.MouseUp += new MouseEventHandler(mainForm_MouseUp);
                map_LANVARIOLegend.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendRangeTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendOverlayTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendPieTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendDotDenstiyTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendBranchMapTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendBranchGraduatedMapTheme.MousePressEvent += new MouseEventHandler(map_LANVARIOLegend_MouseDown);

                // Making the legends children of Map lets them sit over the map and be moved in
                // its client coordinates.
                Map.Controls.Add(map_LANVARIOLegend);
                Map.Controls.Add(map_LANVARIOLegendRangeTheme);
                Map.Controls.Add(map_LANVARIOLegendOverlayTheme);
                Map.Controls.Add(map_LANVARIOLegendPieTheme);
                Map.Controls.Add(map_LANVARIOLegendDotDenstiyTheme);
                Map.Controls.Add(map_LANVARIOLegendBranchMapTheme);
                Map.Controls.Add(map_LANVARIOLegendBranchGraduatedMapTheme);

                map_LANVARIOLegend.Show();
                map_LANVARIOLegendRangeTheme.Show();
                map_LANVARIOLegendOverlayTheme.Show();
                map_LANVARIOLegendPieTheme.Show();
                map_LANVARIOLegendDotDenstiyTheme.Show();
                map_LANVARIOLegendBranchMapTheme.Show();
                map_LANVARIOLegendBranchGraduatedMapTheme.Show();

                // CloneLegend runs after the legends are added and shown, and before the flag is
                // set.
                CloneLegend();
                isLegendOnMap = true;
            }
            else
            {
                // Removal uses new delegates for the same methods, which .NET matches by target
                // and method, so these lines detach the handlers added above.
                Map.Paint -= new PaintEventHandler(mainForm_Paint);
                Map.MouseMove -= new MouseEventHandler(mainForm_MouseMove);
                Map.MouseUp -= new MouseEventHandler(mainForm_MouseUp);
                map_LANVARIOLegend.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendRangeTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendOverlayTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendPieTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendDotDenstiyTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendBranchMapTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);
                map_LANVARIOLegendBranchGraduatedMapTheme.MousePressEvent -= new MouseEventHandler(map_LANVARIOLegend_MouseDown);

                Map.Controls.Remove(map_LANVARIOLegend);
                Map.Controls.Remove(map_LANVARIOLegendRangeTheme);
                Map.Controls.Remove(map_LANVARIOLegendOverlayTheme);
                Map.Controls.Remove(map_LANVARIOLegendPieTheme);
                Map.Controls.Remove(map_LANVARIOLegendDotDenstiyTheme);
                Map.Controls.Remove(map_LANVARIOLegendBranchMapTheme);
                Map.Controls.Remove(map_LANVARIOLegendBranchGraduatedMapTheme);

                isLegendOnMap = false;
                isFirstTimeSetLayoutForLegend = true;//Setting the flag to true, so the next time when the legend is dispalyed, to
                //correctly draw it.
            }

            // The grid atlas is hidden only when the legend has just been shown, so the two do not
            // share the map at once.
            if (GridAtlas.Visible && isLegendOnMap)
            {
                DisplayGridAtlas(false);
                ShowHideGrid();
            }

        }

        /// <summary>
        /// Raises all seven legend controls to the top of the z-order within their parent.
        /// </summary>
        public void ShowLegendOnMapBringToMap()
        {
            map_LANVARIOLegend.BringToFront();
            map_LANVARIOLegendRangeTheme.BringToFront();
            map_LANVARIOLegendOverlayTheme.BringToFront();
            map_LANVARIOLegendPieTheme.BringToFront();
            map_LANVARIOLegendDotDenstiyTheme.BringToFront();
            map_LANVARIOLegendBranchMapTheme.BringToFront();
            map_LANVARIOLegendBranchGraduatedMapTheme.BringToFront();
        }

        /// <summary>
        /// Starts a legend drag on a single left press on a legend's picture or label. It resolves
        /// the legend control, captures the mouse on the map, records its bounds and the press
        /// offset, and marks that legend grey as the selected one.
        /// </summary>
        private void map_LANVARIOLegend_MouseDown(object sender, MouseEventArgs e)
        {
            // Double clicks and other buttons are ignored, so a drag only starts from one left
            // press.
            if (e.Button == MouseButtons.Left && e.Clicks == 1)
            {
                // The earlier selected legend goes back to white before any new one is chosen.
                if (lastSelectedLegendOnMap != null)
                {
                    lastSelectedLegendOnMap.BackColor = Color.White;
                }
                if (sender is System.Windows.Forms.PictureBox)
                {
                    try
                    {
                        // The sender's parent chain (LanvarioSideLegendItem, TableLayoutPanel)
                        // is walked up to the legend control that gets moved as
                        // a whole. If any link has a different type, the "as" cast yields null,
                        // the next member access throws, and the empty catch leaves
                        // controlUnderDrag as it was.
                        controlUnderDrag = (((sender as PictureBox).Parent as LanvarioSideLegendItem).Parent as TableLayoutPanel).Parent;
                    }
                    catch { ; }
                }
                // Label presses resolve a target only when controlUnderDrag is already set from an
                // earlier press; otherwise a label press alone starts no drag.
                if ((controlUnderDrag != null) && (sender is System.Windows.Forms.Label))
                {
                    try
                    {
                        controlUnderDrag = (((sender as System.Windows.Forms.Label).Parent as LanvarioSideLegendItem).Parent as TableLayoutPanel).Parent;
                    }
                    catch { ; }
                }
                // Any non-null controlUnderDrag starts a drag, including one kept from an earlier
                // press.
                if (null != controlUnderDrag)
                {
                    Map.Capture = true;
                    Map.Cursor = System.Windows.Forms.Cursors.Hand;
                    // controlImage starts at the legend's own location and size in map
                    // coordinates, and it is the green outline drawn while dragging.
                    controlImage = new Rectangle(controlUnderDrag.Location, controlUnderDrag.Size);
                    // The offset is the press point in the sender's own coordinates, and MouseMove
                    // subtracts it from the map cursor position to place the outline.
                    mouseOffset = new Size(e.Location.X, e.Location.Y);
                    // The area is grown by 2 pixels on each side, so a 100 by 50 outline at
                    // (10,20) repaints (8,18) through 104 by 54, which covers the pen edge
                    // DrawRectangle paints past Width and Height.
                    Rectangle region = new Rectangle(controlImage.X - 2, controlImage.Y - 2, controlImage.Width + 4, controlImage.Height + 4);
                    System.Drawing.Drawing2D.GraphicsPath gp = new System.Drawing.Drawing2D.GraphicsPath();
                    gp.AddRectangle(region);
                    Region r = new Region(gp);
                    Map.Invalidate(r);
                    controlDragStarted = true;
                    // The "as" cast gives null if the resolved parent is not a
                    // LANVARIOLegendControl, and the next line then throws, because this part is
                    // not inside a try.
                    lastSelectedLegendOnMap = (controlUnderDrag as LANVARIOLegendControl);
                    lastSelectedLegendOnMap.BackColor = Color.Gray;
                    // Brings this MapControl to the front of its own parent, then focus goes to
                    // map so later input reaches it.
                    this.BringToFront();
                }
                map.Focus();
            }
        }

        /// <summary>
        /// Ends a drag on left release: frees the mouse, restores the cursor, moves the legend to
        /// the outline's last position, collapses the outline and repaints the old area.
        /// </summary>
        private void mainForm_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                if (controlDragStarted)
                {
                    // The flag is cleared first, so the paint triggered below no longer draws the
                    // outline.
                    controlDragStarted = false;
                    Map.Capture = false;
                    Map.Cursor = System.Windows.Forms.Cursors.Default;
                    Rectangle region = new Rectangle(controlImage.X - 2, controlImage.Y - 2, controlImage.Width + 4, controlImage.Height + 4);
                    System.Drawing.Drawing2D.GraphicsPath gp = new System.Drawing.Drawing2D.GraphicsPath();
                    gp.AddRectangle(region);
                    Region r = new Region(gp);
                    // The drop position is the outline's top-left, so the legend lands where the
                    // green rectangle was last drawn.
                    controlUnderDrag.Location = controlImage.Location;
                    // Zeroing the size leaves no outline area to track once the drag is over.
                    controlImage.Height = 0;
                    controlImage.Width = 0;
                    Map.Invalidate(r);
                    controlUnderDrag.Invalidate();
                }
            }
        }

        /// <summary>
        /// While dragging, repaints the outline's old area, moves controlImage to the cursor minus
        /// mouseOffset at the same size, and repaints the new area so mainForm_Paint draws it
        /// there.
        /// </summary>
        private void mainForm_MouseMove(object sender, MouseEventArgs e)
        {
            if (controlDragStarted)
            {
                System.Drawing.Drawing2D.GraphicsPath gp = new System.Drawing.Drawing2D.GraphicsPath();
                // The old area is computed before controlImage changes; once the move is made, the
                // old outline could not be erased.
                Rectangle region = new Rectangle(controlImage.X - 2, controlImage.Y - 2, controlImage.Width + 4, controlImage.Height + 4);
                gp.AddRectangle(region);
                Region r = new Region(gp);

                // For example, a cursor at (300,200) with offset (12,8) puts the outline's
                // top-left at (288,192).
                controlImage = new Rectangle(e.Location.X - mouseOffset.Width, e.Location.Y - mouseOffset.Height, controlImage.Width, controlImage.Height);
                Map.Invalidate(r);
                gp.Dispose();
                System.Drawing.Drawing2D.GraphicsPath gp1 = new System.Drawing.Drawing2D.GraphicsPath();
                r.Dispose();

                // The new area uses the same 2-pixel margin, so both the erase and the redraw
                // cover the whole pen width.
                region = new Rectangle(controlImage.X - 2, controlImage.Y - 2, controlImage.Width + 4, controlImage.Height + 4);
                r = new Region(region);
                Map.Invalidate(r);
            }
        }

        /// <summary>
        /// Draws the drag outline in green over the map only while controlDragStarted is true.
        /// </summary>
        private void mainForm_Paint(object sender, PaintEventArgs e)
        {
            if (controlDragStarted)
            {
                // The rectangle is drawn in map client coordinates, the same ones used to
                // invalidate around it.
                e.Graphics.DrawRectangle(Pens.Green, controlImage);
            }
        }


        /// <summary>
        /// Flips IsLegendVisible and copies the new value into Panel1Collapsed in one chained
        /// assignment, so each call reverses the side legend panel's state.
        /// </summary>
        public void ShowLegendBar()
        {
            Logger.Write(MethodBase.GetCurrentMethod().ReflectedType + "." + MethodBase.GetCurrentMethod());

            // The assignment runs from right to left: the negation is stored in IsLegendVisible
            // first, then that stored value goes to Panel1Collapsed.
            splitContainer.Panel1Collapsed = IsLegendVisible = !IsLegendVisible;
        }

        /// <summary>
        /// Converts a width in twips to horizontal pixels with this control's Graphics and sets it
        /// as the splitter distance.
        /// </summary>
        public void SetLegendBarWidth(int twips)
        {
            Logger.Write(MethodBase.GetCurrentMethod().ReflectedType + "." + MethodBase.GetCurrentMethod());

            int width = 0;
            using (Graphics g = this.CreateGraphics())
            {
                // The Graphics is used only for the conversion and is disposed by the using block
                // before the splitter changes.
                width = g.ConvertTwipsToXPixels(twips);
            }
            // Widths at or below Panel1MinSize are ignored, so a small or zero twips value leaves
            // the splitter where it is.
            if (width > splitContainer.Panel1MinSize)
                splitContainer.SplitterDistance = width;
        }

        /// <summary>
        /// Converts twips to pixels on each axis and resizes the parent container, but only when
        /// both results are positive; otherwise the parent keeps its size.
        /// </summary>
        public void SetParentWidthAndHeight(int twipsWidth, int twipsHeight)
        {
            Logger.Write(MethodBase.GetCurrentMethod().ReflectedType + "." + MethodBase.GetCurrentMethod());

            int width = 0;
            int height = 0;
            using (Graphics g = this.CreateGraphics())
            {
                width = g.ConvertTwipsToXPixels(twipsWidth);
                height = g.ConvertTwipsToYPixels(twipsHeight);
            }

            // One zero or negative dimension blocks both changes, so width and height are never
            // set apart.
            if (width > 0 && height > 0)
            {
                Parent.Width = width;
                Parent.Height = height;
            }
        }

        /// <summary>
        /// Only writes its own method name to the log; the legend bar's visibility is not changed
        /// here.
        /// </summary>
        public void HideLegendBar()
        {
            Logger.Write(MethodBase.GetCurrentMethod().ReflectedType + "." + MethodBase.GetCurrentMethod());
        }
        #endregion
    }
}
