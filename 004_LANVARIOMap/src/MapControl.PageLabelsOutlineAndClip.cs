/*
 * Holds the MapControl members that read stored print-layout settings, control label visibility,
 * and draw outline and clip-region features on dedicated map layers. Three readers fetch an XML
 * string for a saved map and layout key from the database and deserialize it into a title layout,
 * printer settings or page settings. AddAutoLabelSource records visible label sources in
 * MapState.AutoLabelLayerList, and DeleteAllFeatureLabels later leaves those aliases alone when it
 * hides labels. When there is a selection, Outline and SetClipRegion compare selections by
 * combined polygon area and build from one of them, writing either an outline onto "Outline" or a
 * world-minus-region mask onto "Selected_Area". The legacy variants load the same kinds of
 * features from .tab files under CRAMapDataPath, and every public method sends exceptions to the
 * exception policy and shows a message box.
 */
using DataTable = System.Data.DataTable;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using MapInfo.Geometry;
using MapInfo.Windows.Dialogs;
using MapInfo.Mapping;
using System.Linq;
using MapInfo.Engine;
using MapInfo.Styles;
using MapInfo.FeatureProcessing;
using System.Xml.Serialization;
using System.IO;
using LANVARIO.Map.Controls;
using MapInfo.Data;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using static LANVARIO.Map.Controls.MapPrintLayout;
using System.Drawing.Printing;
using Leadtools;
using Leadtools.Codecs;
using System.Web;
using System.CodeDom;
using System.Xml.Linq;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {

        #region Page Setting Properties

        /// <summary>
        /// Reads the stored title layout for one saved map and layout key. Returns null when the
        /// database gives back null or an empty string. It also returns null when deserialization
        /// throws, unless the exception policy rethrows.
        /// </summary>
        private LANVARIO.Map.Controls.MapPrintLayout.TitleLayoutValue GetTitleLayoutValue(Int32 savedMapID, PrintLayoutKeys layoutKey)
        {
            LANVARIO.Map.Controls.MapPrintLayout.TitleLayoutValue titleLayoutValue = null;

            // The same database call serves all three readers, so the layout key decides which XML
            // document comes back.
            string printLayoutSettingsFromDB = SQLDBManager.Instance.GetPrintLayoutSettingsFromDB(savedMapID, layoutKey);
            if (!string.IsNullOrEmpty(printLayoutSettingsFromDB))
            {
                // Every occurrence of this literal text is removed from the raw string before it
                // is turned into bytes, so the serializer never sees it.
                printLayoutSettingsFromDB = printLayoutSettingsFromDB.Replace("&#x1", "");
                // The string is converted to UTF-8 bytes so XmlSerializer can read it from an
                // in-memory stream.
                using (var stream = new MemoryStream(MapState.StringToUTF8ByteArray(printLayoutSettingsFromDB)))
                {
                    try
                    {
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(LANVARIO.Map.Controls.MapPrintLayout.TitleLayoutValue));
                        titleLayoutValue = (LANVARIO.Map.Controls.MapPrintLayout.TitleLayoutValue)xmlSerializer.Deserialize(stream);
                    }
                    catch (Exception ex)
                    {
                        // Failures are only logged through the policy, so titleLayoutValue stays
                        // null and the caller gets null instead of an exception.
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (stream != null)
                        {
                            stream.Flush();
                            stream.Close();
                        }
                    }
                }
            }
            return titleLayoutValue;
        }

        /// <summary>
        /// Follows the same fetch, clean and deserialize steps as GetTitleLayoutValue, but targets
        /// PrinterSettings. Null comes back for an empty record or a failed parse.
        /// </summary>
        private PrinterSettings GetPrinterSettings(Int32 savedMapID, PrintLayoutKeys layoutKey)
        {
            PrinterSettings printerSettings = null;
            string printLayoutSettingsFromDB = SQLDBManager.Instance.GetPrintLayoutSettingsFromDB(savedMapID, layoutKey);
            if (!string.IsNullOrEmpty(printLayoutSettingsFromDB))
            {
                printLayoutSettingsFromDB = printLayoutSettingsFromDB.Replace("&#x1", "");
                using (var stream = new MemoryStream(MapState.StringToUTF8ByteArray(printLayoutSettingsFromDB)))
                {
                    try
                    {
                        // The stored XML must match how XmlSerializer writes PrinterSettings, or
                        // Deserialize throws and null is returned.
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(PrinterSettings));
                        printerSettings = (PrinterSettings)xmlSerializer.Deserialize(stream);
                    }
                    catch (Exception ex)
                    {
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (stream != null)
                        {
                            stream.Flush();
                            stream.Close();
                        }
                    }
                }
            }
            return printerSettings;
        }

        /// <summary>
        /// Follows the same steps as the two readers above, but produces PageSettings. Null means
        /// no stored record or a failed parse.
        /// </summary>
        private PageSettings GetPageSettings(Int32 savedMapID, PrintLayoutKeys layoutKey)
        {
            PageSettings pageSettings = null;
            string printLayoutSettingsFromDB = SQLDBManager.Instance.GetPrintLayoutSettingsFromDB(savedMapID, layoutKey);
            if (!string.IsNullOrEmpty(printLayoutSettingsFromDB))
            {
                printLayoutSettingsFromDB = printLayoutSettingsFromDB.Replace("&#x1", "");
                using (var stream = new MemoryStream(MapState.StringToUTF8ByteArray(printLayoutSettingsFromDB)))
                {
                    try
                    {
                        XmlSerializer xmlSerializer = new XmlSerializer(typeof(PageSettings));
                        pageSettings = (PageSettings)xmlSerializer.Deserialize(stream);
                    }
                    catch (Exception ex)
                    {
                        ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        if (stream != null)
                        {
                            stream.Flush();
                            stream.Close();
                        }
                    }
                }
            }
            return pageSettings;
        }

        #endregion

        #region LANVARIO Map Controls
        /// <summary>
        /// Turns off labels and clears their modifiers on the "Labels" and "LANVARIODataLabelLayer"
        /// layers. Sources whose alias is in MapState.AutoLabelLayerList keep their labels.
        /// </summary>
        public void DeleteAllFeatureLabels()
        {
            // Logs the declaring type and method name at entry. The same pattern opens most
            // methods here.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // Sends an Escape keystroke to the focused window and waits for it to be processed
                // before any label layer is touched.
                SendKeys.SendWait("{ESC}");
                // The filter yields only label layers, and the switch acts only on the two layer
                // names it lists. Any other label layer is left unchanged.
                foreach (LabelLayer labelLayer in this.map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                {
                    if (labelLayer != null)
                    {
                        switch (labelLayer.Name)
                        {
                            case ("Labels"):
                                for (int i = 0; i < labelLayer.Sources.Count; i++)
                                {
                                    // AutoLabelLayerList is keyed by source alias, and
                                    // AddAutoLabelSource fills it. Sources found there keep their
                                    // labels.
                                    if (!MapState.AutoLabelLayerList.ContainsKey(labelLayer.Sources[i].Alias))
                                    {
                                        // Turning visibility off and clearing the modifiers hides
                                        // the labels and also drops any per-feature label changes
                                        // stored on the source.
                                        labelLayer.Sources[i].DefaultLabelProperties.Visibility.Enabled = false;
                                        labelLayer.Sources[i].Modifiers.Clear();
                                    }
                                }
                                // Only the "Labels" case asks the map to redraw.
                                map.Invalidate();
                                break;
                            case "LANVARIODataLabelLayer":
                                for (int i = 0; i < labelLayer.Sources.Count; i++)
                                {
                                    // On this layer, a source whose Name contains "LabelSorce" is
                                    // skipped whatever the auto-label list says.
                                    if (!labelLayer.Sources[i].Name.Contains("LabelSorce") && !MapState.AutoLabelLayerList.ContainsKey(labelLayer.Sources[i].Alias))
                                    {
                                        labelLayer.Sources[i].DefaultLabelProperties.Visibility.Enabled = false;
                                        labelLayer.Sources[i].Modifiers.Clear();
                                    }
                                }
                                break;
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Delete All Feature Labels Exception: " + ex.Message);
            }



        }

        /// <summary>
        /// Stores the alias of each "Labels" source whose labels are currently enabled, with the
        /// value true, so that DeleteAllFeatureLabels spares it. Disabled sources are not removed
        /// from the list.
        /// </summary>
        private void AddAutoLabelSource()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                foreach (LabelLayer labelLayer in this.map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                {
                    if (labelLayer != null)
                    {
                        if (labelLayer.Name == "Labels")
                        {
                            for (int i = 0; i < labelLayer.Sources.Count; i++)
                            {
                                // Only sources with visible labels are recorded, and other label
                                // layers are ignored.
                                if (labelLayer.Sources[i].DefaultLabelProperties.Visibility.Enabled == true)
                                {
                                    if (MapState.AutoLabelLayerList.ContainsKey(labelLayer.Sources[i].Alias))
                                    {
                                        // Removing any existing entry first keeps one entry per
                                        // alias, so Add never meets a key that is already there.
                                        MapState.AutoLabelLayerList.Remove(labelLayer.Sources[i].Alias);
                                    }
                                    MapState.AutoLabelLayerList.Add(labelLayer.Sources[i].Alias, true);
                                }
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Delete All Feature Labels Exception: " + ex.Message);
            }



        }

        public void DeleteAllCosmeticFeatures()
        {

            try
            {
                SendKeys.SendWait("{ESC}");
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                // Turns off the grid atlas before ShowHideGrid runs. After that the cosmetic layer
                // is emptied.
                DisplayGridAtlas(false);
                ShowHideGrid();
                _shapeManager.ClearCosmeticLayer();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Delete All Cosmetic Features Exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Draws one outline feature on the "Outline" layer. In premium mapping it uses the whole
        /// LANVARIOThemeLayer table. Otherwise it uses the selected polygon collection with the
        /// largest combined area.
        /// </summary>
        public void Outline(bool isPremiumMapping)
        {
            // Declared outside the try so the finally block can clear and close whichever
            // collection was chosen.
            IResultSetFeatureCollection outlineFeatureCollection = null;
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                GeometryColumn objColumn = null;
                FeatureProcessor processor = null;
                Feature resultFeature = null;
                // Holds one area in square miles per position in the default selection, so the
                // index of the largest value also indexes the selection.
                List<double> iarea = new List<double>();

                // if no selection is performed and not premium mapping then return.
                if (!isPremiumMapping && MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count == 0)
                {
                    return;
                }

                DisplayGridAtlas(false);
                ShowHideGrid();
                // Creates the "Outline" layer before any lookup, because the layer is fetched by
                // name further down.
                _shapeManager.CreateOutlineLayer();

                if (isPremiumMapping) // code added so that in the case of Premium Map the outline is the same as the LANVARIOThemeLayer.
                {
                    SearchInfo searchInfo = SearchInfoFactory.SearchAll();
                    searchInfo.QueryDefinition.SetColumns(new string[] { "*" });
                    // If the theme table is not open, the collection stays null and nothing is
                    // drawn, although the grid and outline-layer steps above have already run.
                    if (MapInfo.Engine.Session.Current.Catalog.GetTable("LANVARIOThemeLayer") != null)
                        outlineFeatureCollection = MapInfo.Engine.Session.Current.Catalog.Search("LANVARIOThemeLayer", searchInfo);
                }
                else
                {
                    // With exactly one selection, that selection is used as it is, with no
                    // geometry-type check and no area comparison.
                    if (MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count > 1)
                    {
                        //Create Feature Colletion with more area.
                        //Find Area.
                        for (int i = 0; i < MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count; i++)
                        {
                            // Selections that added no area entry get -1, so iarea position i
                            // matches selection position i and a measured selection wins.
                            while (iarea.Count < i)
                            {
                                iarea.Add(-1);
                            }
                            // The geometry column is looked up by the name "obj". Tables without
                            // it get no area entry and are padded later.
                            objColumn = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i].Table.TableInfo.Columns["obj"] as GeometryColumn;
                            if (objColumn != null)
                            {
                                // The geometry type is compared by its string form, and only
                                // polygon and multipolygon tables are measured.
                                if (objColumn.PredominantGeometryType.ToString() == "Polygon" || objColumn.PredominantGeometryType.ToString() == "MultiPolygon")
                                {
                                    // Selections whose alias contains "DataLabelInfoTips" are
                                    // skipped, so they never become the outline.
                                    if (MapInfo.Engine.Session.Current.Selections.DefaultSelection[i].Alias.Contains("DataLabelInfoTips"))
                                    {
                                        continue;
                                    }

                                    outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i];

                                    // A multi-feature selection is combined only to measure its
                                    // area. If Combine or the MultiPolygon cast throws, the area
                                    // counts as 0, which still ranks above the -1 placeholders.
                                    if (outlineFeatureCollection.Count > 1)
                                    {
                                        processor = new FeatureProcessor();
                                        try
                                        {
                                            resultFeature = processor.Combine(outlineFeatureCollection);
                                            iarea.Add(((MultiPolygon)resultFeature.Geometry).Area(AreaUnit.SquareMiles));
                                        }
                                        catch (Exception ex)
                                        {
                                            iarea.Add(0);
                                        }

                                    }
                                    else
                                    {
                                        // With a single feature, its own geometry is measured, and
                                        // the cast assumes it is a MultiPolygon. An empty
                                        // selection adds no entry.
                                        foreach (Feature item in outlineFeatureCollection)
                                        {
                                            resultFeature = (Feature)item;
                                            iarea.Add(((MultiPolygon)resultFeature.Geometry).Area(AreaUnit.SquareMiles));
                                        }
                                    }
                                }
                            }
                        }

                        // Trailing selections with no entry are padded with -1 so the list length
                        // matches the selection count.
                        while (iarea.Count < MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count)
                        {
                            iarea.Add(-1);
                        }

                        //select the selection whose area is greater
                        double maxarea = iarea.Max<double>();
                        // Example: selections [points, polygon 5 sq mi, DataLabelInfoTips, polygon
                        // 8 sq mi] give [-1, 5, -1, 8], the maximum is 8 and idx is 3. On a tie,
                        // IndexOf returns the first index.
                        int idx = iarea.IndexOf(maxarea);
                        outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[idx];
                    }
                    else
                    {
                        outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[0];
                    }
                }

                // Lets pending window messages run before the progress bar is shown.
                Application.DoEvents();

                if (outlineFeatureCollection != null)
                {
                    if (outlineFeatureCollection.Count > 0)
                    {
                        ShowProgressBar();
                        SetProgressBarValue(20);

                        // Several features are merged into one feature, so one outline geometry is
                        // inserted. With a single feature, that feature is used directly.
                        if (outlineFeatureCollection.Count > 1)
                        {
                            // Combining Objects.
                            processor = new FeatureProcessor();
                            resultFeature = processor.Combine(outlineFeatureCollection);
                            SetProgressBarValue(40);
                        }
                        else
                        {
                            foreach (Feature item in outlineFeatureCollection)
                            {
                                resultFeature = (Feature)item;
                            }
                        }


                        //Set Style
                        FeatureLayer layer = this.map.Map.Layers["Outline"] as FeatureLayer;
                        {
                            AreaStyle style = null;
                            style = _shapeManager.CreateOutlineStyles(this.DefaultOutlineStyle);
                            SetProgressBarValue(60);
                            // Only the geometry is kept, and it gets the style built from
                            // DefaultOutlineStyle, so the source feature's own style and columns
                            // are not copied.
                            resultFeature = new Feature(resultFeature.Geometry, style);
                            //Insert Outline
                            layer.Table.InsertFeature(resultFeature);
                            SetProgressBarValue(80);
                            // Reloads the legend after the insert so the new outline can appear in
                            // it.
                            RefreshLoadLegend();
                            SetProgressBarValue(100);
                            HideProgressBar();

                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Sets the bar to 100 and hides it, so a failure does not leave the progress bar
                // on screen.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                SetProgressBarValue(100);
                HideProgressBar();
                MessageBox.Show("Outline Exception: " + ex.Message);
            }
            finally
            {
                // Clear and Close run on whichever collection was chosen, either the theme-layer
                // search result or a member of the default selection.
                if (outlineFeatureCollection != null)
                {
                    outlineFeatureCollection.Clear();
                    outlineFeatureCollection.Close();
                }
            }
        }

        public void LoadLegacyOutline(string outlineTabFileName)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // Builds the path as CRAMapDataPath, a directory separator, the given name, then
                // ".tab". A missing file means nothing happens and no message is shown.
                string tabPath = string.Concat(CRAMapDataPath, Path.DirectorySeparatorChar, outlineTabFileName, ".tab");
                if (File.Exists(tabPath))
                {
                    // Opens the file under the alias "OutlineLegacy". The search below then
                    // queries that alias.
                    Table outlineTable = MapInfo.Engine.Session.Current.Catalog.OpenTable(tabPath, "OutlineLegacy");

                    if (outlineTable != null)
                    {
                        SearchInfo searchInfo = SearchInfoFactory.SearchAll();
                        // Only the geometry column is requested, because each feature gets a fresh
                        // style and no attributes are kept.
                        searchInfo.QueryDefinition.SetColumns(new string[] { "MI_Geometry" });
                        IResultSetFeatureCollection outlineFeatureCollection = MapInfo.Engine.Session.Current.Catalog.Search(outlineTable.Alias, searchInfo);

                        if (outlineFeatureCollection.Count > 0)
                        {
                            _shapeManager.CreateOutlineLayer();
                            //Set Style
                            FeatureLayer layer = this.map.Map.Layers["Outline"] as FeatureLayer;
                            AreaStyle style = null;
                            style = _shapeManager.CreateOutlineStyles(this.DefaultOutlineStyle);
                            // Each geometry in the file becomes its own outline feature with the
                            // default outline style. Unlike Outline, nothing is combined here.
                            foreach (Feature item in outlineFeatureCollection)
                            {
                                Feature resultFeature = new Feature(((Feature)item).Geometry, style);
                                //Insert Outline
                                layer.Table.InsertFeature(resultFeature);
                            }
                            // The table is closed only after features were found and copied.
                            MapInfo.Engine.Session.Current.Catalog.CloseTable(outlineTable.Alias);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("LoadLegacyOutline Exception: " + ex.Message);
            }
        }

        //Get clip region Legacy
        public void SetLegacyClipRegion(string clipRegionTabFileName)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                FeatureLayer displaySelectedAreaLayer = null;
                Feature boundryFeature = null;
                // The flag is reset at the start. This method never sets it to true.
                bNoSelectionFound = false;
                string tabPath = string.Concat(CRAMapDataPath, Path.DirectorySeparatorChar, clipRegionTabFileName, ".tab");
                if (File.Exists(tabPath))
                {
                    Table clipRegionTable = MapInfo.Engine.Session.Current.Catalog.OpenTable(tabPath, "ClipRegionLegacy");

                    if (clipRegionTable != null)
                    {
                        SearchInfo searchInfo = SearchInfoFactory.SearchAll();
                        searchInfo.QueryDefinition.SetColumns(new string[] { "MI_Geometry" });
                        IResultSetFeatureCollection outlineFeatureCollection = MapInfo.Engine.Session.Current.Catalog.Search(clipRegionTable.Alias, searchInfo);

                        if (outlineFeatureCollection.Count > 0)
                        {
                            _shapeManager.CreateDisplaySelectedLayer();
                            // The mask layer is fetched by name right after it is created.
                            displaySelectedAreaLayer = this.map.Map.Layers["Selected_Area"] as FeatureLayer;

                            if (displaySelectedAreaLayer != null)
                            {
                                // Makes the mask layer neither selectable nor editable, so clicks
                                // do not pick up its features.
                                LayerHelper.SetSelectable(displaySelectedAreaLayer, false);
                                LayerHelper.SetEditable(displaySelectedAreaLayer, false);
                            }

                            if (boundryFeature == null)
                            {
                                // The rectangle spans the whole longitude and latitude range, -180
                                // to 180 and -90 to 90, in the map's display coordinate system.
                                DRect boundryRectangle = new DRect(-180, -90, 180, 90);
                                MapInfo.Geometry.Rectangle boundry = new MapInfo.Geometry.Rectangle(this.map.Map.GetDisplayCoordSys(), boundryRectangle);
                                AreaStyle style = new AreaStyle((BaseLineStyle)(new SimpleLineStyle(new LineWidth(2, 0), 2, Color.White)).Clone(), new SimpleInterior(1, Color.White, Color.White, true));
                                boundryFeature = new Feature(boundry, style);
                            }

                            //Clear Selection, Select Area LayerTable
                            MapInfo.Engine.Session.Current.Selections.DefaultSelection.Clear();
                            // Emptying the layer first means each call replaces the earlier clip
                            // region instead of adding to it.
                            displaySelectedAreaLayer.Table.Clear();

                            //Insert Outline
                            foreach (Feature item in outlineFeatureCollection)
                            {
                                // The file's features are inserted as they are, with no Difference
                                // against the world rectangle as SetClipRegion does.
                                displaySelectedAreaLayer.Table.InsertFeature(item);
                            }
                            // The white-bordered world rectangle goes in after the file's
                            // features.
                            displaySelectedAreaLayer.Table.InsertFeature(boundryFeature);
                            // Switches clip display on and reports the change. The empty-file
                            // branch below turns both off.
                            ClipRegionOnOff(true);
                            DisplaySelectedAreaChanged(true);
                        }
                        else
                        {
                            ClipRegionOnOff(false);
                            DisplaySelectedAreaChanged(false);
                            return;
                        }
                        MapInfo.Engine.Session.Current.Catalog.CloseTable(clipRegionTable.Alias);
                    }
                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("SetLegacyClipRegionException: " + ex.Message);
                ClipRegionOnOff(false);
                DisplaySelectedAreaChanged(false);
            }
        }

        public void ClearOutline()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // Clears the "Outline" layer and then reloads the legend so it matches.
                _shapeManager.ClearOutlineLayer();
                RefreshLoadLegend();
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Clear Outline Exception: " + ex.Message);
            }
        }

        /// <summary>
        /// Builds a mask on "Selected_Area" that covers the whole world except the chosen region.
        /// With a selection, the region is the selected collection with the largest area. With no
        /// selection, it is the whole LANVARIOThemeLayer. bNoSelectionFound is set when no region
        /// can be found.
        /// </summary>
        public void SetClipRegion()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            try
            {
                // Callers read bNoSelectionFound afterwards. It is set to true on each path below
                // that stops without a region.
                bNoSelectionFound = false;
                Feature boundryFeature = null;
                FeatureLayer displaySelectedAreaLayer = null;
                Feature displaySelectedAreaFeature = null;
                IResultSetFeatureCollection outlineFeatureCollection = null;
                FeatureProcessor processor = null;
                Feature resultFeature = null;
                // Lets pending window messages run before the mask layer is created.
                Application.DoEvents();
                _shapeManager.CreateDisplaySelectedLayer();
                // The mask layer is fetched by name right after it is created.
                displaySelectedAreaLayer = this.map.Map.Layers["Selected_Area"] as FeatureLayer;

                if (displaySelectedAreaLayer != null)
                {
                    LayerHelper.SetSelectable(displaySelectedAreaLayer, false);
                    LayerHelper.SetEditable(displaySelectedAreaLayer, false);
                }
                ShowProgressBar();
                SetProgressBarValue(0);

                if (MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count > 0)
                {

                    List<double> iarea = new List<double>();
                    GeometryColumn objColumn = null;
                    SetProgressBarValue(20);

                    // The result of CheckForValidLayers picks the branch. When it is true, each
                    // selection is measured. Otherwise only selections from known layers count.
                    if (CheckForValidLayers())
                    {
                        //Create one Feature Colletion with more area.
                        //Find Area.
                        for (int i = 0; i < MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count; i++)
                        {
                            objColumn = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i].Table.TableInfo.Columns["obj"] as GeometryColumn;
                            // Polygon tables are combined and measured. Other tables get 0, so the
                            // index into the list still matches the selection.
                            if (objColumn.PredominantGeometryType == MapInfo.Geometry.GeometryType.Polygon || objColumn.PredominantGeometryType == MapInfo.Geometry.GeometryType.MultiPolygon)
                            {
                                outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i];
                                //Combining Objects.
                                processor = new FeatureProcessor();
                                try
                                {
                                    resultFeature = processor.Combine(outlineFeatureCollection);
                                    iarea.Add(((MultiPolygon)resultFeature.Geometry).Area(AreaUnit.SquareMiles));
                                }
                                catch (Exception ex)
                                {
                                    // A failed combine or cast counts as area 0 instead of
                                    // stopping the method.
                                    iarea.Add(0);
                                }
                            }
                            else
                            {
                                iarea.Add(0);
                            }
                        }
                    }
                    else
                    {
                        // Here every selection gets a -1 entry, and only the source selection's
                        // entry is later replaced by a real area.
                        string alias = string.Empty;
                        FeatureLayer layer = null;
                        int sourceIndex = -1;
                        for (int i = 0; i < MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count; i++)
                        {
                            alias = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i].Alias;
                            // Matches the theme-layer alias without regard to case, while
                            // "DotDensity" is matched with case.
                            if (alias.ToUpper().Contains("LANVARIOThemeLayer".ToUpper()))
                            {
                                layer = (FeatureLayer)this.map.Map.Layers["LANVARIOThemeLayer"];
                            }
                            else if (alias.Contains("DotDensity"))
                            {
                                layer = (FeatureLayer)this.map.Map.Layers["LANVARIOTempDotDensityLayer"];
                            }
                            else if (alias.ToUpper().Contains("cbank2".ToUpper()))
                            {
                                layer = (FeatureLayer)this.map.Map.Layers["cbank2"];
                            }
                            else
                            {
                                // Every selection gets a placeholder below any real area, so
                                // only the source selection can hold the largest entry.
                                iarea.Add(-1);
                                continue;
                            }
                            // The layer variable is reassigned on each matching alias, so the last
                            // matching selection becomes the source.
                            if (layer != null)
                            {
                                outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i];
                                sourceIndex = i;
                            }
                            iarea.Add(-1);
                        }
                        if (layer != null)
                        {
                            //Combining Objects.
                            processor = new FeatureProcessor();
                            try
                            {
                                resultFeature = processor.Combine(outlineFeatureCollection);
                                // Example: selections [other, theme] give [-1, -1] and sourceIndex
                                // 1. An area of 12 then gives [-1, 12], so idx picks the theme
                                // selection.
                                iarea[sourceIndex] = ((MultiPolygon)resultFeature.Geometry).Area(AreaUnit.SquareMiles);
                            }
                            catch (Exception ex)
                            {
                                iarea[sourceIndex] = 0;
                            }

                        }
                        else
                        {
                            // When no selection comes from a known layer, the method reports "No
                            // Selection Found", sets the flag, turns clipping off and stops.
                            SetProgressBarValue(100);
                            HideProgressBar();
                            MessageBox.Show("No Selection Found");
                            bNoSelectionFound = true;
                            ClipRegionOnOff(false);
                            return;
                        }
                    }

                    SetProgressBarValue(40);
                    // In the measuring branch, this is null only when no selected table has
                    // polygon geometry.
                    if (outlineFeatureCollection == null)
                    {
                        SetProgressBarValue(100);
                        HideProgressBar();
                        MessageBox.Show("Can be performed only on MSA,County,State and Tract.");
                        bNoSelectionFound = true;
                        ClipRegionOnOff(false);
                        return;
                    }

                    if (iarea.Count < 0)
                    {
                        HideProgressBar();
                        return;
                    }

                    //select the boundry feature whose area is greater
                    double maxarea = iarea.Max<double>();
                    // Takes the first index that holds the largest area and then combines that
                    // whole selection into the region feature.
                    int idx = iarea.IndexOf(maxarea);
                    SetProgressBarValue(50);
                    outlineFeatureCollection = MapInfo.Engine.Session.Current.Selections.DefaultSelection[idx];
                    processor = new FeatureProcessor();

                    if (outlineFeatureCollection.Count > 0)
                    {
                        // An empty chosen collection is not combined.
                        resultFeature = processor.Combine(outlineFeatureCollection);
                    }
                    SetProgressBarValue(70);
                }
                else
                {
                    SetProgressBarValue(70);
                    // Without any selection, the region is every feature of the theme layer
                    // combined into one.
                    if ((FeatureLayer)this.map.Map.Layers["LANVARIOThemeLayer"] != null)
                    {
                        SearchInfo searchInfo = SearchInfoFactory.SearchAll();
                        searchInfo.QueryDefinition.SetColumns(new string[] { "*" });
                        outlineFeatureCollection = MapInfo.Engine.Session.Current.Catalog.Search("LANVARIOThemeLayer", searchInfo);

                        processor = new FeatureProcessor();
                        resultFeature = processor.Combine(outlineFeatureCollection);
                    }

                }

                // Stops here when no region feature could be produced, for example when there is
                // no selection and no theme layer.
                if (resultFeature == null)
                {
                    SetProgressBarValue(100);
                    HideProgressBar();
                    System.Windows.Forms.MessageBox.Show("No Selection Found");
                    bNoSelectionFound = true;
                    ClipRegionOnOff(false);
                    return;
                }

                if (boundryFeature == null)
                {
                    // This style differs from the legacy mask style, and it is the feature that
                    // gets the region cut out of it.
                    DRect boundryRectangle = new DRect(-180, -90, 180, 90);
                    MapInfo.Geometry.Rectangle boundry = new MapInfo.Geometry.Rectangle(this.map.Map.GetDisplayCoordSys(), boundryRectangle);
                    AreaStyle style = new AreaStyle(new SimpleLineStyle(2), new SimpleInterior(2, Color.White, Color.Black, false));
                    boundryFeature = new Feature(boundry, style);
                }

                if (displaySelectedAreaFeature == null)
                {
                    // A second world rectangle with the white border style is inserted after the
                    // cut-out mask.
                    DRect boundryRectangle = new DRect(-180, -90, 180, 90);
                    MapInfo.Geometry.Rectangle boundry = new MapInfo.Geometry.Rectangle(this.map.Map.GetDisplayCoordSys(), boundryRectangle);
                    AreaStyle style = new AreaStyle((BaseLineStyle)(new SimpleLineStyle(new LineWidth(2, 0), 2, Color.White)).Clone(), new SimpleInterior(1, Color.White, Color.White, true));
                    displaySelectedAreaFeature = new Feature(boundry, style);
                }

                //Clear Selection, Select Area LayerTable
                MapInfo.Engine.Session.Current.Selections.DefaultSelection.Clear();
                // Clears both the default selection and the mask table, so the old mask is gone
                // before the new one goes in.
                displaySelectedAreaLayer.Table.Clear();
                SetProgressBarValue(80);
                // Subtracting the region from the world rectangle leaves a mask that covers
                // everything outside the region.
                boundryFeature.Geometry = boundryFeature.Geometry.Difference(resultFeature.Geometry);


                //if the remaining area is empty (all of its bounds are zero) then return;
                if (boundryFeature.Geometry.Bounds.x1 == 0 && boundryFeature.Geometry.Bounds.x2 == 0 && boundryFeature.Geometry.Bounds.y1 == 0 && boundryFeature.Geometry.Bounds.y2 == 0)
                {
                    // A result whose bounds are all zero is treated as empty. The selection and
                    // mask table are already cleared at this point, so the layer is left empty.
                    return;
                }

                //Insert Outline
                displaySelectedAreaLayer.Table.InsertFeature(boundryFeature);
                // The cut-out mask is inserted first, then the full rectangle.
                displaySelectedAreaLayer.Table.InsertFeature(displaySelectedAreaFeature);
                // Switches clip display on only after both features are in the table.
                ClipRegionOnOff(true);

                SetProgressBarValue(100);
                HideProgressBar();
            }
            catch (Exception ex)
            {
                // Any failure turns clipping off after it is logged and shown.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                MessageBox.Show("Clip region Exception: " + ex.Message);
                ClipRegionOnOff(false);
            }
        }
        #endregion
    }
}
