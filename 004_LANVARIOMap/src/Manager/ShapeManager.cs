/*
 * Builds and tears down the temporary tables and map layers this map uses for outlines, user drawn
 * features, selected areas and plotted addresses, and keeps the current insert styles for points,
 * lines, polygons, rectangles, ellipses and text. Each layer follows the same pattern: look the
 * table up in the session catalog by alias, create it only if it is absent, then find or insert a
 * FeatureLayer of the same name, so repeated calls reuse what already exists. The Insert* style
 * properties are shared state: the constructor and CreateUserDefinedToolStyles seed them, the
 * picker methods replace them from modal dialogs, and SetInsertToolStyle or DisplayStylePicker
 * push them to the add tools as a CompositeStyle. Existing user features are found by MI_Key in
 * the "User Defined Features" table, and a row insert handler on that table fills the FontSize
 * column for new text. Most public methods log their own name and hand exceptions to the
 * Enterprise Library policy instead of rethrowing them.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Tools;
using MapInfo.Text;
using MapInfo.Geometry;
using MapInfo.Windows.Dialogs;
using MapInfo.Windows.Controls;

using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;

using Font = MapInfo.Styles.Font;
using Rectangle = MapInfo.Geometry.Rectangle;
using Point = MapInfo.Geometry.Point;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// Holds one MapControl and up to four style dialogs that are built on first use; disposing an
    /// instance disposes whichever of those dialogs were actually created.
    /// </summary>
    public class ShapeManager : IDisposable
    {
        #region Instantiate references

        /// <summary>
        /// Create required style picker dialog box references.
        /// </summary>
        private SymbolStyleDlg  _symbolStyleDlg = null;
        /// <summary>
        /// Like the symbol dialog, the line, area and text dialogs stay null until their picker
        /// method first runs, are then reused for every later call with their hidden controls still
        /// hidden, and are released only by Dispose.
        /// </summary>
        private LineStyleDlg    _lineStyleDlg = null;
        private AreaStyleDlg    _areaStyleDlg = null;
        private TextStyleDlg    _textStyleDlg = null;
        
        /// <summary>
        /// Set by Dispose(bool) so that repeated Dispose calls skip the dialog disposal after the
        /// first one.
        /// </summary>
        private bool disposed = false;

        #endregion

        #region Property setter definitions

        /// <summary>
        /// Forward reference to associated Map.
        /// </summary>
        private MapControl _mapControl { get; set; }

        /// <summary>
        /// Point style container used to insert points and store symbology settings.
        /// </summary>
        public BasePointStyle InsertSymbolStyle { get; set; }

        /// <summary>
        /// Line style container used to insert lines.
        /// </summary>
        public BaseLineStyle InsertLineStyle { get; set; }

        /// <summary>
        /// Area style container to insert polygons and store polygon style settings.
        /// </summary>
        public AreaStyle InsertPolygonStyle { get; set; }

        /// <summary>
        /// Area style container to insert rectangles and store rectangle style settings.
        /// </summary>
        public AreaStyle InsertRectangleStyle { get; set; }

        /// <summary>
        /// Area style container to insert ellipses and store ellipse style settings.
        /// </summary>
        public AreaStyle InsertEllipseStyle { get; set; }

        /// <summary>
        /// Text style container to insert text.
        /// </summary>
        public Font InsertTextStyle { get; set; }

        #endregion


        #region Constructor

        /// <summary>
        /// Stores the map and seeds every insert style with fixed defaults, so the pickers, which
        /// clone their argument, and SetInsertToolStyle have a non-null style to start from even if
        /// CreateUserDefinedToolStyles is never called.
        /// </summary>
        public ShapeManager(MapControl Map)
        {
            _mapControl = Map;

            Font fontStyle = new Font("Map Symbols", 8);
            // The default point symbol is character code 36 of the Map Symbols font, drawn in
            // black at size 8.
            InsertSymbolStyle = new FontPointStyle((short)36, fontStyle, (short)0, Color.Black, 8.0);

            // A one-pixel black line with pattern 2; the same pattern number is the fallback used
            // later by CreateOutlineStyles and CreateUserDefinedToolStyles when a configured
            // pattern is negative.
            InsertLineStyle = new SimpleLineStyle(new LineWidth(1, LineWidthUnit.Pixel), 2, Color.Black);

            // Each area style receives its own Clone of the line style as its border, with
            // interior pattern 1, so the polygon, rectangle and ellipse borders are separate
            // objects from InsertLineStyle and from one another.
            InsertPolygonStyle = new AreaStyle((BaseLineStyle)InsertLineStyle.Clone(), new SimpleInterior(1));

            InsertRectangleStyle = new AreaStyle((BaseLineStyle)InsertLineStyle.Clone(), new SimpleInterior(1));

            InsertEllipseStyle = new AreaStyle((BaseLineStyle)InsertLineStyle.Clone(), new SimpleInterior(1));

            // The default text font for new labels is black Arial Narrow at 8.25 with a white
            // background colour and no effect, decoration or case change.
            InsertTextStyle = new Font("Arial Narrow", 8.25, Color.Black, Color.White,
                                FontFaceStyle.Normal, FontWeight.Normal, TextEffect.None,
                                 TextDecoration.None, TextCase.Default, false, false);
        }

        #endregion


        #region Thematic Layer

        /// <summary>
        /// The Outline layer is removed from the map before its table is closed in the catalog, and
        /// each step is skipped when its object is not found, so calling this when neither exists
        /// only writes the log entry.
        /// </summary>
        public void DeleteOutlineLayer()
        {
            try
            {
                // Logs the reflected type followed by the method signature, for example
                // "LANVARIO.Map.Manager.ShapeManager.Void DeleteOutlineLayer()"; the same line
                // opens most methods in this class.
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // First, delete the layer (if it exists)
                FeatureLayer PolyOutlineLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Outline"];
                if (PolyOutlineLayer != null)
                {
                    _mapControl.Map.Map.Layers.Remove(PolyOutlineLayer);
                }

                // Then, delete the table
                MapInfo.Data.Table PolyOutlineTable = Session.Current.Catalog.GetTable("Outline");
                if (PolyOutlineTable != null)
                {
                    Session.Current.Catalog.CloseTable(PolyOutlineTable.Alias);
                }
            }
            catch (Exception e)
            {
                // The error is passed to the "ExceptionPolicy" policy and not rethrown, so the
                // caller continues as if the removal had completed.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of DeleteOutlineLayer()


        /// <summary>
        /// Finds or creates both the Outline table and its layer and returns the layer, or null
        /// when either cannot be obtained. The table is temporary, uses the map's display
        /// coordinate system and has one Name string column at index 0; a newly made layer is set
        /// unselectable so selection tools ignore its features.
        /// </summary>
        public FeatureLayer CreateOutlineLayer()
        {
            FeatureLayer PolyOutlineLayer = null;

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // See if the table already exists. If not, create it.
                MapInfo.Data.Table PolyOutlineTable = Session.Current.Catalog.GetTable("Outline");

                // A table already registered under the Outline alias is reused as it is, so
                // calling this again neither duplicates the table nor discards its rows.
                if (PolyOutlineTable == null)
                {
                    // Create a temp table...
                    TableInfo TableInfo = TableInfoFactory.CreateTemp("Outline", _mapControl.Map.Map.GetDisplayCoordSys());

                    // Add the required columns.
                    TableInfo.Columns.Insert(0, new Column("Name", MIDbType.String));

                    // Create the table based on specifications above.
                    PolyOutlineTable = Session.Current.Catalog.CreateTable(TableInfo);
                }
                // Nothing below can work without a table, so a failed creation ends here with
                // null.
                if (PolyOutlineTable == null) return null;

                // The layer is looked up separately because a table can exist without a layer, for
                // example after ClearOutlineLayer removed the layer but kept the table; only a
                // missing layer is rebuilt.
                PolyOutlineLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Outline"];
                if (PolyOutlineLayer == null)
                {
                    PolyOutlineLayer = new FeatureLayer(PolyOutlineTable, "Outline", "Outline");
                    if (PolyOutlineLayer != null)
                    {
                        LayerHelper.SetSelectable(PolyOutlineLayer, false);
                        // Inserted at position 0 of the layer collection;
                        // CreateDisplaySelectedLayer and CreatePlotAddressLayer insert at position
                        // 1, right after whatever layer holds position 0 at that moment.
                        _mapControl.Map.Map.Layers.Insert(0, PolyOutlineLayer);
                    }
                }

                if (PolyOutlineLayer == null) return null;
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            // After a handled exception this returns whatever had been assigned before the
            // failure, which may be a layer that was found or null.
            return PolyOutlineLayer;
        }       // End of CreateOutlineLayer()


        /// <summary>
        /// Empties the Outline table and takes its layer off the map while leaving the table open
        /// in the catalog, so a later CreateOutlineLayer reuses the empty table and only builds a
        /// new layer. When the table is missing nothing happens, even if a layer named Outline is
        /// still on the map.
        /// </summary>
        public void ClearOutlineLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                MapInfo.Data.Table PolyOutlineTable = Session.Current.Catalog.GetTable("Outline");
                if (PolyOutlineTable != null)
                {
                    PolyOutlineTable.Clear();

                    FeatureLayer PolyOutlineLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Outline"];
                    if (PolyOutlineLayer != null)
                    {
                        _mapControl.Map.Map.Layers.Remove("Outline");
                    }
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of ClearOutlineLayer()


        /// <summary>
        /// Turns configuration values into an AreaStyle for outlines, substituting defaults for
        /// unset or out-of-range values, and returns null when styleInfo is null or an exception is
        /// handled.
        /// </summary>
        public AreaStyle CreateOutlineStyles(MapControl.DefaultOutlineStyleInfo styleInfo)
        {
            AreaStyle areaStyle = null;
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (styleInfo != null)
                {
                    double lineWidth = 1.0d;
                    // A zero or negative width counts as unset and falls back to 1 pixel; 2.5, for
                    // example, is kept as 2.5.
                    if (styleInfo.LineWidth > 0.0d)
                    {
                        lineWidth = styleInfo.LineWidth;
                    }

                    int lineStyle = 2;
                    // Only negative pattern numbers count as unset and fall back to pattern 2;
                    // zero is accepted as given. The fill pattern below follows the same rule.
                    if (styleInfo.LineStyle >= 0)
                    {
                        lineStyle = styleInfo.LineStyle;
                    }

                    // Colour strings are read by GetColorFromString, so an empty or unreadable
                    // value becomes black.
                    Color lineColor = GetColorFromString(styleInfo.LineColor);

                    int fillStyle = 2;
                    if (styleInfo.FillStyle >= 0)
                    {
                        fillStyle = styleInfo.FillStyle;
                    }

                    Color fillColor = GetColorFromString(styleInfo.FillColor);

                    double transparency = 0.0d;
                    // Only values from 0 to 100 inclusive are accepted; anything else, such as 150
                    // or -5, falls back to 0.
                    if ((styleInfo.Transparency >= 0.0d) && (styleInfo.Transparency <= 100.0d))
                    {
                        transparency = styleInfo.Transparency;
                    }
                    // Scales the 0 to 100 value onto the alpha channel while keeping the RGB of
                    // fillColor: 0 gives alpha 0, 20 gives 51 and 100 gives 255, with
                    // Convert.ToInt32 rounding the product to the nearest integer.
                    Color fillColorWithTransparency = Color.FromArgb(Convert.ToInt32(transparency * 2.55), fillColor);

                    areaStyle = new AreaStyle((BaseLineStyle)new SimpleLineStyle(
                        new LineWidth(lineWidth, LineWidthUnit.Pixel), lineStyle, lineColor).Clone(),
                        new SimpleInterior(fillStyle, fillColorWithTransparency));
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return areaStyle;
        }       // End of CreateOutlineStyles()


        #endregion


        #region User Defined Features set up and Farm Out Functions

        /// <summary>
        /// Retrieve add tool if it exists else return null.
        /// </summary>
        /// <param name="toolName"></param>
        /// <returns></returns>
        private AddMapTool GetAddMapTool(string toolName)
        {
            AddMapTool addMapTool = null;
            // Both checks are needed: the key may be absent, or the tool stored under that name
            // may be some other kind of MapTool. Either case yields null, which SetInsertToolStyle
            // and DisplayStylePicker use to decide that no add tool is available.
            if (_mapControl.Map.Tools.ContainsKey(toolName))
            {
                if (_mapControl.Map.Tools[toolName] is AddMapTool)
                {
                    addMapTool = _mapControl.Map.Tools[toolName] as AddMapTool;
                }
            }
            return addMapTool;
        }       // End of GetAddMapTool()


        /// <summary>
        /// Applies a newly chosen style to one existing user defined feature identified by its
        /// MI_Key. Text goes through ChangeTextStyle, which rebuilds the text geometry; every other
        /// kind opens the picker named by styleToolName and writes the resulting CompositeStyle
        /// onto the feature. Nothing happens when the table or the feature is not found.
        /// </summary>
        public void ChangeFeatureStyle(string featureKey, string styleToolName, string insertToolName)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (styleToolName == "TextStyle")  // TextToolStyle
                {
                    ChangeTextStyle(featureKey);
                }
                else
                {
                    Table udfTable = Session.Current.Catalog.GetTable("User Defined Features");
                    if (udfTable == null) return;

                    // The key sits inside a quoted where clause, so EscapeSqlValue doubles any
                    // single quote first; a key of a'b gives the clause MI_Key = 'a''b'.
                    SearchInfo searchInfo = SearchInfoFactory.SearchWhere("MI_Key = '" + EscapeSqlValue(featureKey) + "'");
                    Feature feature = Session.Current.Catalog.SearchForFeature(udfTable, searchInfo);
                    if (feature != null)
                    {
                        // The picker also stores the choice in the matching shared Insert* style,
                        // so it becomes the default for the next inserted feature of that kind as
                        // well. A cancelled dialog still yields a composite built from the
                        // unchanged defaults, and that composite is written to the feature.
                        CompositeStyle insertStyle = DisplayUDFStylePicker(styleToolName, insertToolName);
                        feature.Style = insertStyle;
                        feature.Update();
                    }
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of ChangeFeatureStyle()


        // There is no state in this workflow, so open up all of the style pickers for this object.
        public CompositeStyle DisplayUDFStylePicker(string styleToolName, string insertToolName)
        {
            // Starts as an empty CompositeStyle, which is what is returned when styleToolName
            // matches no case or an exception is handled before a case finishes.
            CompositeStyle insertStyle = new CompositeStyle();

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // Built from the current text font before the switch so every case has a text part
                // to put into its composite.
                TextStyle insertTextStyle = new TextStyle(InsertTextStyle);

                switch (styleToolName)
                {
                    // Each case shows one picker, stores its result back into the matching Insert*
                    // property and assembles the composite from the current area, line, text and
                    // symbol styles; the rectangle and circle cases put their own area style in
                    // the area slot instead of InsertPolygonStyle.
                    case "PointStyle":     // PointToolStyle

                        InsertSymbolStyle = DisplaySymbolStylePicker(InsertSymbolStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "LineStyle":      // LineToolStyle

                        InsertLineStyle = DisplayLineStylePicker(InsertLineStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "PolygonStyle":   // PolygonToolStyle

                        InsertPolygonStyle = DisplayAreaStylePicker(InsertPolygonStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "RectangleStyle": // RectangleToolStyle

                        InsertRectangleStyle = DisplayAreaStylePicker(InsertRectangleStyle);
                        insertStyle = new CompositeStyle(InsertRectangleStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "CircleStyle":    // CircleToolStyle

                        InsertEllipseStyle = DisplayAreaStylePicker(InsertEllipseStyle);
                        insertStyle = new CompositeStyle(InsertEllipseStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "TextStyle":      // TextToolStyle
                    {
                        InsertTextStyle = DisplayTextStylePicker(InsertTextStyle);
                        // Rebuilt because the TextStyle made before the switch still wraps the
                        // font that the picker has just replaced.
                        insertTextStyle = new TextStyle(InsertTextStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return insertStyle;
        }       // End of DisplayUDFStylePicker()


        /// <summary>
        /// Lets the user restyle an existing text feature: its stored font is shown in the text
        /// picker and, when the result differs, the text is recreated with the new font at its old
        /// position and the FontSize column is rewritten. This method has no exception handling of
        /// its own, so failures reach the caller; ChangeFeatureStyle calls it inside its handler.
        /// </summary>
        public void ChangeTextStyle(string featureKey)
        {
            Table udfTable = Session.Current.Catalog.GetTable("User Defined Features");
            if (udfTable == null) return;

            SearchInfo searchInfo = SearchInfoFactory.SearchWhere("MI_Key = '" + EscapeSqlValue(featureKey) + "'");
            Feature feature = Session.Current.Catalog.SearchForFeature(udfTable, searchInfo);
            if (feature != null)
            {
                // Only features whose Style is a TextStyle are edited; a feature with any other
                // style is left unchanged.
                if (feature.Style is TextStyle)
                {
                    TextStyle featTextStyle = feature.Style as TextStyle;

                    // See if the FontSize has been set, if not we will have to set it based on old UDF schema value.
                    if (featTextStyle.Font.Size <= 0.0d)
                    {
                        // Fills in a missing font size from the FontSize column when its text
                        // parses as a double, so "12" gives 12, and uses 10 when the column cannot
                        // be parsed.
                        double fontSize = 0.0d;
                        if (double.TryParse(feature["FontSize"].ToString(), out fontSize))
                        {
                            featTextStyle.Font.Size = fontSize;
                        }
                        else
                        {
                            featTextStyle.Font.Size = 10.0d;
                        }
                    }

                    Font udfTextStyle = DisplayTextStylePicker(featTextStyle.Font);
                    // A cancelled dialog returns the very font object passed in, so Equals finds
                    // no change and the feature is not rewritten.
                    if (!udfTextStyle.Equals(featTextStyle.Font))
                    {
                        TextStyle insertTextStyle = new TextStyle(udfTextStyle);

                        // The replacement keeps the caption of the existing LegacyText and is
                        // anchored bottom-left at that text's centroid, in the map's display
                        // coordinate system, using the chosen font.
                        LegacyText legacyText = feature.Geometry as LegacyText;
                        Feature newText = new Feature(TextFactory.CreateLegacyText(_mapControl.Map.Map.GetDisplayCoordSys(), legacyText.Centroid,
                                                                                   MapInfo.Text.Alignment.BottomLeft, legacyText.Caption,
                                                                                   _mapControl.Map.Map, udfTextStyle), insertTextStyle);

                        // Replaces the stored row under the same key with the new geometry and
                        // style; the search that follows reads the row again before FontSize is
                        // written to it.
                        udfTable.UpdateFeature(feature.Key, newText, false);

                        // Only getting the table and search for the feature so that code consistency is observed
                        // and the font size gets set for this feature.
                        feature = Session.Current.Catalog.SearchForFeature(udfTable, searchInfo);
                        if (feature != null)
                        {
                            // FontSize is stored as text formatted with the current culture, for
                            // example 9.75 becomes "9.75", in a column created four characters
                            // wide by CreateCosmeticLayer.
                            feature["FontSize"] = insertTextStyle.Font.Size.ToString();

                            // Had to add this so that the DGT would display the text after being edited.
                            feature.Update();
                        }
                    }
                }
            }
        }       // End of ChangeTextStyle()


        /// <summary>
        /// Returns the MI_Key of the first selected text feature from the User Defined Features
        /// table whose bounding rectangle contains dpoint, or an empty string when the selection is
        /// empty or no text box contains the point. Selections from other tables and non-text
        /// features are skipped, and the selection itself is left untouched.
        /// </summary>
        public string GetTextKeyContainsPoint(DPoint dpoint)
        {
            if (Session.Current.Selections.DefaultSelection.Count == 0) return string.Empty;

            for (int idx = 0; idx < Session.Current.Selections.DefaultSelection.Count; idx++)
            {
                IResultSetFeatureCollection resultSelection = Session.Current.Selections.DefaultSelection[idx];
                if (resultSelection == null) continue;

                if (resultSelection.BaseTable.Alias != "User Defined Features") continue;

                foreach (Feature selectFeature in resultSelection)
                {
                    if (selectFeature.Geometry is LegacyText)
                    {
                        // Create a rectangle to search in.
                        Rectangle searchRect = new Rectangle(_mapControl.Map.Map.GetDisplayCoordSys(), selectFeature.Geometry.Bounds);
                        // The bounds are wrapped in a Rectangle in the display coordinate system
                        // so ContainsPoint tests the point against the whole text box.
                        if (searchRect.ContainsPoint(dpoint)) return selectFeature.Key.Value;
                    }
                }
            }
            return string.Empty;
        }       // End of GetTextKeyContainsPoint()


        /// <summary>
        /// Classifies the first feature of the first User Defined Features selection by geometry
        /// type, records its key with the matching style and add tool names in _mapControl.UdfDef,
        /// and then removes that selection from the default selection. Nothing is returned, so
        /// callers read UdfDef afterwards; it keeps its earlier value when no feature is recorded.
        /// </summary>
        public void GetUDFKeyContainsPoint(DPoint dpoint)
        {
            string styleToolName = null;
            string insertToolName = null;

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (Session.Current.Selections.DefaultSelection.Count > 0)
                {
                    for (int idx = 0; idx < Session.Current.Selections.DefaultSelection.Count; idx++)
                    {
                        IResultSetFeatureCollection resultSelection = Session.Current.Selections.DefaultSelection[idx];
                        if (resultSelection == null) continue;

                        if (resultSelection.BaseTable.Alias != "User Defined Features") continue;

                        // The return at the end of this loop body means only the first feature of
                        // this selection is examined, and selections after it are not visited on
                        // this call.
                        foreach (Feature selectFeature in resultSelection)
                        {
                            // A geometry of none of the listed types leaves both names null; it
                            // then goes through the bounds test below and, when the point lies
                            // inside, is recorded with null tool names.
                            if (selectFeature.Geometry is LegacyText)
                            {
                                styleToolName = "TextStyle";
                                insertToolName = "AddText";
                            }
                            else if (selectFeature.Geometry is Rectangle)
                            {
                                styleToolName = "RectangleStyle";
                                insertToolName = "AddRectangle";
                            }
                            else if (selectFeature.Geometry is MapInfo.Geometry.Ellipse)
                            {
                                styleToolName = "CircleStyle";
                                insertToolName = "AddCircle";
                            }
                            else if (selectFeature.Geometry is MultiPolygon)
                            {
                                styleToolName = "PolygonStyle";
                                insertToolName = "AddPolygon";
                            }
                            else if (selectFeature.Geometry is MultiCurve)
                            {
                                styleToolName = "LineStyle";
                                insertToolName = "AddLine";
                            }
                            else if (selectFeature.Geometry is Point)
                            {
                                styleToolName = "PointStyle";
                                insertToolName = "AddPoint";
                            }

                            // The point feature's centroid will not have a bounding box that encompasses the CurPosition point.
                            // Since the results have already been narrowed down (just a little bit) in the DisplayMouseCoordinates()
                            // function, the point feature can be returned and the user can decide whether to edit it or not.
                            if (styleToolName == "PointStyle")  // PointToolStyle
                            {
                                 _mapControl.UdfDef = new MapControl.UdfDefinition { key = selectFeature.Key.Value, styleToolName = styleToolName, insertToolName = insertToolName };
                            }
                            else
                            {
                                // Create a rectangle to search in.
                                Rectangle searchRect = new Rectangle(_mapControl.Map.Map.GetDisplayCoordSys(), selectFeature.Geometry.Bounds);
                                // For every kind except points, the feature is recorded only when
                                // dpoint falls inside its bounding rectangle.
                                if (searchRect.ContainsPoint(dpoint))
                                {
                                    _mapControl.UdfDef = new MapControl.UdfDefinition { key = selectFeature.Key.Value, styleToolName = styleToolName, insertToolName = insertToolName };
                                }
                            }

                            // Can only return one Table or one Selection
                            Session.Current.Selections.DefaultSelection.RemoveAt(idx);
                            // The selection at idx is removed whether or not UdfDef was set, so a
                            // later call starts from whatever selections remain.
                            return;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of GetUDFKeyContainsPoint()


        /// <summary>
        /// Attaches or detaches Cosmetic_RowInsertedEvent on the User Defined Features table, using
        /// the table's RowInsertHandlerEnabled custom property to remember the state so the handler
        /// is never added twice or removed when it is not attached. The property must already hold
        /// a bool, which CreateCosmeticLayer sets to false before its first call; unlike most
        /// methods here, the catch rethrows after the policy runs.
        /// </summary>
        public void SetCosmeticRowInsertHandler(bool turnItOn)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                Table cosmeticTable = Session.Current.Catalog.GetTable("User Defined Features");
                if (cosmeticTable != null)
                {
                    if (turnItOn)
                    {
                        // The cast unboxes the stored flag, so a property that was never set makes
                        // this throw, and the exception is reported and then rethrown.
                        if ((bool)cosmeticTable.CustomProperties["RowInsertHandlerEnabled"] == false)
                        {
                            cosmeticTable.RowInsertedEvent += new RowInsertedEventHandler(Cosmetic_RowInsertedEvent);
                            cosmeticTable.CustomProperties["RowInsertHandlerEnabled"] = true;
                        }
                    }
                    else
                    {
                        if ((bool)cosmeticTable.CustomProperties["RowInsertHandlerEnabled"] == true)
                        {
                            // A new delegate for the same instance method compares equal to the
                            // one added earlier, so this removes the existing subscription.
                            cosmeticTable.RowInsertedEvent -= new RowInsertedEventHandler(Cosmetic_RowInsertedEvent);
                            cosmeticTable.CustomProperties["RowInsertHandlerEnabled"] = false;
                        }
                    }
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
                throw;
            }
        }       // End of SetCosmeticRowInsertHandler()


        #region RowInsertHandler
        /// <summary>
        /// Runs after each row insert into the User Defined Features table while enabled. For a new
        /// text feature it writes the current insert font size into FontSize, which ChangeTextStyle
        /// reads back when a text style has no size. Other geometries are ignored, as are events
        /// whose sender is not a Table or whose key is null or empty.
        /// </summary>
        private void Cosmetic_RowInsertedEvent(object sender, RowInsertedTableEventArgs e)
        {
            Table table = null;

            if (sender is Table)
            {
                table = sender as Table;
            }

            if (table == null) return;

            if (e.Key == null) return;

            string featureID = e.Key.Value;
            if (string.IsNullOrEmpty(featureID)) return;


            // Set the FontSize in the feature
            SearchInfo searchInfo = SearchInfoFactory.SearchWhere("MI_Key = '" + EscapeSqlValue(featureID) + "'");
            // The inserted row is read back by key so its FontSize column can be set and saved.
            Feature feature = Session.Current.Catalog.SearchForFeature(table, searchInfo);
            if (feature == null) return;

            if (feature.Geometry is LegacyText)
            {
                // Uses the insert font because the text part of the composite placed on the add
                // tools by SetInsertToolStyle and DisplayStylePicker is built from
                // InsertTextStyle.
                feature["FontSize"] = InsertTextStyle.Size.ToString();

                // Had to add this after I debugged the PointToolStyle.
                feature.Update();
            }
        }       // End of Cosmetic_RowInsertedEvent()
        #endregion

        #endregion (End of User Defined Features set up and Farm Out Functions)

        #region User Defined Features Cosmetic Layer

        /// <summary>
        /// Deletes every row from the User Defined Features and plot address tables through their
        /// layers but leaves both layers and tables in place; a missing layer is skipped. After the
        /// exception policy runs it also shows the error text in a message box, which the other
        /// cleanup methods do not.
        /// </summary>
        public void ClearCosmeticLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                FeatureLayer userCosmeticsLayer = (FeatureLayer)_mapControl.Map.Map.Layers["User Defined Features"];
                if (userCosmeticsLayer != null)
                {
                    userCosmeticsLayer.Table.Clear();
                }

                FeatureLayer plotAddressLayer = (FeatureLayer)_mapControl.Map.Map.Layers["LANVARIOTempPlotAnAddress"];
                if (plotAddressLayer != null)
                {
                    plotAddressLayer.Table.Clear();
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");

                MessageBox.Show("Clear Cosmetic Layer Exception: " + e.Message);
            }
        }       // End of ClearCosmeticLayer()


        /// <summary>
        /// Removes the User Defined Features layer and then closes its table, each only when found.
        /// A later CreateCosmeticLayer then finds no table and builds a new one, seeding the
        /// handler flag and subscribing the handler again.
        /// </summary>
        public void DeleteCosmeticLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // First, delete the layer (if it exists)
                FeatureLayer userCosmeticsLayer = (FeatureLayer)_mapControl.Map.Map.Layers["User Defined Features"];
                if (userCosmeticsLayer != null)
                {
                    _mapControl.Map.Map.Layers.Remove(userCosmeticsLayer);
                }

                // Then, delete the table
                Table cosmeticTable = Session.Current.Catalog.GetTable("User Defined Features");
                if (cosmeticTable != null)
                {
                    Session.Current.Catalog.CloseTable(cosmeticTable.Alias);
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of DeleteCosmeticLayer()


        #region CosmeticLayer Set Up

        /// <summary>
        /// This function tries to create the Cosmetic Layer. If the layer has already been created and
        /// added to the working set, then the function returns the reference to that layer.
        /// </summary>
        /// <returns></returns>
        public FeatureLayer CreateCosmeticLayer()
        {
            // Holds the result across the try so a layer found or created before a handled
            // exception is still returned.
            FeatureLayer userCosmeticsLayer = null;

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // See if the table already exists. If not, create it.
                Table cosmeticTable = Session.Current.Catalog.GetTable("User Defined Features");
                if (cosmeticTable == null)
                {
                    // A new in-memory temporary table is built only when the catalog has none
                    // under this alias, so an existing table keeps its rows and its handler state.
                    TableInfoMemTable tableInfo = new TableInfoMemTable("User Defined Features");
                    tableInfo.Temporary = true;

                    // Add object column to table info
                    Column column = new GeometryColumn(_mapControl.Map.Map.GetDisplayCoordSys());
                    // The geometry column is named obj and uses the map's display coordinate
                    // system; the MI_Style column added next holds each feature's own style, which
                    // ChangeFeatureStyle and ChangeTextStyle overwrite.
                    column.Alias = "obj";
                    column.DataType = MIDbType.FeatureGeometry;
                    tableInfo.Columns.Add(column);

                    // Add column to contain customized/standardized style information
                    column = new Column();
                    column.Alias = "MI_Style";
                    column.DataType = MIDbType.Style;
                    tableInfo.Columns.Add(column);

                    column = new Column();
                    // FontSize is a four-character text column written by
                    // Cosmetic_RowInsertedEvent and ChangeTextStyle and read by ChangeTextStyle
                    // when a text style has no size.
                    column.Alias = "FontSize";
                    column.DataType = MIDbType.String;
                    column.Width = 4;
                    tableInfo.Columns.Add(column);

                    // Create the temp table from the TableInfo.
                    cosmeticTable = Session.Current.Catalog.CreateTable(tableInfo);
                    if (cosmeticTable != null)
                    {
                        // The flag is seeded before SetCosmeticRowInsertHandler runs because that
                        // method unboxes it; the handler is subscribed only when the table is
                        // newly created here.
                        cosmeticTable.CustomProperties["RowInsertHandlerEnabled"] = false;
                        SetCosmeticRowInsertHandler(true);
                    }
                }

                if (cosmeticTable == null) return null;

                // Check to see if the cosmeticLayer already exists
                userCosmeticsLayer = (FeatureLayer)_mapControl.Map.Map.Layers["User Defined Features"];
                if (userCosmeticsLayer == null)
                {
                    // Layer name and alias both equal the table alias, which every other lookup of
                    // "User Defined Features" in this class depends on.
                    userCosmeticsLayer = new FeatureLayer(cosmeticTable, "User Defined Features", "User Defined Features");
                    if (userCosmeticsLayer != null)
                    {
                        _mapControl.Map.Map.Layers.Insert(0, userCosmeticsLayer);
                    }
                }

                if (userCosmeticsLayer == null) return null;

                // Check for null on map tools! If it doesn't exist, then adding it to the drop down list will get an object null exception.
                ToolFilter ToolInsertFilter = (ToolFilter)_mapControl.Map.Tools.AddMapToolProperties.InsertionLayerFilter;
                // Each of the three filters, for insertion, editing and ArrowSelect selection, is
                // checked before SetExplicitInclude so the layer is included only once; a null
                // filter or a missing ArrowSelect tool is skipped without error.
                if (ToolInsertFilter != null)
                {
                    if (!ToolInsertFilter.IncludeLayer(userCosmeticsLayer))
                    {
                        ToolInsertFilter.SetExplicitInclude(userCosmeticsLayer, true);
                    }
                }

                ToolFilter ToolEditableFilter = (ToolFilter)_mapControl.Map.Tools.SelectMapToolProperties.EditableLayerFilter;
                if (ToolEditableFilter != null)
                {
                    if (!ToolEditableFilter.IncludeLayer(userCosmeticsLayer))
                    {
                        ToolEditableFilter.SetExplicitInclude(userCosmeticsLayer, true);
                    }
                }

                // For the ArrowSelect tool, set the SelectableLayerFilter
                SelectPointMapTool SelectTool = _mapControl.Map.Tools["ArrowSelect"] as SelectPointMapTool;
                if (SelectTool != null)
                {
                    ToolFilter ToolSelectFilter = (ToolFilter)SelectTool.SelectableLayerFilter;
                    if (ToolSelectFilter != null)
                    {
                        if (!ToolSelectFilter.IncludeLayer(userCosmeticsLayer))
                        {
                            ToolSelectFilter.SetExplicitInclude(userCosmeticsLayer, true);
                        }
                    }
                }

                // This is done to make sure that the image displays correctly
                _mapControl.Map.Map.Invalidate();
                // Zoom is assigned its own current value, so this step leaves the map scale
                // unchanged.
                _mapControl.Map.Map.Zoom = _mapControl.Map.Map.Zoom;
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            // Returns the found or created layer, or null when the table or the layer could not be
            // obtained.
            return userCosmeticsLayer;
        }       // End of CreateCosmeticLayer()


        /// <summary>
        /// Replaces all six insert styles from configuration in one pass, substituting defaults for
        /// unset or out-of-range values, so it overrides whatever the constructor or earlier picker
        /// choices had set. A null configuration leaves every style as it is.
        /// </summary>
        public void CreateUserDefinedToolStyles(MapControl.DefaultUserDefinedFeaturesStyleInfo userDefinedFeatureStyleInfo)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // We can't create the defaults if we don't have the framework in place!
                if (userDefinedFeatureStyleInfo == null) return;

                short fontCode = 32;
                // Symbol codes below 31 count as unset and become 32; for example 20 becomes 32,
                // while 31 and 65 are kept.
                if (userDefinedFeatureStyleInfo.FontCode >= 31)
                {
                    fontCode = (short)userDefinedFeatureStyleInfo.FontCode;
                }

                Color fontForeColor = GetColorFromString(userDefinedFeatureStyleInfo.FontForeColor);

                double fontSize = 8.0d;
                // A zero or negative size falls back to 8, and the chosen size is used both for
                // the font and as the symbol size.
                if (userDefinedFeatureStyleInfo.FontSize > 0)
                {
                    fontSize = userDefinedFeatureStyleInfo.FontSize;
                }

                // Create a symbol font (Will be reset to the user defined style if possible)
                Font AssignSymbolFont = new Font("Map Symbols", fontSize);
                // The Map Symbols font is the fallback; a non-empty FontName replaces it at the
                // same size.
                if (!string.IsNullOrEmpty(userDefinedFeatureStyleInfo.FontName))
                {
                    AssignSymbolFont = new Font(userDefinedFeatureStyleInfo.FontName, fontSize);
                }

                // Point Style
                InsertSymbolStyle = new FontPointStyle(fontCode, AssignSymbolFont, 0, fontForeColor, fontSize);


                // The width, pattern and colour worked out here feed the polygon border,
                // InsertLineStyle and, through clones of InsertLineStyle, the rectangle and
                // ellipse borders; those two are built after InsertLineStyle is reassigned, so
                // they copy the new line style rather than the previous one.
                double lineWidth = 1.0d;
                if (userDefinedFeatureStyleInfo.LineWidth > 0.0d)
                {
                    lineWidth = userDefinedFeatureStyleInfo.LineWidth;
                }

                int lineStyle = 2;
                if (userDefinedFeatureStyleInfo.LineStyle >= 0)
                {
                    lineStyle = userDefinedFeatureStyleInfo.LineStyle;
                }

                Color lineColor = GetColorFromString(userDefinedFeatureStyleInfo.LineColor);

                int fillStyle = 2;
                if (userDefinedFeatureStyleInfo.FillStyle >= 0)
                {
                    fillStyle = userDefinedFeatureStyleInfo.FillStyle;
                }

                Color fillColor = GetColorFromString(userDefinedFeatureStyleInfo.FillColor);

                // The fill transparency is fixed at 0 here, so the alpha computed on the next line
                // is 0 whatever the configuration holds.
                double fillTransparency = 0.0d;
                Color fillColorWithTransparency = Color.FromArgb(Convert.ToInt32(fillTransparency * 2.55), fillColor);


                string textFontStyleName = "Arial";
                if (!string.IsNullOrEmpty(userDefinedFeatureStyleInfo.TextFontName))
                {
                    textFontStyleName = userDefinedFeatureStyleInfo.TextFontName;
                }

                double textFontSize = 8.0d;
                // A zero or negative text size falls back to 8, and an empty text font name falls
                // back to Arial.
                if (userDefinedFeatureStyleInfo.TextFontSize > 0.0d)
                {
                    textFontSize = userDefinedFeatureStyleInfo.TextFontSize;
                }

                Color textFontForeColor = GetColorFromString(userDefinedFeatureStyleInfo.TextFontForeColor);

                string fontTextStyleName = "Normal";
                if (!string.IsNullOrEmpty(userDefinedFeatureStyleInfo.TextFontStyle))
                {
                    fontTextStyleName = userDefinedFeatureStyleInfo.TextFontStyle;
                }

                FontFaceStyle textFontFaceStyle = FontFaceStyle.Normal;
                FontWeight textFontWeight = FontWeight.ExtraLight;
                // Names other than Bold and Italic, including the default Normal, leave the face
                // Normal and the weight ExtraLight; Bold changes only the weight, to Normal, and
                // Italic changes only the face, to Italic.
                switch (fontTextStyleName)
                {
                    case "Bold":
                        textFontWeight = FontWeight.Normal;
                        break;
                    case "Italic":
                        textFontFaceStyle = FontFaceStyle.Italic;
                        break;
                }

                // Area Style
                InsertPolygonStyle = new AreaStyle((BaseLineStyle)new SimpleLineStyle(
                    new LineWidth(lineWidth, LineWidthUnit.Pixel), lineStyle, lineColor).Clone(),
                    new SimpleInterior(fillStyle, fillColorWithTransparency));

                // Line Style
                InsertLineStyle = new SimpleLineStyle(new LineWidth(lineWidth, LineWidthUnit.Pixel), lineStyle, lineColor);

                // Rectangle Style
                InsertRectangleStyle = new AreaStyle((BaseLineStyle)InsertLineStyle.Clone(), new SimpleInterior(fillStyle, fillColorWithTransparency));

                // Circle Style
                InsertEllipseStyle = new AreaStyle((BaseLineStyle)InsertLineStyle.Clone(), new SimpleInterior(fillStyle, fillColorWithTransparency));

                // Text Style
                InsertTextStyle = new Font(textFontStyleName, textFontSize, textFontForeColor, Color.White,
                                                                            textFontFaceStyle, textFontWeight, TextEffect.None,
                                                                            TextDecoration.None, TextCase.Default, false, false);
            }
            catch (Exception e)
            {
                // The properties are assigned one by one near the end, so a failure there can
                // leave some insert styles replaced and the rest unchanged.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       //End of CreateUserDefinedToolStyles()

        #endregion

        #region User Defined Features Insert Style

        /// <summary>
        /// There is a state in this workflow, so set the style values that were set in the Style Picker
        /// functions to each Add Map Tool
        /// </summary>
        /// <param name="insertToolName"></param>
        public void SetInsertToolStyle(string insertToolName)
        {
            // Check for null on the map tool! If it doesn't exist, the AddMapToolProperties will return null.
            if (GetAddMapTool(insertToolName) == null) return;

            // Only reached when an AddMapTool exists under insertToolName; the composite is then
            // written to the map's AddMapToolProperties rather than to the tool found by name.
            TextStyle insertTextStyle = new TextStyle(InsertTextStyle);

            CompositeStyle insertStyle = new CompositeStyle();

            // Point, line, text and polygon tools all get the polygon area style in the area slot,
            // while rectangle and circle tools get their own area styles. A tool name that exists
            // but matches no case receives an empty CompositeStyle.
            switch (insertToolName)
            {
                case "AddPoint":     // PointToolStyle
                case "AddLine":      // LineToolStyle
                case "AddText":      // TextToolStyle
                case "AddPolygon":   // PolygonToolStyle
                    insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                    break;

                case "AddRectangle": // RectangleToolStyle
                    insertStyle = new CompositeStyle(InsertRectangleStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                    break;

                case "AddCircle":    // CircleToolStyle
                    insertStyle = new CompositeStyle(InsertEllipseStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                    break;
            }

            _mapControl.Map.Tools.AddMapToolProperties.CompositeStyle = insertStyle;
        }       // End of SetInsertToolStyle()


        /// <summary>
        /// Shows the picker for one style kind and saves the choice into the shared insert styles,
        /// then pushes the resulting composite to AddMapToolProperties only when the add tool named
        /// insertToolName is the map's current tool. Otherwise the choice waits in the Insert*
        /// properties until SetInsertToolStyle is called for that tool.
        /// </summary>
        public void DisplayStylePicker(string styleToolName, string insertToolName)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // Find out if we're currently using this add tool
                bool IsAddTool = false;
                AddMapTool AddTool = null;
                MapTool CurTool = GetCurrentMapTool();
                if (CurTool is AddMapTool)
                {
                    AddTool = GetAddMapTool(insertToolName);
                    if (AddTool != null)
                    {
                        // Equals compares the named add tool with the current tool, so when a
                        // different add tool is active IsAddTool stays false.
                        IsAddTool = AddTool.Equals(CurTool);
                    }
                }

                TextStyle insertTextStyle = new TextStyle(InsertTextStyle);

                CompositeStyle insertStyle = new CompositeStyle();

                // Same case layout as DisplayUDFStylePicker; an unknown styleToolName shows no
                // dialog, and if the add tool is current it receives an empty composite.
                switch (styleToolName)
                {
                    case "PointStyle":     // PointToolStyle

                        InsertSymbolStyle = DisplaySymbolStylePicker(InsertSymbolStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "LineStyle":      // LineToolStyle

                        InsertLineStyle = DisplayLineStylePicker(InsertLineStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "PolygonStyle":   // PolygonToolStyle

                        InsertPolygonStyle = DisplayAreaStylePicker(InsertPolygonStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "RectangleStyle": // RectangleToolStyle

                        InsertRectangleStyle = DisplayAreaStylePicker(InsertRectangleStyle);
                        insertStyle = new CompositeStyle(InsertRectangleStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "CircleStyle":    // CircleToolStyle

                        InsertEllipseStyle = DisplayAreaStylePicker(InsertEllipseStyle);
                        insertStyle = new CompositeStyle(InsertEllipseStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;

                    case "TextStyle":      // TextToolStyle
                    {
                        InsertTextStyle = DisplayTextStylePicker(InsertTextStyle);
                        insertTextStyle = new TextStyle(InsertTextStyle);
                        insertStyle = new CompositeStyle(InsertPolygonStyle, InsertLineStyle, insertTextStyle, InsertSymbolStyle);
                        break;
                    }
                }

                if (IsAddTool)
                {
                    _mapControl.Map.Tools.AddMapToolProperties.CompositeStyle = insertStyle;
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of DisplayStylePicker()


        /// <summary>
        /// Shows the modal point style dialog on a clone of symbolStyle and returns the dialog's
        /// style on OK. On cancel or a handled exception it returns the argument itself, so callers
        /// can assign the result back unconditionally.
        /// </summary>
        public BasePointStyle DisplaySymbolStylePicker(BasePointStyle symbolStyle)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // The dialog is built, titled and stripped of its translucency controls only once;
                // later calls reuse it and only reset the style it shows.
                if (_symbolStyleDlg == null)
                {
                    _symbolStyleDlg = new SymbolStyleDlg();
                    _symbolStyleDlg.Text = "Point Style";
                    _symbolStyleDlg.ShowIcon = false;
                    HideTranslucencyControls(_symbolStyleDlg);
                }
                // The dialog works on a clone, so changes made before a cancel never reach the
                // caller's style object.
                _symbolStyleDlg.SymbolStyle = (BasePointStyle)symbolStyle.Clone();

                if (_symbolStyleDlg.ShowDialog() == DialogResult.OK)
                {
                    return _symbolStyleDlg.SymbolStyle;
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return symbolStyle;
        }       // End of DisplaySymbolStylePicker()


        /// <summary>
        /// Same contract as the point picker: a clone goes into the dialog, the dialog's line style
        /// comes back on OK, and the original argument comes back on cancel or error.
        /// </summary>
        public BaseLineStyle DisplayLineStylePicker(BaseLineStyle lineStyle)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (_lineStyleDlg == null)
                {
                    _lineStyleDlg = new LineStyleDlg();
                    _lineStyleDlg.ShowIcon = false;
                    HideTranslucencyControls(_lineStyleDlg);
                }
                _lineStyleDlg.LineStyle = (BaseLineStyle)lineStyle.Clone();

                if (_lineStyleDlg.ShowDialog() == DialogResult.OK)
                {
                    return _lineStyleDlg.LineStyle;
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return lineStyle;
        }       // End of DisplayLineStylePicker()


        /// <summary>
        /// Same contract for area styles; the two style picker methods use it for polygons,
        /// rectangles and ellipses, each of which keeps its own AreaStyle.
        /// </summary>
        public AreaStyle DisplayAreaStylePicker(AreaStyle areaStyle)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (_areaStyleDlg == null)
                {
                    _areaStyleDlg = new AreaStyleDlg();
                    _areaStyleDlg.ShowIcon = false;
                    HideTranslucencyControls(_areaStyleDlg);
                }
                _areaStyleDlg.AreaStyle = (AreaStyle)areaStyle.Clone();

                if (_areaStyleDlg.ShowDialog() == DialogResult.OK)
                {
                    return _areaStyleDlg.AreaStyle;
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return areaStyle;
        }       // End of DisplayAreaStylePicker()


        /// <summary>
        /// Same contract for fonts; ChangeTextStyle relies on a cancel returning the object that
        /// was passed in, so its Equals check finds no change.
        /// </summary>
        public Font DisplayTextStylePicker(Font fontStyle)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (_textStyleDlg == null)
                {
                    _textStyleDlg = new TextStyleDlg();
                    _textStyleDlg.ShowIcon = false;
                    HideTranslucencyControls(_textStyleDlg);
                }
                _textStyleDlg.FontStyle = (Font)fontStyle.Clone();

                if (_textStyleDlg.ShowDialog() == DialogResult.OK)
                {
                    return _textStyleDlg.FontStyle;
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return fontStyle;
        }       // End of DisplayTextStylePicker()

        /// <summary>
        /// Hide translucency and background controls from the style dialogs.
        /// </summary>
        /// <param name="container"></param>
        private void HideTranslucencyControls(Control container)
        {
            // Hide TrackBarValuePicker control in symbol style dialog.
            HideControls(container, "trackBarValuePickerTranslucency");
            // Hide TrackBarValuePicker control in text style dialog.
            HideControls(container, "trackBarValuePickerBackgroundTranslucency");
            // Hide Label control in text style dialog.
            HideControls(container, "labelTranslucency");
            // Hide TrackBar control in text style dialog.
            HideControls(container, "trackBar");
            // Hide NumericUpDown control in text style dialog.
            HideControls(container, "numericUpDown");
            // Hide Label control in text style dialog.
            HideControls(container, "labelPercent");
        }       // End of HideTranslucencyControls()

        #endregion

        #endregion (End of User Defined Features Cosmetic Layer set up.)

        #region Display Selected Layer Code

        /// <summary>
        /// Finds or creates the Selected_Area temporary table, which has one indexed double column
        /// named MapData and uses the display coordinate system, together with its layer, and
        /// returns the layer or null.
        /// </summary>
        public FeatureLayer CreateDisplaySelectedLayer()
        {
            FeatureLayer displaySelectedLayer = null;
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                Table displaySelectedTable = Session.Current.Catalog.GetTable("Selected_Area");
                if (displaySelectedTable == null)
                {
                    TableInfo tableInfo = TableInfoFactory.CreateTemp("Selected_Area", _mapControl.Map.Map.GetDisplayCoordSys());

                    tableInfo.Columns.Add(ColumnFactory.CreateIndexedDoubleColumn("MapData"));

                    displaySelectedTable = Session.Current.Catalog.CreateTable(tableInfo);
                }

                if (displaySelectedTable == null) return null;

                // Check to see if the layer already exists
                displaySelectedLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Selected_Area"];
                if (displaySelectedLayer == null)
                {
                    displaySelectedLayer = new FeatureLayer(displaySelectedTable, "Selected_Area", "Selected_Area");
                    if (displaySelectedLayer != null)
                    {
                        // Placed at position 1, right after whatever layer holds position 0 at
                        // this moment.
                        _mapControl.Map.Map.Layers.Insert(1, displaySelectedLayer);
                    }
                }

                if (displaySelectedLayer == null) return null;
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return displaySelectedLayer;
        }       // End of CreateDisplaySelectedLayer()


        /// <summary>
        /// Same two-step teardown as the other delete methods: the layer is removed first, then the
        /// Selected_Area table is closed, each only when found.
        /// </summary>
        public void DeleteDisplaySelectedLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // First, delete the layer (if it exists)
                FeatureLayer displaySelectedLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Selected_Area"];
                if (displaySelectedLayer != null)
                {
                    _mapControl.Map.Map.Layers.Remove(displaySelectedLayer);
                }

                // Then, delete the table
                Table displaySelectedTable = Session.Current.Catalog.GetTable("Selected_Area");
                if (displaySelectedTable != null)
                {
                    Session.Current.Catalog.CloseTable(displaySelectedTable.Alias);
                }
            }
            catch(Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of DeleteDisplaySelectedLayer()


        /// <summary>
        /// Works from the layer rather than the table: when the Selected_Area layer is missing
        /// nothing is cleared, even if the table still holds rows. The table stays open, so
        /// CreateDisplaySelectedLayer can put a new layer over it.
        /// </summary>
        public void ClearDisplaySelectedLayer()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                FeatureLayer displaySelectedLayer = (FeatureLayer)_mapControl.Map.Map.Layers["Selected_Area"];
                if (displaySelectedLayer != null)
                {
                    displaySelectedLayer.Table.Clear();
                    _mapControl.Map.Map.Layers.Remove("Selected_Area");
                }
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
        }       // End of ClearDisplaySelectedLayer()

        #endregion (End of Display Selected Layer Code)

        #region PlotAnAddress Layer Code Section

        /// <summary>
        /// This function tries to create the PlotAddress Layer. If the layer has already been created and
        /// added to the working set, then the function returns the reference to that layer.
        /// </summary>
        /// <returns>Returns a reference to the Plot Address Layer. Returns null if the layer is not created.</returns>
        public FeatureLayer CreatePlotAddressLayer()
        {
            FeatureLayer plotAddressLayer = null;

            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                Table plotAddressTable = Session.Current.Catalog.GetTable("LANVARIOTempPlotAnAddress");
                if (plotAddressTable == null)
                {
                    // The plot address table is temporary, uses the display coordinate system and
                    // has one Info string column 500 characters wide; ClearCosmeticLayer empties
                    // it together with the user features.
                    TableInfo tableInfo = TableInfoFactory.CreateTemp("LANVARIOTempPlotAnAddress", _mapControl.Map.Map.GetDisplayCoordSys());

                    tableInfo.Columns.Add(ColumnFactory.CreateStringColumn("Info", 500));

                    plotAddressTable = Session.Current.Catalog.CreateTable(tableInfo);
                }

                if (plotAddressTable == null) return null;

                // Check to see if the layer already exists
                plotAddressLayer = (FeatureLayer)_mapControl.Map.Map.Layers["LANVARIOTempPlotAnAddress"];
                if (plotAddressLayer == null)
                {
                    plotAddressLayer = new FeatureLayer(plotAddressTable, "LANVARIOTempPlotAnAddress", "LANVARIOTempPlotAnAddress");
                    if (plotAddressLayer != null)
                    {
                        // Also inserted at position 1, so whichever of this layer and
                        // Selected_Area is created later comes before the other in the layer
                        // collection.
                        _mapControl.Map.Map.Layers.Insert(1, plotAddressLayer);
                    }
                }

                if (plotAddressLayer == null) return null;
            }
            catch (Exception e)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
            }
            return plotAddressLayer;
        }       // End of CreatePlotAddressLayer()

        #endregion

        #region Private Cosmetic functions

        /// <summary>
        /// Retrieve current map tool for map.
        /// </summary>
        /// <returns></returns>
        private MapTool GetCurrentMapTool()
        {
            return _mapControl.Map.Tools.CurrentTool;
        }       // End of GetCurrentMapTool()


        /// <summary>
        /// Retrieve color from a string.
        /// </summary>
        /// <param name="colorString"></param>
        /// <returns></returns>
        private Color GetColorFromString(string colorString)
        {
            // Accepts either three comma separated integers read as red, green and blue, such as
            // "255,128,0", or a colour name such as "Red" passed to Color.FromName; a string with
            // two or four parts, such as "0,0", is treated as a name. Null or empty gives black,
            // and so does any unparsable number or component outside 0 to 255, because the
            // exception is handled and outColor keeps its initial value.
            Color outColor = Color.Black;
            if (!string.IsNullOrEmpty(colorString))
            {
                try
                {
                    string[] colors = colorString.Split(',');
                    if (colors.Length == 3)
                    {
                        outColor = Color.FromArgb(int.Parse(colors[0]), int.Parse(colors[1]), int.Parse(colors[2]));
                    }
                    else
                    {
                        outColor = Color.FromName(colorString);
                    }
                }
                catch (Exception e)
                {
                    Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(e, "ExceptionPolicy");
                }
            }
            return outColor;
        }       // End of GetColorFromString()


        /// <summary>
        /// Escape a value for use inside a quoted string literal of a where clause.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private static string EscapeSqlValue(string value)
        {
            // Doubles each single quote so the value can sit inside a quoted literal, turning it's
            // into it''s; null passes through as null.
            return value == null ? null : value.Replace("'", "''");
        }       // End of EscapeSqlValue()


        /// <summary>
        /// Find given control in the specified container, and if it exists, hide it.
        /// </summary>
        /// <param name="container"></param>
        /// <param name="key"></param>
        private void HideControls(Control container, string key)
        {
            // Searches all nested child controls and hides every match; a name that a given dialog
            // lacks finds nothing, which lets the one list in HideTranslucencyControls serve all
            // four dialogs.
            Control[] controls = container.Controls.Find(key, true);
            foreach (Control control in controls)
            {
                if (control != null)
                {
                    control.Visible = false;
                }
            }
        }       // End of HideControls()

        #endregion (End of Private Cosmetic functions)

        #region IDisposable methods.
        /// <summary>
        /// Implementation of IDisposable
        /// </summary>
        public void Dispose()
        {
            // Disposes the cached dialogs and suppresses finalization; later calls change nothing
            // further.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Where managed and unmanaged resources are cleaned up.
        /// </summary>
        /// <param name="disposing"></param>
        private void Dispose(bool disposing)
        {
            // Check to see if Dispose has already been called.
            if (!disposed)
            {
                // The dialogs are released only on this disposing path, and each only if its
                // picker created it.
                if (disposing)
                {
                    if (_symbolStyleDlg != null) _symbolStyleDlg.Dispose();
                    if (_lineStyleDlg != null) _lineStyleDlg.Dispose();
                    if (_areaStyleDlg != null) _areaStyleDlg.Dispose();
                    if (_textStyleDlg != null) _textStyleDlg.Dispose();
                }
            }
            // Set outside the check, so any later call finds it true and skips the dialog
            // disposal.
            disposed = true;
        }
        #endregion
    }
}
