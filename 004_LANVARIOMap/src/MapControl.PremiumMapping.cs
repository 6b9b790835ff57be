/*
 * Runs the premium mapping panels hosted in the lower half of a split container under the map: the
 * grid atlas, the time scale layer and the tract assessment area. The grid atlas methods share
 * HorizontalGridSize, VerticalGridSize and DefaultGridAtlasMapping. ReDrawGrid(x, y, cell) uses
 * these to set the map view, and then sizes the grid overlay and its two rulers to fit the map. A
 * selected cell name such as "B3" is turned into map bounds by reading the current display
 * transform, so the view must first be reset to the full atlas bounds. The assessment handlers
 * join SQL query results to the tract layer by FIPS_55 to build theme data. They use
 * ThemeManager.Instance flags such as IsBatch, which RemovePreminumMappingModule resets when the
 * panel is closed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using LANVARIO.Map.View;
using WKFS.Wiz.Context;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;


namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        #region Premium Mapping Module Methods

        /// <summary>
        /// Remove Premium mapping layout and Grid
        /// </summary>
        public void RemovePreminumMappingModule()
        {
            // Errors are routed to the Enterprise Library policy named "ExceptionPolicy" instead
            // of reaching the caller.
            try
            {
                // Clears the remove flag and marks the split container as freshly initialized, so
                // the next PMMSplitContainerMaximize uses its first-open splitter position of
                // map.Height - 100.
                isPMMSplitContainerRemove = false;
                //Removed Map Name from Split Container Header
                lblHeader.Text = null;
                isPMMSplitContainerInitialized = true;
                // The premium panel is added as the last child of tableLayoutPanel2, so only a
                // count above four means one is present to take out.
                if (tableLayoutPanel2.Controls.Count > 4)
                {
                    //Remove Assessment Area Map
                    if (tableLayoutPanel2.Controls[tableLayoutPanel2.Controls.Count - 1] is PMMAssessmentAreaMap)
                    {
                        // Closing the assessment panel clears the outline, unticks the tract box
                        // and ends batch mode, which pmmAssessmentAreaMap_TractChecked switched
                        // on.
                        ClearOutline();
                        pmmAssessmentAreaMap.CheckBoxTract.Checked = false;
                        ThemeManager.Instance.IsBatch = false;
                    }
                    //Remove Grid Atlas Map
                    else if (tableLayoutPanel2.Controls[tableLayoutPanel2.Controls.Count - 1] is PMMGridAtlasMaps)
                    {
                        // Closing the grid atlas hides the grid overlay and puts back the default
                        // left-button tool. The grid tool icon is shown again only for
                        // premium-licensed users.
                        HideGridAtlasMap();
                        //Display Grid Icon when Panel 1 Visible
                        if (CurrentUser.IsPremimumMapLicensned)
                        {
                            MapToolControl.SetGridAtlasTool(true);
                        }
                    }
                    // The panel is removed only after its cleanup above, because the type test
                    // reads the same last control.
                    tableLayoutPanel2.Controls.RemoveAt(tableLayoutPanel2.Controls.Count - 1);
                }
                // Collapsing Panel2 and clearing every session flag returns the control to plain
                // map mode, so later checks such as IsPremiumGridAtlasMapSession see no active
                // module.
                splitContainerPMM.Panel2Collapsed = true;
                IsPremiumBranchLocationMapSession = false;
                IsPremiumGridAtlasMapSession = false;
                IsPremiumAssessmentMapSession = false;
                IsPremiumTimeScaleMapSession = false;
                showSpliContainer = false;
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Enable all Premium Mapping Module Controls
        /// </summary>
        public void EnableAllPMMControls()
        {
            // Re-enables the active premium tool if the toolbar manager has one; it does nothing
            // when none is set.
            if (MapToolControl.ToolBarManager.PMMActiveTool != null)
            {
                MapToolControl.ToolBarManager.PMMActiveTool.Enabled = true;
            }
        }

        #endregion Premium Mapping Module Methods

        #region Events
        /// <summary>
        /// Maximize Button Click Event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnMaximize_Click(object sender, EventArgs e)
        {
            // The splitter is moved first so that the grid can be resized to the map's new size.
            PMMSplitContainerMaximize();
            RefreshAltasGridOnMapSizeChange();
            // The grid is redrawn only in a grid atlas session with the overlay visible.
            // BeginInvoke queues it to run after this click handler returns.
            if (ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession && ThemeManager.Instance.MapControl.GridAtlas.Visible)
            {
                ThemeManager.Instance.MapControl.BeginInvoke(new MethodInvoker(() => { ThemeManager.Instance.MapControl.ReDrawGrid(); }));
            }
        }
        /// <summary>
        /// Fits the grid overlay to the map whenever the grid is visible, and does nothing when it
        /// is hidden.
        /// </summary>
        public void RefreshAltasGridOnMapSizeChange()
        {
            if (grid1.Visible)
            {
                // The 19 pixels taken off each side leave room for the rulers; GetBBoxFromXY uses
                // the same 19-pixel offset when it maps cells to coordinates.
                grid1.Size = new Size(map.Width - 19, map.Height - 19);
                gridAltasControl1.Width = grid1.Width;
                gridAltasControl2.Height = grid1.Height;
                // Hiding and reshowing the grid around Invalidate, Update and Refresh forces a
                // full repaint at the new size, not a partial one.
                grid1.Visible = false;
                grid1.Invalidate();
                grid1.Update();
                grid1.Refresh();
                grid1.Visible = true;
            }
        }
        /// <summary>
        /// Chooses the splitter distance from the panel state. For example, with map.Height 600,
        /// Panel2 height 150 and a close button 20 high, the first branch gives 600 - (150 + 20 +
        /// 25) = 405.
        /// </summary>
        public void PMMSplitContainerMaximize()
        {
            if (showSpliContainer)
            {
                splitContainerPMM.SplitterDistance = map.Height - ((splitContainerPMM.Panel2.Height) + (btnClose.Size.Height) + 25);
                showSpliContainer = true;
            }
            else
            {
                // On the first maximize after the module opens, the splitter goes to map.Height -
                // 100 and the flag is cleared, so later calls use map.Height - 63.
                if (isPMMSplitContainerInitialized)
                {
                    splitContainerPMM.SplitterDistance = map.Height - 100;
                    isPMMSplitContainerInitialized = false;
                }
                else
                {
                    splitContainerPMM.SplitterDistance = map.Height - 63;
                }
            }
            // Maximize and minimize are kept as a toggle pair, so only the opposite action can be
            // used next.
            btnMaximize.Enabled = false;
            btnMinimize.Enabled = true;
        }

        #endregion Events

        #region Grid Atlas Map
        /// <summary>
        /// Pumps pending window messages so that the UI, such as the progress bar, can repaint
        /// during long work, then calls FlushMouseMessages.
        /// </summary>
        public void WaitForResponse()
        {
            Application.DoEvents();
            FlushMouseMessages();
        }
        

        /// <summary>
        /// redraw grid when slected item is changed
        /// </summary>
        public void ReDrawGrid()
        {
            // "All", or an empty selection, shows the whole atlas at the default Col by Row
            // layout. Any other entry is read as a single cell name.
            if (pmmGridAtlasMaps.GridList.Text.Equals("All") || pmmGridAtlasMaps.GridList.Text == string.Empty)
            {
                // When the default layout has one column, the horizontal and vertical labels are
                // set to "A" and "1".
                if (DefaultGridAtlasMapping.Col == 1 && DefaultGridAtlasMapping.Col == 1)
                {
                    DefaultGridAtlasMapping.HorizontalGridValue = "A";
                    DefaultGridAtlasMapping.VerticalGridValue = "1";
                }
                ReDrawGrid(DefaultGridAtlasMapping.Col, DefaultGridAtlasMapping.Row, "All");
            }
            else
            {
                // A cell name is split into its first character and the rest. For example, "B12"
                // gives horizontal "B" and vertical "12", and the view is redrawn as a single 1 by
                // 1 cell.
                DefaultGridAtlasMapping.HorizontalGridValue = pmmGridAtlasMaps.GridList.Text.Substring(0, 1);
                DefaultGridAtlasMapping.VerticalGridValue = pmmGridAtlasMaps.GridList.Text.Substring(1, pmmGridAtlasMaps.GridList.Text.Length - 1);
                ReDrawGrid(1, 1, pmmGridAtlasMaps.GridList.Text);
            }
            SetDefaultGridMapTool();
            // The show-grid checkbox is enabled only for "All". An empty selection also takes the
            // else branch here, so it hides the grid overlay even though it drew the full atlas
            // above.
            if (pmmGridAtlasMaps.GridList.Text.Equals("All"))
            {
                pmmGridAtlasMaps.ShowGridCheckBox.Enabled = true;
            }
            else
            {
                pmmGridAtlasMaps.ShowGridCheckBox.Enabled = false;
                ThemeManager.Instance.MapControl.DisplayGridAtlas(false);
            }
        }
        /// <summary>
        /// This method show and hide grid from map
        /// </summary>
        public void ShowHideGrid()
        {
            // Passes the grid's current visibility to the grid atlas panel's show-grid handler.
            ShowGridEventArgs e = new ShowGridEventArgs();
            e.IsShow = grid1.Visible;
            pmmGridAtlasMaps.OnShowGridHandler(e);
        }

        /// <summary>
        /// This method redraw Grid on Map Loader
        /// </summary>
        /// <param name="x"></param>
        /// <param name="y"></param>
        /// <param name="selectedGridValue"></param>
        public void ReDrawGrid(int x, int y, string selectedGridValue)
        {
            // These sizes are later read by AddNewGridValues to build the cell list, so a
            // single-cell redraw with 1 by 1 also shrinks that list if it is rebuilt.
            HorizontalGridSize = x;
            VerticalGridSize = y;
            // "All" sets the map straight to the stored atlas bounds.
            if (selectedGridValue.Equals("All"))
            {
                Map.Map.Bounds = DefaultGridAtlasMapping.Bounds;
            }
            else
            {
                // Before a cell is located, the view is reset to the full atlas bounds. GetBounds
                // converts screen positions through the current display transform, so without this
                // reset the cell would be measured inside the previously zoomed view.
                Map.Map.SetView(DefaultGridAtlasMapping.Bounds, map.Map.GetDisplayCoordSys());
                var bounds = GetBounds(selectedGridValue);
                Map.Map.SetView(bounds, map.Map.GetDisplayCoordSys());
            }
            // The overlay is hidden during the resize and then restored according to the show-grid
            // option.
            DisplayGridAtlas(false);
            // Growing the map by one pixel and shrinking it back forces a resize and repaint
            // cycle, and grid1 is refreshed between the two.
            Map.Size = new Size(Map.Width + 1, Map.Height + 1);
            grid1.Refresh();
            Map.Size = new Size(Map.Width - 1, Map.Height - 1);
            DisplayGridAtlas(ThemeManager.Instance.MapControl.IsShowGridOptionChecked);
            // The grid is sized to the map minus the ruler width. The top ruler spans the map
            // width, the side ruler spans the map height, and the spacer fills the square corner
            // where they meet.
            GridAtlas.Size = new Size(map.Width - ConstantHelper.GRID_RULER_WIDTH, map.Height - ConstantHelper.GRID_RULER_WIDTH);
            gridAltasControl1.Width = map.Width - ConstantHelper.GRID_RULER_WIDTH;
            gridAltasControl2.Height = map.Height - ConstantHelper.GRID_RULER_WIDTH;
            gridAltasControl1.Height = ConstantHelper.GRID_RULER_WIDTH;
            gridAltasControl2.Width = ConstantHelper.GRID_RULER_WIDTH;
            gridSpacer.Size = new Size(ConstantHelper.GRID_RULER_WIDTH, ConstantHelper.GRID_RULER_WIDTH);
        }

        /// <summary>
        /// Same as RefreshAltasGridOnMapSizeChange, but it first nudges the map size by one pixel
        /// and back so the map redraws before the grid is refit; it does nothing while the grid is
        /// hidden.
        /// </summary>
        public void RefreshAltasGrid()
        {
            if (grid1.Visible)
            {
                map.Size = new Size(map.Width + 1, map.Height + 1);
                map.Size = new Size(map.Width - 1, map.Height - 1);
                RefreshAltasGridOnMapSizeChange();
            }
        }

        /// <summary>
        /// Get Bounds from cell value from combo box
        /// eg. cellName=A1
        /// </summary>
        /// <param name="CellID"></param>
        /// <returns></returns>
        private DRect GetBounds(string CellID)
        {
            // The letter picks the row and the number after it picks the column. For example, "C4"
            // gives Row 3 and Col 4.
            GridAtlas gridAtlas = new GridAtlas();
            string value = CellID.Substring(1, CellID.Length - 1);
            string alphabet = CellID.Substring(0, 1);
            string[] ArrAlphabet = "A,B,C,D,E,F,G,H,I,J,K,L,M,N,O,P,Q,R,S,T,U,V,W,X,Y,Z".Split(',');
            int i = 0;
            // The search stops at the matching letter. A first character outside A–Z leaves i at
            // 26, which gives Row 27.
            for (i = 0; i < ArrAlphabet.Length; i++) { if (ArrAlphabet[i].Equals(alphabet)) { break; } }
            // Convert.ToInt32 throws if the text after the first character is not a whole number.
            gridAtlas.Col = Convert.ToInt32(value);
            gridAtlas.Row = i + 1;
            return GetBBoxFromXY(gridAtlas);
        }

        /// <summary>
        /// Collect Bounding Box on the basis of X,Y co-ordinates
        /// </summary>
        /// <param name="gridAtlas"></param>
        /// <returns></returns>
        private DRect GetBBoxFromXY(GridAtlas gridAtlas)
        {
            // Maps the cell's top-left and bottom-right screen corners into map coordinates. With
            // a map 619 wide, a default Col of 3 and a cell Col of 2, x runs from 600/3*1+19 = 219
            // to 600/3*2+19 = 419 pixels.
            DPoint minX, maxX;
            // The default Col and Row set the cell size in pixels, while the cell's own Col and
            // Row choose which cell to use. Rows are counted down the screen from the 19-pixel
            // ruler offset.
            Map.Map.DisplayTransform.FromDisplay(new PointF((Map.Width - 19f) / DefaultGridAtlasMapping.Col * (gridAtlas.Col - 1) + 19f, (Map.Height - 19f) / DefaultGridAtlasMapping.Row * (gridAtlas.Row - 1) + 19f), out minX);
            Map.Map.DisplayTransform.FromDisplay(new PointF((Map.Width - 19f) / DefaultGridAtlasMapping.Col * gridAtlas.Col + 19f, (Map.Height - 19f) / DefaultGridAtlasMapping.Row * gridAtlas.Row + 19f), out maxX);
            return new DRect(minX, maxX);
        }

        /// <summary>
        /// hide gridAtlasMap
        /// </summary>

        public void HideGridAtlasMap()
        {
            // Besides hiding the overlay, this puts back the left-button tool on the map and on
            // the toolbar, so the grid tool no longer handles clicks.
            DisplayGridAtlas(false);
            map.Tools.LeftButtonTool = ThemeManager.Instance.DefaultActiveMapToolName;
            MapToolControl.SetDefaultMapTool(ThemeManager.Instance.DefaultActiveMapToolName);
        }
        /// <summary>
        /// This method add vertical and horizontal values in combobox
        /// </summary>
        public void AddNewGridValues()
        {
            // The list is rebuilt from scratch. "All" comes first, then one entry per cell with
            // the row letter before the column number; for example, 2 rows and 3 columns give A1,
            // A2, A3, B1, B2, B3.
            pmmGridAtlasMaps.GridList.Items.Clear();
            string[] ArrAlphabet = "A,B,C,D,E,F,G,H,I,J,K,L,M,N,O,P,Q,R,S,T,U,V,W,X,Y,Z".Split(',');
            pmmGridAtlasMaps.GridList.Items.Add("All");
            // The row index picks a letter from the 26-entry array, so VerticalGridSize must not
            // be above 26 or the lookup throws.
            for (int i = 0; i < VerticalGridSize; i++)
            {
                for (int j = 1; j <= Convert.ToInt32(HorizontalGridSize); j++)
                {
                    pmmGridAtlasMaps.GridList.Items.Add(ArrAlphabet[i] + j.ToString());
                }
            }
            // Selecting "All" leaves the combo box on the full-atlas view after every rebuild.
            pmmGridAtlasMaps.GridList.SelectedItem = "All";

        }
        /// <summary>
        /// this method add grids in grid atlas list to write in xml
        /// </summary>
        /// <returns></returns>
        public List<GridAtlasSelectedMaps> GetGridAtlasMapsGrids()
        {
            // Makes one entry per combo box item, in list order, including the leading "All", for
            // the caller to save.
            var tempAtlasGrids = new List<GridAtlasSelectedMaps>();
            foreach (var grid in this.pmmGridAtlasMaps.GridList.Items)
            {
                var model = new GridAtlasSelectedMaps();
                model.GridName = grid.ToString();
                tempAtlasGrids.Add(model);
            }
            return tempAtlasGrids;
        }
        /// <summary>
        /// Resizing or activating the control refits a visible grid to the map.
        /// </summary>
        private void MapControl_SizeChanged(object sender, EventArgs e)
        {
            RefreshAltasGridOnMapSizeChange();
        }
        private void MapControl_Activated(object sender, EventArgs e)
        {
            RefreshAltasGridOnMapSizeChange();
        }

        #endregion Grid Atlas Map

        #region Time Scale Map
        /// <summary>
        /// Hide the time scale layer during a time scale session
        /// </summary>
        private void RemoveTimeScaleMap(FeatureLayer CurrentFilelayer, string timeScaleLayerAlias)
        {
            // Hides the layer by its alias, and only while a time scale session is active and a
            // current layer exists; the layer object itself is only tested for null.
            if (ThemeManager.Instance.MapControl.IsPremiumTimeScaleMapSession && CurrentFilelayer != null)
            {
                _layerControlManager.ShowHideLayer(timeScaleLayerAlias, false);
            }
        }
        /// <summary>
        /// on premium mapping part hide current layer opened on map
        /// </summary>
        private void HideTimeScaleLayer()
        {
            // Does nothing when no current layer is found. Otherwise it disables the layer and
            // then its labels.
            FeatureLayer fileLayer = GetCurrentLARLayer();
            if (fileLayer != null)
            {
                fileLayer.Enabled = false;
                LayerManager layerMGr = new LayerManager(Map.Map);
                LabelSource fileLabelSource = layerMGr.GetLabelSource(fileLayer);

                // Turning off both the label source and its default label visibility keeps labels
                // from drawing while the layer is off. The legend is reloaded afterwards to match.
                if (fileLabelSource != null)
                {
                    fileLabelSource.Enabled = false;
                    fileLabelSource.DefaultLabelProperties.Visibility.Enabled = false;
                }
                RefreshLoadLegend();

            }
        }

        #endregion Time Scale Map

        #region Assessment Area Map
        /// <summary>
        /// Returns null when no thematic shading is selected, when no query produced a table, or
        /// when an error is handled by the catch.
        /// </summary>
        public IResultSetFeatureCollection SelectZoomMapAreaForTimeScale()
        {
            IResultSetFeatureCollection ifeatureCollection = null;
            if (mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading != null)
            {
                try
                {
                    List<DemogVars> demogVars = new List<DemogVars>();
                    demogVars.Add(mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading);
                    DataTable mapAreaTable = null;
                    // Runs one tract query per selected assessment area and merges the results
                    // into one table.
                    Array.ForEach(mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.ToArray(), selectedAssessmentAera =>
                    {
                        string path = string.Empty;
                        // The query path is the parent path without its last segment. For example,
                        // "Root\Group\Area" becomes "Root\Group", and a path with no backslash or
                        // a null path becomes empty.
                        if (selectedAssessmentAera.ParentPath != null && selectedAssessmentAera.ParentPath.LastIndexOf('\\') > -1)
                        {
                            path = selectedAssessmentAera.ParentPath.Substring(0, selectedAssessmentAera.ParentPath.LastIndexOf('\\'));
                        }
                        else
                        {
                            path = "";
                        }
                        DataTable dtTemp = new DataTable();
                        dtTemp = SQLDBManager.Instance.GetAssessmentAreasFilesInformation(path, selectedAssessmentAera.Name, AreaType.Tract, ConstantHelper.DEFAULTRANGEAGGEXPR, ConstantHelper.DEFAULRANGETABLE, ThemeType.Range, ConstantHelper.DEFAULTRANGEDTHEMEFILTER, "0");
                        // The first non-null result is copied and supplies the table's columns.
                        // Rows from later results are appended by ItemArray, so every query must
                        // return the same column order.
                        if (mapAreaTable == null)
                        {
                            mapAreaTable = dtTemp != null ? dtTemp.Copy() : null;
                        }
                        else
                        {
                            if (dtTemp != null && dtTemp.Rows.Count > 0)
                            {
                                Array.ForEach(dtTemp.Rows.OfType<DataRow>().ToArray(), row =>
                                {
                                    var dataRow = mapAreaTable.NewRow();
                                    dataRow.ItemArray = row.ItemArray;
                                    mapAreaTable.Rows.Add(dataRow);
                                });
                            }
                        }
                    });
                    // The tract layer alias depends on the default census and activity years and
                    // is the join target for the query below.
                    string areaLayerAlias = ThemeManager.Instance.GetLayerAlias(AreaType.Tract, DefaultCensusYear, DefaultActivityYear);
                    if (mapAreaTable != null)
                    {
                        MIConnection miConenction = new MIConnection();
                        MICommand command = miConenction.CreateCommand();
                        if (miConenction.State != ConnectionState.Open)
                        {
                            miConenction.Open();
                        }
                        // Any earlier "adoDataTable" is closed first so the alias can be opened
                        // again on every call with the new data.
                        Session.Current.Catalog.CloseTable("adoDataTable");
                        TableInfoAdoNet tableInfoAdoDatabase = new TableInfoAdoNet("adoDataTable");
                        tableInfoAdoDatabase.ReadOnly = false;
                        tableInfoAdoDatabase.DataTable = mapAreaTable;
                        Session.Current.Catalog.OpenTable(tableInfoAdoDatabase);
                        // Joins the merged table to the tract layer on FIPS_55. It returns each
                        // tract's name, its Fld68 value as MapData, and the layer geometry and
                        // style, so the result can be drawn as features.
                        command.CommandText = "SELECT " + tableInfoAdoDatabase.Alias + ".FIPS_55 Name," + tableInfoAdoDatabase.Alias + ".Fld68 MapData, " + areaLayerAlias + ".Obj," +
                            areaLayerAlias + ".Mi_Style " +
                        " FROM  " + tableInfoAdoDatabase.Alias + "," + areaLayerAlias + " where " + areaLayerAlias + ".FIPS_55 = " + tableInfoAdoDatabase.Alias + ".FIPS_55";
                        ifeatureCollection = (MapInfo.Data.IResultSetFeatureCollection)command.ExecuteFeatureCollection();
                    }
                }
                catch (Exception ex)
                {
                    ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
            }
            return ifeatureCollection;
        }
        /// <summary>
        /// Widens the current zoom by 15 percent in the same unit, which zooms out. For example, 10
        /// miles becomes 11.5 miles.
        /// </summary>
        private void SetAssessmentZoom()
        {
            var currentZoom = map.Map.Zoom;
            Distance zoomValue;
            zoomValue = new Distance();
            zoomValue.Unit = currentZoom.Unit;
            zoomValue.Value = map.Map.Zoom.Value + map.Map.Zoom.Value * 0.15;
            map.Map.Zoom = zoomValue;
        }
        /// <summary>
        /// On assessment area checkbox check event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void pmmAssessmentAreaMap_TractChecked(object sender, EventArgs e)
        {
            System.Diagnostics.Debug.WriteLine("Start :" + ThemeManager.Instance.IsBatch + " :" + System.DateTime.Now.ToString(" hh:mm:ss:fff"));
            try
            {
                // Batch mode is set before the work starts and stays on after this handler.
                // RemovePreminumMappingModule is what sets it back to false.
                ThemeManager.Instance.IsBatch = true;
                ThemeManager.Instance.IsNewAssessmentmap = 1;

                // Controls stay disabled and a progress bar is shown while the theme data is
                // built. WaitForResponse lets that UI repaint before the slow queries run.
                EnableDisableControls(false);
                ShowProgressBar();
                isTractChecked = (sender as CheckBox).Checked;
                SetProgressBarValue(10);
                System.Diagnostics.Debug.WriteLine("Waiting for respond........");
                WaitForResponse();
                System.Diagnostics.Debug.WriteLine("Done respond........");
                ThemeManager.Instance.isIncludeTractOutSideChanged = true;

                if (isTractChecked)
                {
                    List<DemogVars> demogVars = new List<DemogVars>();
                    demogVars.Add(mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading);
                    SetProgressBarValue(20);
                    DataTable mapAreaTable = null;
                    SetProgressBarValue(40);
                    string dataLayerAlias = ThemeManager.Instance.GetLayerAlias(AreaType.Tract, DefaultCensusYear, DefaultActivityYear);
                    // The assessment table is built only while a theme exists and the tract layer
                    // alias is known. With no theme and no pending theme apply, the tract layer is
                    // just enabled.
                    if (ThemeManager.Instance.GetTheme != null)
                    {
                        if (dataLayerAlias != string.Empty)
                        {
                            if (isTractChecked)
                            {
                                mapAreaTable = mapConfigSettingForm1.ConfigurationManager.GetAllTractAssessmentAreasFilesInformation(AreaType.Tract, demogVars, ThemeType.Range);
                            }
                            else
                            {
                                //Buffer Not
                                mapAreaTable = mapConfigSettingForm1.ConfigurationManager.GetAssessmentAreasFilesInformation(AreaType.Tract, demogVars, ThemeType.Range, mapConfigManager.IsCurrentFileThematicShading.ToString());
                            }
                            bool isActiveFile = false;
                            // The active-file path is taken only for the "Current File: Active
                            // Filter" variable with an empty aggregate expression.
                            if (mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.VarName == "Current File: Active Filter" && mapConfigSettingForm1.ConfigurationManager.LastSelectedThematicShading.AggregateExpr.Equals(string.Empty))
                            {
                                isActiveFile = true;
                            }

                            // A first column named "error" means no assessment data exists for
                            // this map, so the user is told and no settings are applied.
                            if (mapAreaTable.Columns[0].ColumnName != "error")
                            {
                                _tabFileManager.ApplyMapSettingsOnMap(new ApplyMapSettingsEventArgs { GeoBreakDownArea = "Census Tract", DataFileDisplay = "User Defined Assessment Area", MapView = "Map Area", Table = mapAreaTable, Type = AreaType.Tract, isAssessmenTractOn = isTractChecked }, isActiveFile);

                            }
                            else
                            {
                                MessageBox.Show("Assessment area is not available for the specified map.");
                            }
                            WaitForResponse();

                        }
                        SetProgressBarValue(90);
                    }
                    else if (!(ThemeManager.Instance.ApplyTheme) && dataLayerAlias != string.Empty)
                    {
                        map.Map.Layers[dataLayerAlias].Enabled = true;
                    }
                }
                // Unticking disables the tract layer. If a theme is being applied, the assessment
                // data is copied into new memory tables.
                if (!(isTractChecked))
                {
                    string dataLayerAlias = ThemeManager.Instance.GetLayerAlias(AreaType.Tract, DefaultCensusYear, DefaultActivityYear);
                    //Currently layer name is Alter while inner layer is LANVARIOAllTractAssessmentLayer
                    if (dataLayerAlias != string.Empty)
                    {
                        bool isBTnEnabled = false;
                        map.Map.Layers[dataLayerAlias].Enabled = false;
                        System.Diagnostics.Debug.WriteLine("CheckBoxTract_Change coming for apply th  In False........ ");
                        // Each source table is copied with an insert-select into a memory table
                        // made by TabsManager and then closed. This runs once for the main
                        // assessment layer and once for the CBank2 layer, if they are open.
                        Table dtTable = Session.Current.Catalog.GetTable("LANVARIOAllTractAssessmentLayer");
                        if (ThemeManager.Instance.ApplyTheme)
                        {
                            if (dtTable != null)
                            {
                                Table cloneTable = TabsManager.CreateMemoryTable("LANVARIOThemeLayer", dataLayerAlias, ThemeManager.Instance.ApplyTheme, out isBTnEnabled);

                                MIConnection miConenction = new MIConnection();
                                miConenction.Open();
                                MICommand command = miConenction.CreateCommand();
                                command.CommandText = "insert into " + cloneTable.Alias + " select * from " + dtTable.Alias;
                                command.ExecuteNonQuery();
                                miConenction.Close();
                                dtTable.Close();
                                // The ranged theme dialog and legend are updated only after the
                                // main layer's data has been copied.
                                ThemeManager.Instance.GetModifyRangedThemeDlg();
                                RefreshLoadLegend();
                            }
                            dtTable = Session.Current.Catalog.GetTable("LANVARIOAllTractAssessmentLayerCBank2");
                            if (dtTable != null)
                            {
                                Table cloneTable = TabsManager.CreateMemoryTable("cbank2", dataLayerAlias, ThemeManager.Instance.ApplyTheme, out isBTnEnabled);
                                MIConnection miConenction = new MIConnection();
                                miConenction.Open();
                                MICommand command = miConenction.CreateCommand();
                                command.CommandText = "insert into " + cloneTable.Alias + " select * from " + dtTable.Alias;
                                command.ExecuteNonQuery();
                                miConenction.Close();
                                dtTable.Close();
                            }


                        }

                    }
                    EnableDisableControls(true);
                }
                else
                {
                    EnableDisableControls(true);
                }
                System.Diagnostics.Debug.WriteLine("Waiting for respond........");
                WaitForResponse();
                System.Diagnostics.Debug.WriteLine("Done respond........");
            }
            catch (Exception exception)
            {
                ExceptionPolicy.HandleException(exception, "ExceptionPolicy");
            }
            finally
            {
                System.Diagnostics.Debug.WriteLine("Finally: " + ThemeManager.Instance.IsBatch + " :" + System.DateTime.Now.ToString(" hh:mm:ss:fff"));
                // Runs whether the work succeeded or failed: it completes and hides the progress
                // bar, reapplies the ranged theme, reloads the legend and clears the tract-outside
                // flag set above.
                SetProgressBarValue(100);
                HideProgressBar();
                ThemeManager.Instance.ApplyModifyRangedTheme();
                RefreshLoadLegend();
                ThemeManager.Instance.isIncludeTractOutSideChanged = false;
                System.Diagnostics.Debug.WriteLine("Finally end: " + ThemeManager.Instance.IsBatch + " :" + System.DateTime.Now.ToString(" hh:mm:ss:fff"));
            }
        }

        /// <summary>
        /// This method check if user change selected activity year is different from already selected
        /// </summary>
        /// <param name="CensusYear"></param>
        /// <param name="ActivityYear"></param>
        public void AssessmenteAreaRefreshMap(int CensusYear, int ActivityYear)
        {
            try
            {
                // A census year change is handled first and returns, so activity year changes are
                // not checked on that call.
                if (LastCensusYear != CensusYear)
                {
                    DialogResult result = MessageBox.Show("There have been MSA and/or County changes in your selected Area(s) for the selected Census Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.", "Selected Year Change", MessageBoxButtons.OKCancel);
                    // Cancel puts the previous settings back. OK reloads the default map, clears
                    // stored settings, labels and every thematic layer, rebuilds the thematic
                    // layer and data tree, and saves the new years as the last setting.
                    if (result == DialogResult.Cancel)
                    {
                        SetLastSettingToCurrent();
                        isViewEntireMapAreaChange = false;
                    }
                    else if (result == DialogResult.OK)
                    {
                        LoadDefaultMap(false);
                        GetMapConfigurationSettings.applyMapSettingsEventArgs = null;
                        mapConfigSettingForm1.CleanLabelsFromMap();
                        mapConfigSettingForm1.CleanPieThematicfromMap();
                        mapConfigSettingForm1.CleanRangeThematicfromMap();
                        mapConfigSettingForm1.CleanDotDensityThematicfromMap();
                        _tabFileManager.CreateThematicLayer();
                        RefreshLoadLegend();
                        SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                        mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                        SaveLastSetting();
                    }
                    return;
                }
                if (LastActivityYear != ActivityYear)
                {
                    // For a state map, an activity year change only clears the entire-map-area
                    // flag.
                    if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.State)
                    {
                        isViewEntireMapAreaChange = false;
                    }
                    if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.MSA)
                    {
                        // For an MSA map, the data tree is reloaded quietly when the map is
                        // unchanged for the new activity year. Otherwise the user gets the same
                        // cancel-or-reset choice as for a census year change.
                        if (!SQLDBManager.Instance.IsMapChanged(ActivityYear))
                        {
                            SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                            mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                        }
                        else
                        {
                            DialogResult result = MessageBox.Show("There have been MSA and/or County changes in your selected Area(s) for the selected Activity Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.", "Selected Year Change", MessageBoxButtons.OKCancel);
                            if (result == DialogResult.Cancel)
                            {
                                SetLastSettingToCurrent();
                                isViewEntireMapAreaChange = false;
                            }
                            else if (result == DialogResult.OK)
                            {
                                LoadDefaultMap(false);
                                GetMapConfigurationSettings.applyMapSettingsEventArgs = null;
                                mapConfigSettingForm1.CleanLabelsFromMap();
                                mapConfigSettingForm1.CleanPieThematicfromMap();
                                mapConfigSettingForm1.CleanRangeThematicfromMap();
                                mapConfigSettingForm1.CleanDotDensityThematicfromMap();
                                _tabFileManager.CreateThematicLayer();
                                RefreshLoadLegend();
                                SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                                mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                                SaveLastSetting();
                            }
                        }
                    }
                    else if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.Tract || CustomLabelHelper.Instance.StateOfForm.Type == AreaType.County)
                    {
                        // For tract and county maps, crossing the 2004 or 2014 boundary reloads
                        // the whole map. For example, 2012 to 2015 crosses 2014 and reloads, while
                        // 2015 to 2016 only reapplies any theme on the map and refreshes the data
                        // tree.
                        if (LastActivityYear < 2004 && ActivityYear >= 2004
                            || LastActivityYear >= 2004 && ActivityYear < 2004
                            || LastActivityYear < 2014 && ActivityYear >= 2014
                            || LastActivityYear >= 2014 && ActivityYear < 2014)
                        {
                            ReloadMap(false);
                        }
                        else
                        {
                            if (ThemeManager.Instance.IsRangeThemeOnMap || ThemeManager.Instance.IsOverlayThemeOnMap || ThemeManager.Instance.IsDotDensityThemeOnMap || ThemeManager.Instance.IsPieChartThemeOnMap)
                            {
                                mapConfigSettingForm1.OnMapSettingApply(null);
                            }
                            SQLDBManager.Instance.ConnectionString = DefaultConnectionString;
                            mapConfigSettingForm1.StartThreadsForDataTree(DefaultCensusYear);
                            SaveLastSetting();
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }





        #endregion Assessment Area Map
        /// <summary>
        /// Raises BranchLocationEvent with this control as sender, and only when a handler is
        /// subscribed.
        /// </summary>
        public virtual void OnBranchLocationReport(BranchLocationReportEventArgs e)
        {
            if (BranchLocationEvent != null)
                BranchLocationEvent(this, e);
        }

    }

}
