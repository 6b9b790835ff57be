#define DEBUG
using System;
using System.Drawing;
using System.Reflection;
using MapInfo.Windows.Controls;
using LANVARIO.Map.Manager;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Geometry;
using LANVARIO.Map.View;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using WKFS.Wiz.Context;
using MapInfo.Mapping;
using MapInfo.Tools;
using ListViewItem = System.Windows.Forms.ListViewItem;
using MapInfo.Data;
using TextBox = System.Windows.Forms.TextBox;
using Label = MapInfo.Mapping.Label;
using MapInfo.Engine;
using System.Collections.Generic;
using MapInfo.Styles;
using System.Drawing.Printing;

namespace LANVARIO.Map
{
    /// <summary>
    /// Map control 
    /// </summary>
    public partial class MapControl : UserControl
    {
        /// <summary>
        /// Hides the selected labels on every label layer, and deletes the features behind the
        /// selected data labels. Layers named "Labels" and "LANVARIODataLabelLayer" are handled;
        /// every other label layer is skipped by the default case.
        /// </summary>
        private void RightClickControlKeyDelete()
        {

            LabelProperties labelProperties = new LabelProperties();
            // Only the attributes listed here are applied by ModifyLabel, so the font, colour and
            // outline settings in this object stay as they are on each label; only Visibility is
            // changed in effect.
            labelProperties.Attributes = LabelAttribute.FontSize |
                     LabelAttribute.FontStyle |
                     LabelAttribute.ForegroundColor |
                     LabelAttribute.Outlined |
                     LabelAttribute.OutlineColor |
                     LabelAttribute.Visibility;

            // Turning visibility off hides a label without removing its feature, so the "Labels"
            // layer keeps its rows.
            labelProperties.Visibility.Enabled = false;

            // Maps each label source to the keys of its selected labels. The ContainsKey check
            // keeps the first key list if the same source is seen twice.
            System.Collections.Generic.Dictionary<MapInfo.Mapping.LabelSource, System.Collections.Generic.List<MapInfo.Data.Key>> dictionary = new System.Collections.Generic.Dictionary<LabelSource, System.Collections.Generic.List<Key>>();
            
            // Only label layers are enumerated, so the cast to LabelLayer holds for each item.
            foreach (LabelLayer mapLayer in map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
            {
                if (mapLayer != null)
                {
                    Table dataLabelTable;

                    string name = mapLayer.Name;
                    switch (name)
                    {
                        case "Labels":
                            // labelkeys is a field shared with the data label branch, so it is
                            // cleared before and after each source. That keeps keys from one
                            // source out of the next.
                            labelkeys.Clear();
                            foreach (LabelSource labelSource in mapLayer.Sources)
                            {
                                System.Collections.Generic.List<Key> keys = new System.Collections.Generic.List<Key>();
                                foreach (Label label in labelSource.Labels)
                                {
                                    // Every label is marked as edited, selected or not.
                                    label.Feature.Edited = true;
                                    // Selection is cleared as each key is collected, so running
                                    // the delete again finds nothing left to hide.
                                    if (label.Selected == true)
                                    {
                                        label.Selected = false;
                                        labelkeys.Add(label.Feature.Key);
                                    }
                                }
                                foreach (Key index in labelkeys)
                                {
                                    keys.Add(index);
                                }
                                labelkeys.Clear();
                                // A source with no labels is not added, so the modify loop below
                                // never touches it.
                                if (labelSource.Labels.Count > 0)
                                {
                                    if (!dictionary.ContainsKey(labelSource))
                                    {
                                        dictionary.Add(labelSource, keys);
                                    }
                                }
                            }
                            // break (not continue) runs the ModifyLabel loop after the switch, and
                            // that loop applies only to the "Labels" layer.
                            break;
                        case "LANVARIODataLabelLayer":
                            // The result of this lookup is used only by the null check in the
                            // finally block that decides whether to redraw.
                            dataLabelTable = Session.Current.Catalog.GetTable("LANVARIODataLabelLayer");
                            Datalabelkeys.Clear();

                            try
                            {
                                for (int i1 = 0; i1 < mapLayer.Sources.Count; i1++)
                                {
                                    // Sources whose name contains this text hold real data label
                                    // features, which are deleted from their table. The other
                                    // sources only have their labels hidden.
                                    if (mapLayer.Sources[i1].Name.Contains("LabelSorce"))
                                    {
                                        foreach (Label label in mapLayer.Sources[i1].Labels)
                                        {
                                            label.Feature.Edited = true;
                                            if (label.Selected == true)
                                            {
                                                // A caption is expected as "name:value". With
                                                // exactly one colon, the label is removed only when
                                                // the text after the colon is not blank. For
                                                // example, "Deposits: 12" is removed and "Deposits:
                                                // " is kept. A caption with no colon or with several
                                                // colons is always removed.
                                                string[] labelCaptionValues = label.Caption.Split(':');
                                                if (labelCaptionValues.Length == 2)
                                                {
                                                    if (!string.IsNullOrEmpty(labelCaptionValues[1].Trim()))
                                                    {
                                                        // A selected label that is kept here stays selected,
                                                        // because only removed labels are deselected.
                                                        label.Selected = false;
                                                        Datalabelkeys.Add(label.Feature.Key);
                                                    }
                                                }
                                                else
                                                {
                                                    label.Selected = false;
                                                    Datalabelkeys.Add(label.Feature.Key);
                                                }

                                            }
                                        }

                                        if (Datalabelkeys != null)
                                        {
                                            foreach (Key index in Datalabelkeys)
                                            {
                                                // Keys are collected first and the features are
                                                // deleted only after the enumeration of Labels has
                                                // finished. Deleting inside that loop would change
                                                // the collection while it is being enumerated.
                                                mapLayer.Sources[i1].Table.DeleteFeature(index);
                                            }
                                            Datalabelkeys.Clear();
                                        }

                                    }
                                    else
                                    {
                                        // This branch walks every source of the layer except the
                                        // data label sources, not just the current one, and it runs
                                        // once for each non-matching source index. The ContainsKey check keeps the first key
                                        // list collected for each source on later passes.
                                        labelkeys.Clear();
                                        foreach (LabelSource labelSource in mapLayer.Sources)
                                        {
                                            if (labelSource.Name.Contains("LabelSorce"))
                                            {
                                                continue;
                                            }
                                            System.Collections.Generic.List<Key> keys = new System.Collections.Generic.List<Key>();
                                            foreach (Label label in labelSource.Labels)
                                            {
                                                label.Feature.Edited = true;
                                                if (label.Selected == true)
                                                {
                                                    label.Selected = false;
                                                    labelkeys.Add(label.Feature.Key);
                                                }
                                            }
                                            foreach (Key index in labelkeys)
                                            {
                                                keys.Add(index);
                                            }
                                            labelkeys.Clear();
                                            if (labelSource.Labels.Count > 0)
                                            {
                                                if (!dictionary.ContainsKey(labelSource))
                                                {
                                                    dictionary.Add(labelSource, keys);
                                                }
                                            }
                                        }
                                        // The dictionary is shared with the "Labels" branch. So
                                        // any sources already collected from a "Labels" layer
                                        // processed earlier are modified again here.
                                        foreach (KeyValuePair<MapInfo.Mapping.LabelSource, System.Collections.Generic.List<MapInfo.Data.Key>> keyValuePair in dictionary)
                                        {
                                            if (keyValuePair.Value != null)
                                            {
                                                foreach (Key index in keyValuePair.Value)
                                                {
                                                    keyValuePair.Key.Labels.ModifyLabel(index, labelProperties);
                                                }
                                            }
                                        }


                                    }
                                }
                            }
                            catch (MIException ex)
                            {
                                // Only MapInfo exceptions are caught here. Any other exception
                                // leaves the method, but the finally block still runs first.
                                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                            }
                            finally
                            {
                                // The redraw runs whether the try finished or failed, so labels
                                // already hidden or deleted become visible on the map.
                                if (dataLabelTable != null && Datalabelkeys != null)
                                {
                                    MapRefresh();
                                    map.Update();
                                    map.Refresh();
                                    map.Invalidate();
                                }
                            }
                            // continue skips the ModifyLabel loop after the switch, since this
                            // branch has already applied its own changes.
                            continue;
                        default:
                            continue;
                    }



                    // Reached only from the "Labels" case. It applies the hidden-visibility
                    // properties to each collected key.
                    foreach (KeyValuePair<MapInfo.Mapping.LabelSource, System.Collections.Generic.List<MapInfo.Data.Key>> keyValuePair in dictionary)
                    {
                        if (keyValuePair.Value != null)
                        {
                            foreach (Key index in keyValuePair.Value)
                            {
                                keyValuePair.Key.Labels.ModifyLabel(index, labelProperties);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Forces a full redraw by nudging the zoom up and then back down. For example, a zoom of
        /// 10.000 becomes 10.001 and then returns to 10.000, in the same unit.
        /// </summary>
        internal void MapRefresh()
        {
            // Save off current actual Zoom
            Distance saveActualZoom = map.Map.Zoom;
            // Create the perturbed (bumped) Zoom.  Note it has to be different by 0.001 units or less.
            // This amount cannot be detected by the user, yet will trigger a new draw, including event handling that might
            // be required.
            Distance appliedZoom = new Distance();
            // The unit is copied so the bumped value is read in the same unit as the saved zoom.
            appliedZoom.Unit = saveActualZoom.Unit;
            appliedZoom.Value = map.Map.Zoom.Value + 0.001;
            // Apply this Zoom.  Leave this way if no further processing.
            map.Map.Zoom = appliedZoom;
            // Now return to actual Zoom.  This has to be different from the bumped Zoom by 0.001 units or less.
            appliedZoom.Value = map.Map.Zoom.Value - 0.001;
            // The return value is the current zoom minus 0.001, not saveActualZoom. If the map
            // adjusts the bumped zoom, the final zoom can differ slightly from the one saved.
            map.Map.Zoom = appliedZoom;
        }
        /// <summary>
        /// Handles mouse move events for distance tool.
        /// </summary>
        /// <param name="sender">The object.</param>
        /// <param name="e">The event arguments.</param>
        private void Map_MouseMove(object sender, MouseEventArgs e)
        {
            try
            {
                // Distance is only measured once the ruler has a start point. Until then, mouse
                // moves do nothing.
                if ((_rulerView != null) && (_rulerView.StartPoint != null))
                {
                    DPoint doublePoint;
                    // The mouse position is converted from screen pixels to map coordinates, and
                    // the point is built in the display coordinate system so it matches the start
                    // point.
                    this.Map.Map.DisplayTransform.FromDisplay(e.Location, out doublePoint);
                    var currentPoint = new MapInfo.Geometry.Point(this.Map.Map.GetDisplayCoordSys(), doublePoint);

                    // The distance is spherical and uses the current zoom unit, so the reading
                    // follows the user's chosen unit.
                    var distanceBetweenpoints = _rulerView.StartPoint.Distance(currentPoint, Map.Map.Zoom.Unit, DistanceType.Spherical, true);

                    _rulerView.Distance = distanceBetweenpoints;

                    string unitAbbrev = CoordSys.DistanceUnitAbbreviation(Map.Map.Zoom.Unit);
                    string distanceInfo = _rulerView.DistanceLabel +
                                          " " + String.Format("{0:00.00}", distanceBetweenpoints) + " " + unitAbbrev;
                    // The running total is shown only after at least one segment has been added,
                    // that is, when Total is above zero.
                    if (_rulerView.Total > 0)
                    {
                        distanceInfo += " (Total: " + String.Format("{0:00.00}", _rulerView.Total) + " " + unitAbbrev + ")";
                    }
                    SetCustomView(distanceInfo);
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Handles the mouse double click event for map on interactive map control.
        /// </summary>
        /// <param name="sender">The object.</param>
        /// <param name="e">The event arguments.</param>
        private void map_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            try
            {
                string defaultMapTool = DefaultActiveMapTool.ToString();
                // Double-click editing of a user-defined feature's style happens only when the
                // default tool is Select.
                if (defaultMapTool == "Select")
                {
                    DPoint point;
                    Map.Map.DisplayTransform.FromDisplay(e.Location, out point);

                    // Get the key of a UDF that was the last thing drawn
                    _shapeManager.GetUDFKeyContainsPoint(point);

                    // UdfDef is read right after the lookup. The code relies on
                    // GetUDFKeyContainsPoint setting UdfDef, since its return value is not used.
                    if (UdfDef != null && !String.IsNullOrEmpty(UdfDef.key))
                    {
                        _shapeManager.ChangeFeatureStyle(UdfDef.key, UdfDef.styleToolName, UdfDef.insertToolName);
                    }


                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Collapses the premium map panel. Setting the splitter past the map height pushes Panel2
        /// out of view.
        /// </summary>
        private void btnMinimize_Click(object sender, EventArgs e)
        {
            splitContainerPMM.SplitterDistance = map.Height + splitContainerPMM.Panel2.Height;
            showSpliContainer = true;
            btnMinimize.Enabled = false;
            btnMaximize.Enabled = true;

            // The atlas grid depends on the map size, so it is refreshed after the splitter moves.
            RefreshAltasGridOnMapSizeChange();


            if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession)
            {
                // refresh the grids after the maximize / minimize in case the size of the grid has changed.
                if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.GridAtlas.Visible == true)
                {
                    // BeginInvoke delays the redraw until the current message has been handled, so
                    // the grid is drawn after the layout has applied the new size.
                    LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.BeginInvoke((MethodInvoker)(() =>
                    {
                        LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.ReDrawGrid();
                    }));
                }
            }
        }
        /// <summary>
        /// Handles the close button click event on the main map.
        /// </summary>
        /// <param name="sender">The object.</param>
        /// <param name="e">The event arguments.</param>
        private void btnClose_Click(object sender, EventArgs e)
        {
            // Each premium session is undone before the module is removed. The time scale layer is
            // hidden, and the grid atlas LAR layer is given back a normal volatility hint.
            if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.IsPremiumTimeScaleMapSession)
            {
                HideTimeScaleLayer();
            }

            if (LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.IsPremiumGridAtlasMapSession)
            {
                MapInfo.Mapping.FeatureLayer larLayer = GetCurrentLARLayer();
                if (larLayer != null)
                {
                    larLayer.VolatilityHint = LayerVolatilityHint.None;
                }
            }


            // The module is removed before the controls are enabled again, so the restored
            // controls do not act on a premium session that is still running.
            RemovePreminumMappingModule();
            EnableAllPMMControls();
        }
        /// <summary>
        /// Show/hide preminum mapping module.
        /// </summary>
        public void HideShowMainForm()
        {
            // Shows the child form briefly over the map area while a dropped circle is cleared,
            // then hides it again. The save-map controls are disabled meanwhile, so the user
            // cannot save halfway through.
            try
            {
                if (this.Parent != null)
                {
                    // The offset of 30 places the form below the parent's top strip. The height is
                    // reduced by the same 30, so the bottom edge still lines up with the parent.
                    frmChildForm.Location = new System.Drawing.Point((int)this.Parent.Location.X, (int)this.Parent.Location.Y + 30);
                    frmChildForm.Height = this.Parent.Height - 30;
                    frmChildForm.Width = this.Parent.Width;
                }
                else
                {
                    // With no parent, the form is moved up by the tool strip height plus 30 and
                    // grown by the same amount, so it covers the map layout and the tool strip
                    // together.
                    frmChildForm.Location = new System.Drawing.Point(this.PointToScreen(this.MapLayout.Location).X, this.PointToScreen(this.MapLayout.Location).Y - MapToolControl.Height - 30);
                    frmChildForm.Height = this.Size.Height + MapToolControl.Height + 30;
                    frmChildForm.Width = this.Size.Width;
                }

                frmChildForm.Cursor = Cursors.WaitCursor;
                frmChildForm.Enabled = false;
                txtSaveMaps.Enabled = false;
                btnSaveMaps.Enabled = false;
                panelSaveMaps.Enabled = false;
                frmChildForm.Show();
                // DoEvents lets the form paint before the circle is cleared. While it runs, other
                // queued UI events can also run.
                Application.DoEvents();
                //fix drop circle if exists
                BLMcntrl.DrawCircle(null);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // The finally block always hides the form and restores the save controls, even if
                // a step above throws. frmChildForm itself is left disabled with a wait cursor.
                frmChildForm.Hide();
                txtSaveMaps.Enabled = true;
                btnSaveMaps.Enabled = true;
                panelSaveMaps.Enabled = true;
            }
        }
        /// <summary>
        /// Enables/Disables controls 
        /// </summary>
        /// <param name="flag">enable/disable flag.</param>
        public void EnableDisableControls(bool flag)
        {
            if (MapToolControl != null)
            {
                MapToolControl.EnableDisable(flag);
                MapToolControl.Enabled = flag;
                // Premium controls are always hidden when disabling, but they are shown when
                // enabling only if the user has a premium licence.
                if (!flag)
                {
                    MapToolControl.ShowHidePMMControls(flag);
                }
                else
                {
                    if (flag && CurrentUser.IsPremimumMapLicensned)
                    {
                        MapToolControl.ShowHidePMMControls(flag);
                    }
                }
                MapToolControl.EnableDisableDoubleCheck(flag);
            }
            splitContainer1.Enabled = flag;
            splitContainer1.Panel1.Enabled = flag;
            splitContainer1.Panel2.Enabled = flag;
            this.splitContainer.Enabled = flag;
            this.splitContainer.Panel1.Enabled = flag;
            this.splitContainer.Panel2.Enabled = flag;
            splitContainerPMM.Enabled = flag;
            splitContainerPMM.Panel1.Enabled = flag;
            splitContainerPMM.Panel2.Enabled = flag;

            btnSaveMaps.Enabled = flag;
            btnClose.Enabled = flag;
            btnMaximize.Enabled = flag;
            groupBox1.Enabled = flag;

            lnkLblRangeTheme.Enabled = flag;
            lnkLblOverlayTheme.Enabled = flag;
            lnkLblDotTheme.Enabled = flag;
            lnkLblPieTheme.Enabled = flag;
            lnkCustomView.Enabled = flag;
            lnkConfigSettings.Enabled = flag;
            lnkPlotAnAddress.Enabled = flag;
            lnkLayerControl.Enabled = flag;

            //Labels
            lanvarioLegendBranchGraduatedMap.Enabled = flag;
            lanvarioLegendBranchMap.Enabled = flag;
            lanvarioLegendDotDenstiy.Enabled = flag;
            lanvarioLegendRangeTheme.Enabled = flag;
            lanvarioLegendPieChart.Enabled = flag;
            lanvarioOverlayLegendControl.Enabled = flag;
            lanvarioLegendControl.Enabled = flag;
            LblFilterInfo.Enabled = flag;
            lblHeader.Enabled = flag;
            lblLarFilter.Enabled = flag;
            lblZoomValue.Enabled = flag;
            lblCurrentLARFilter.Enabled = flag;
            lbllegendTitle.Enabled = flag;
            lblCurrentLARFilter.Enabled = flag;

            //Menu Strip
            MapContextMenuStrip.Enabled = flag;
            changeTextStyleToolStripMenuItem.Enabled = flag;
            contextMenuStrip1.Enabled = flag;
            DeleteLabelsToolStripMenuItem.Enabled = flag;
            layerControlToolStripMenuItem.Enabled = flag;

            MainLayout.Enabled = flag;
            tableLayoutPanel1.Enabled = flag;
            tableLayoutPanel2.Enabled = flag;
            panel.Enabled = flag;
            panelSaveMaps.Enabled = flag;
            pmmAssessmentAreaMap.Enabled = flag;

            // These two lines override the flag set above, which leaves the panel in its expanded
            // state.
            btnMaximize.Enabled = false;
            btnMinimize.Enabled = true;
            // The active map tool is switched off whether this call enables or disables the
            // controls.
            DisableCurrentMapTool();
        }
        /// <summary>
        /// Toggles only the split panels and containers the grid atlas map needs. Other controls
        /// keep their current state.
        /// </summary>
        public void EnableControlsForGridAtlasMap(bool flag)
        {
            this.splitContainer.Enabled = flag;
            this.splitContainer.Panel2.Enabled = flag;
            splitContainerPMM.Enabled = flag;
            splitContainerPMM.Panel1.Enabled = flag;
            splitContainerPMM.Panel2.Enabled = flag;
            MainLayout.Enabled = flag;
            panel.Enabled = flag;
        }
        /// <summary>
        /// Disable current map tool.
        /// </summary>
        private void DisableCurrentMapTool()
        {
            // With no default tool set, nothing is disabled. The tool is also disabled only when
            // the tool type is Active or NonActive.
            if (!String.IsNullOrEmpty(DefaultActiveMapTool))
            {
                if (LANVARIO.Map.Manager.ThemeManager.Instance.mapToolType == MapToolType.Active || LANVARIO.Map.Manager.ThemeManager.Instance.mapToolType == MapToolType.NonActive)
                {
                    MapToolControl.DisableMapTool(DefaultActiveMapTool, false);
                }
            }
        }

        /// <summary>
        /// Gets or sets the MapData folder path.
        /// </summary>
        public string MapDataPath
        {
            get { return _mapDataPath; }
            set { _mapDataPath = value; }
        }
        /// <summary>
        /// Gets or sets the MapApp folder path.
        /// </summary>
        public string MapAppPath
        {
            get { return _mapAppPath; }
            set { _mapAppPath = value; }
        }

        /// <summary>
        /// Gets or sets the MapAppDatasets folder path.
        /// </summary>
        public string CRAMapDataPath
        {
            get { return _craMapDataPath; }
            set { _craMapDataPath = value; }
        }

        /// <summary>
        /// Gets or sets the zoom label.
        /// </summary>
        public string ZoomLabel { get; set; }

        /// <summary>
        /// Gets or sets the current user.
        /// </summary>
        public UserInfo CurrentUser
        {
            // The value is stored in MapState, not in this control, so every reader of MapState
            // sees the same user.
            get
            {
                return MapState.CurrentUser;
            }
            set
            {
                MapState.CurrentUser = value;
            }
        }

        /// <summary>
        /// Gets the MapInfo MapControl.
        /// </summary>
        public MapInfo.Windows.Controls.MapControl Map
        {
            get { return map; }
        }

        /// <summary>
        /// Gets the flag clip region tool.
        /// </summary>
        public bool IsClipRegionOn
        {
            // This always returns false.
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Gets the active map tool.
        /// </summary>
        public string ActiveMapTool
        {
            get
            {
                return _ActiveTool;
            }
        }

        /// <summary>
        /// Gets or sets the Preminum branch location map session.
        /// </summary>
        public bool IsPremiumBranchLocationMapSession { get; set; }

        /// <summary>
        /// Gets or sets the Premium Atlas map session
        /// </summary>
        public bool IsPremiumGridAtlasMapSession { get; set; }


        /// <summary>
        /// Gets or sets the Premium AssessmentArea map session.
        /// </summary>
        public bool IsPremiumAssessmentMapSession { get; set; }

        /// <summary>
        /// Gets or sets the Premium TimeScale map session.
        /// </summary>
        public bool IsPremiumTimeScaleMapSession { get; set; }

        /// <summary>
        /// Gets or sets the Premium GridAtlas base Map.
        /// </summary>
        public bool IsPremiumGridAtlasBaseMap { get; set; }

        /// <summary>
        /// Gets or sets the default database connection string.
        /// </summary>
        public string DefaultConnectionString { get; set; }

        /// <summary>
        /// Gets or sets the default map tool.
        /// </summary>
        public string DefaultActiveMapTool { get; set; }

        /// <summary>
        /// Gets or sets the default activity year.
        /// </summary>
        public int DefaultActivityYear { get; set; }

        /// <summary>
        /// Gets or sets the default census year.
        /// </summary>
        public int DefaultCensusYear { get; set; }

        /// <summary>
        /// Gets or sets the default export image type.
        /// </summary>
        public string DefaultExportImageType { get; set; }

        /// <summary>
        /// Gets or sets the default top boundary layer name.
        /// </summary>
        public string DefaultTopBoundaryLayerName { get; set; }

        /// <summary>
        /// Gets or sets the flag default legend visibility.
        /// </summary>
        public bool IsDefaultLegendVisibile { get; set; }

        /// <summary>
        /// Gets or sets the default thematic data element.
        /// </summary>
        public string DefaultThematicDataElement { get; set; }

        /// <summary>
        /// Gets or sets the default thematic data element source.
        /// </summary>
        public string DefaultThematicDataElementSource { get; set; }

        /// <summary>
        /// Get or sets the last saved map ID.
        /// </summary>
        public int lastSavedMapID
        {
            get;
            set;

        }

        /// <summary>
        /// Get or sets the last saved map ID.
        /// </summary>
        public int tempSavedMapID
        {
            get;
            set;

        }

        /// <summary>
        /// Gets or sets the last saved map name.
        /// </summary>
        public string lastSavedMapName
        {
            get;
            set;
        }
        public string tmpSavedMapName
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the default bank type filter.
        /// </summary>
        public string DefaultBankTypeFilter { get; set; }

        /// <summary>
        /// Gets or sets the default regulatory agency filter
        /// </summary>
        public string DefaultRegulatoryAgencyFilter { get; set; }

        /// <summary>
        /// Gets or sets the default displayed number institutions.
        /// </summary>
        public int DefaultDisplayedNumberInstitutions { get; set; }

        /// <summary>
        /// Gets or sets the default branch location radius in miles used for mapping.
        /// </summary>
        public double DefaultBranchLocationMappingRadiusInMiles { get; set; }

        /// <summary>
        /// Gets or sets the default number panels in the grid.
        /// </summary>
        public int DefaultNumberGridPanels { get; set; }

        /// <summary>
        /// Gets or sets the flag for visibility of grid panel numbers.
        /// </summary>
        public bool IsGridPanelNumbersVisibile { get; set; }

        /// <summary>
        /// Gets or sets the flag outside asssessment tracts visible.
        /// </summary>
        public bool IsOutsideAssessmentTractsVisible { get; set; }

        /// <summary>
        /// Gets or sets the default outside Assessment areas buffer size in miles.
        /// </summary>
        public double DefaultOutsideAssessmentTractsBufferInMiles { get; set; }

        /// <summary>
        /// Gets or sets the default address search zoom level in miles.
        /// </summary>
        public int DefaultAddressSearchZoomInMiles { get; set; }

        /// <summary>
        /// Gets or sets the bank type filter List.
        /// </summary>
        public System.Collections.ArrayList BankTypeFilterList { get; set; }

        /// <summary>
        /// Gets or sets the regulatory Agency Filter List.
        /// </summary>
        public System.Collections.ArrayList RegulatoryAgencyFilterList { get; set; }

        /// <summary>
        /// Gets or sets the default bank branch color list.
        /// </summary>
        public System.Collections.ArrayList DefaultBankBranchColourList { get; set; }

        /// <summary>
        /// Gets or sets the default right click layer control protected layer list.
        /// </summary>
        public System.Collections.ArrayList DefaultRightClickLayerControlProtectedMapLayerList { get; set; }

        /// <summary>
        /// Gets or sets the UDF definition.
        /// </summary>
        public UdfDefinition UdfDef { get; set; }

        public System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter> DefaultFilterCollection { get; set; }

        /// <summary>
        /// Gets or sets the branch locations.
        /// </summary>
        public List<BranchLocation> BranchLocations { get; set; }

        /// <summary>
        /// Gets or sets the file name list.
        /// </summary>
        public string FileNameList { get; set; }

        /// <summary>
        /// Gets or sets the radius.
        /// </summary>
        public string Radius { get; set; }

        /// <summary>
        /// Gets or sets the default LAR Info.
        /// </summary>
        public DefaultLarInfo DefaultLar { get; set; }

        /// <summary>
        /// Gets or sets the last LAR Info.
        /// </summary>
        internal System.Collections.ObjectModel.Collection<WKFS.Wiz.Context.Filter> LastFilterCollection { get; set; }

        /// <summary>
        /// Gets or sets the last LAR Info.
        /// </summary>
        internal DefaultLarInfo LastLar { get; set; }

        /// <summary>
        /// Gets or sets the is Layer Control Layer Options Link Clicked.
        /// </summary>
        internal bool IsLayerControlLayerOptionsLinkClicked { get; set; }

        /// <summary>
        /// Gets or sets the Last Connection String Used.
        /// </summary>
        internal string LastConnectionStringUsed { get; set; }

        /// <summary>
        /// Gets or sets the DefaultZoomCenterInfo.
        /// </summary>
        public DefaultZoomCenterInfo DefaultZoomCenter { get; set; }

        /// <summary>
        /// Gets or sets the DefaultOverlayThemeSettingsInfo.
        /// </summary>
        public DefaultOverlayThemeSettingsInfo DefaultOverlayThemeSettings { get; set; }

        /// <summary>
        /// Gets or sets the DefaultRangeThemeSettingsInfo.
        /// </summary>
        public DefaultRangeThemeSettingsInfo DefaultRangeThemeSettings { get; set; }

        /// <summary>
        /// Gets or sets the DefaultRangeThemeColourListInfo.
        /// </summary>
        public DefaultRangeThemeColourListInfo DefaultRangeThemeColourList { get; set; }

        /// <summary>
        /// Gets or sets the DefaultRangeThemeColourStartEndInfo.
        /// </summary>
        public DefaultRangeThemeColourStartEndInfo DefaultRangeThemeColourStartEnd { get; set; }

        /// <summary>
        /// Gets or sets the DefaultOverlayThemeFillStyleListInfo.
        /// </summary>
        public DefaultOverlayThemeFillStyleListInfo DefaultOverlayThemeFillStyleList { get; set; }

        /// <summary>
        /// Gets or sets the DefaultOverlayThemeForegroundColourListInfo.
        /// </summary>
        public DefaultOverlayThemeForegroundColourListInfo DefaultOverlayThemeForegroundColourList { get; set; }

        /// <summary>
        /// Gets or sets the DefaultPieChartColourListInfo.
        /// </summary>
        public DefaultPieChartColourListInfo DefaultPieChartColourList { get; set; }

        /// <summary>
        /// Gets or sets the DefaultPieChartSettingsInfo.
        /// </summary>
        public DefaultPieChartSettingsInfo DefaultPieChartSettings { get; set; }

        /// <summary>
        /// Gets or sets the DefaultDotDensitySettingsInfo.
        /// </summary>
        public DefaultDotDensitySettingsInfo DefaultDotDensitySettings { get; set; }
                
        /// <summary>
        /// Gets or sets the DefaultOutlineStyleInfo.
        /// </summary>
        public DefaultOutlineStyleInfo DefaultOutlineStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultUserDefinedFeaturesStyleInfo.
        /// </summary>
        public DefaultUserDefinedFeaturesStyleInfo DefaultUserDefinedFeaturesStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultPrintLayoutSettingsInfo.
        /// </summary>
        public DefaultPrintLayoutSettingsInfo DefaultPrintLayoutSettings { get; set; }

        /// <summary>
        /// Gets or sets the DefaultDataLabelSettingsInfo.
        /// </summary>
        public DefaultDataLabelSettingsInfo DefaultDataLabelSettings { get; set; }

        /// <summary>
        /// Gets or sets the DefaultBranchLocationMappingBufferStyleInfo.
        /// </summary>
        public DefaultBranchLocationMappingBufferStyleInfo DefaultBranchLocationMappingBufferStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultBranchLocationMappingBankStyleInfo.
        /// </summary>
        public DefaultBranchLocationMappingBankStyleInfo DefaultBranchLocationMappingBankStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultGridBorderStyleInfo
        /// </summary>
        public DefaultGridBorderStyleInfo DefaultGridBorderStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultTimeScaleMappingSymbolStyleInfo
        /// </summary>
        public DefaultTimeScaleMappingSymbolStyleInfo DefaultTimeScaleMappingSymbolStyle { get; set; }

        /// <summary>
        /// Gets or sets the DefaultCustCoordSymbolStyleInfo
        /// </summary>
        public DefaultCustCoordSymbolStyleInfo DefaultCustCoordSymbolStyle { get; set; }

        /// <summary>
        /// Gets or sets the flag whether the legend is visible.
        /// </summary>
        public bool IsLegendVisible { get; set; }

        /// <summary>
        /// Gets or sets the flag whether the outline is selected.
        /// </summary>
        public bool IsOutlineSelected { get; set; }


        /// <summary>
        /// Open the existing map.
        /// </summary>
        public void OpenExistingMap()
        {
            // Opens the settings form with its saved-maps tab selected. LoadNewMap passes false to
            // the same call.
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                mapConfigSettingForm1.BringToFront();
                mapConfigSettingForm1.Show();
                mapConfigSettingForm1.SetSelectedTab(true);
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }
        /// <summary>
        /// Clean map before loading saved map.
        /// </summary>
        /// <param name="useAsTemplate">Use as template flag.</param>
        public void CleanupBeforeLoadingSavedMap(bool useAsTemplate)
        {
            // Clears cosmetic shapes, outlines, selections and theme flags, so a saved map or
            // template loads onto a blank map.
            DeleteAllCosmeticFeatures();
            ClearOutline();
            _shapeManager.ClearDisplaySelectedLayer();
            DisplaySelectedChanged(false);
            DisplaySelectedAreaChanged(false);

            LANVARIO.Map.Manager.ThemeManager.Instance.IsRangeThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsOverlayThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsDotDensityThemeOnMap = false;
            LANVARIO.Map.Manager.ThemeManager.Instance.IsPieChartThemeOnMap = false;

            // Cleanup the Labels on a Saved Map/Template Load
            if (!useAsTemplate)
            {
                mapConfigSettingForm1.CleanCustomArea();
            }
            mapConfigSettingForm1.CleanLabelsFromMap();

            mapConfigSettingForm1.CleanPieThematicfromMap();
            mapConfigSettingForm1.CleanRangeThematicfromMap();
            mapConfigSettingForm1.CleanDotDensityThematicfromMap();
            mapConfigSettingForm1.CleanThematicOverlayfromMap();

            CleanupCBank2Layer();
            RemovePreminumMappingModule();
            HideTimeScaleLayer();
            EnableAllPMMControls();
            LANVARIO.Map.Controls.Custom_coordinate_Branch.SelectedbranchFileList.Clear();
        }
        /// <summary>
        /// Cleanup the temporary CBank2 layer that gets attached to the map.
        /// </summary>
        public void CleanupCBank2Layer()
        {
            // The cbank2 layer is removed from the map before its table is closed, so no layer is
            // left pointing at a closed table.
            FeatureLayer cbank2Layer = this.Map.Map.Layers["cbank2"] as FeatureLayer;
            if (cbank2Layer != null)
            {
                this.Map.Map.Layers.Remove(cbank2Layer);
            }

            Table table = Session.Current.Catalog.GetTable("cbank2");
            if (table != null)
            {
                table.Close();
            }
        }
        /// <summary>
        /// Loads the new map.
        /// </summary>
        public void LoadNewMap()
        {
            // Resets the map to the defaults and clears every tree, theme, cosmetic and premium
            // state. The progress bar runs from 20 to 100 along the way.
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                ShowProgressBar();
                SetProgressBarValue(20);
                mapConfigSettingForm1.HideTreeControls();
                SetProgressBarValue(40);
                CustomLabelHelper.Instance.HideDataLabelsTreeView();
                SetProgressBarValue(50);
                mapConfigSettingForm1.Hide();
                ThemeManager.Instance.RestoreSaveMap = false;
                LANVARIO.Map.Manager.ThemeManager.Instance.IsRefeshMap = false;
                if (layerTreeControl != null)
                    layerTreeControl.Hide();
                // Lookup tables and file nodes are cleared before LoadDefaultMap, so the default
                // load does not reuse entries from the previous map.
                MapState.MapLayerControl_LookupTable.Clear();
                MapState.treeNodeListForCurrentFileDataSet.Clear();
                mapConfigSettingForm1.DeleteAllCurrentFileNodes();
                LoadDefaultMap();
                SetProgressBarValue(80);
                mapConfigSettingForm1.BringToFront();
                mapConfigSettingForm1.Show();
                mapConfigSettingForm1.SetSelectedTab(false);
                SetProgressBarValue(90);
                mapConfigSettingForm1.CleanAllTreeStates();
                mapConfigSettingForm1.SetToolTip();
                mapConfigSettingForm1.collapseAllTrees();
                if (CurrentUser.IsPremimumMapLicensned)
                    EnableAllPMMControls();
                // Cosmetic Layer Clean Up
                _shapeManager.DeleteCosmeticLayer();
                SetProgressBarValue(100);
                _shapeManager.CreateCosmeticLayer();
                // PMM Session Clean Up
                RemovePreminumMappingModule();
                //diable all selected area
                UnselectAllMapAreas();
                ClearOutline();
                //if we are partially loaded with Atlas then thi allows us to update grid panel info such that when we reopen the palt it will use the same usersettings
                HideGridAtlasMap();
                VerticalGridSize = DefaultNumberGridPanels;
                HorizontalGridSize = DefaultNumberGridPanels;
                LANVARIO.Map.Manager.ThemeManager.Instance.custCoord.PopulateCoordinateFile();
                HideProgressBar();
                LANVARIO.Map.Manager.ThemeManager.Instance.IsRangeThemeOnMap = false;
                LANVARIO.Map.Manager.ThemeManager.Instance.IsOverlayThemeOnMap = false;
                LANVARIO.Map.Manager.ThemeManager.Instance.IsDotDensityThemeOnMap = false;
                LANVARIO.Map.Manager.ThemeManager.Instance.IsPieChartThemeOnMap = false;
                // calling this to avoid exception while program loads with the default setteings.
                CustomLabelHelper.Instance.StateOfForm.MapView = true;
                Session.Current.Selections.DefaultSelection.Clear();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                // The finally block always shows the legend and records the map as last saved,
                // even if the reset fails partway.
                isLegendOnMap = true;
                ShowLegendOnMap();
                SaveLastSavedMap(true);
            }
        }

    }
}
