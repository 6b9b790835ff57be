/*
 * Wraps a MapInfo Map and works on its layer collection: it counts layers, looks layers up by
 * name, finds or creates label layers, and attaches, finds or replaces label sources bound to a
 * table. It also reads a feature layer's style, first from a feature override style modifier and
 * otherwise from the stored MI_Style of the layer's own features, and it can strip override
 * modifiers from a layer. Every member reads the Map given to the constructor, so that Map must be
 * set before any call. Several lookups write the reflected class and method name to the Enterprise
 * Library logger before running.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using MapInfo;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;
using Microsoft.VisualBasic;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using MapInfo.Tools;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// Holds no layer state of its own; every query goes straight to Map.Layers, so changes made to
    /// the Map elsewhere show up at once.
    /// </summary>
    public class LayerManager : IDisposable
    {
        /// <summary>
        /// Set by Dispose(bool) and read only there; no other member checks it, so calls after
        /// Dispose still run.
        /// </summary>
        private bool disposed;

        /// <summary>
        /// Shared by every member; a null Map makes any layer access throw a
        /// NullReferenceException. The public setter lets the manager be pointed at another map
        /// without a new instance.
        /// </summary>
        public MapInfo.Mapping.Map Map { get; set; }


        public LayerManager(MapInfo.Mapping.Map Map)
        {
            this.Map = Map;
        }

        /// <summary>
        /// True as soon as the map has one layer of any kind, including label layers.
        /// </summary>
        public bool HasLayer
        {
            get{
                if (Map.Layers.Count <= 0)
                {
                    return false;
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Raw layer count, label layers included, so it can be nonzero while there are no feature
        /// layers.
        /// </summary>
        public int GetCount
        {
            get
            {
                return Map.Layers.Count;
            }
        }
        #region Position
        public int getPosition(MapLayer layer)
        {
            Logger.Write(String.Format("{0}.{1}",
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                System.Reflection.MethodBase.GetCurrentMethod()
                                ));

            return -1;
        }
        public int getPosition(string layerName)
        {

            Logger.Write(String.Format("{0}.{1}",
                                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                    System.Reflection.MethodBase.GetCurrentMethod()
                                    ));

            return -1;
        }
        #endregion

        #region isExists
        /// <summary>
        /// Mengecek apakah suatu layer tersedia/ada
        /// </summary>
        /// <param name="layer">Layer yang akan dicek</param>
        /// <returns>
        /// 1. Nilai return adalah index layer di dalam Map.Layers
        /// 2. Apabila hasil index= -1, berarti tidak ada layer yg dimaksud.
        /// </returns>
        public int isExists(MapLayer layer)
        {
            Logger.Write(String.Format("{0}.{1}",
                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                    System.Reflection.MethodBase.GetCurrentMethod()
                    ));

            return -1;
        }
        /// <summary>
        /// Mengecek apakah suatu Layer tersedia/Ada
        /// </summary>
        /// <param name="layerName">Nama Layer yang akan dicek</param>
        /// <returns></returns>
        public int isExists(string layerName)
        {
            Logger.Write(String.Format("{0}.{1}",
                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                    System.Reflection.MethodBase.GetCurrentMethod()
                    ));

            return -1 ; 
        }
        #endregion

        #region isVisible
        /// <summary>
        /// Mengecek apakah suatu layer dalam keadaan Visible
        /// </summary>
        /// <param name="layer">Layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isVisible(MapLayer layer)
        {
            return false;
        }
        /// <summary>
        /// Mengecek apakah suatu layer dalam keaadaan Visible
        /// </summary>
        /// <param name="layerName">Nama Layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isVisible(string layerName)
        {
            Logger.Write(String.Format("{0}.{1}",
                                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                    System.Reflection.MethodBase.GetCurrentMethod()
                                    ));

            return false;
        }
        #endregion

        #region isSelectable
        /// <summary>
        /// Mengecek apakah suatu layer Selectable atau tidak
        /// </summary>
        /// <param name="layer">Layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isSelectable(MapLayer layer)
        {
            Logger.Write(String.Format("{0}.{1}",
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                System.Reflection.MethodBase.GetCurrentMethod()
                                ));

            return false;
        }
        /// <summary>
        /// Mengecek apakah suatu layer Selectable atau tidak
        /// </summary>
        /// <param name="layerName">Nama Layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isSelectable(string layerName)
        {
            Logger.Write(String.Format("{0}.{1}",
                    System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                    System.Reflection.MethodBase.GetCurrentMethod()
                    ));

            return false;
        }
        #endregion

        #region isEditable
        /// <summary>
        /// Mengecek apakah suatu layer bisa di Edit atau tidak
        /// </summary>
        /// <param name="layer">Layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isEditable(MapLayer layer)
        {
            Logger.Write(String.Format("{0}.{1}",
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                System.Reflection.MethodBase.GetCurrentMethod()
                                ));

            return false;
        }

        /// <summary>
        /// Mengecek apakah suatu layer bisa di edit atau tidak
        /// </summary>
        /// <param name="layerName">Nama layer yang akan diperiksa</param>
        /// <returns></returns>
        public bool isEditable(string layerName)
        {
            Logger.Write(String.Format("{0}.{1}",
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                System.Reflection.MethodBase.GetCurrentMethod()
                                ));

            return false;
        }
        #endregion

        public IMapLayer getLayer(string layerName)
        {
            // Logs "Namespace.LayerManager.IMapLayer getLayer(System.String)"-style text built
            // from reflection before the lookup.
            Logger.Write(String.Format("{0}.{1}",
                                System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
                                System.Reflection.MethodBase.GetCurrentMethod()
                                ));
            // Lookup is done by the MapInfo layer indexer on the given name.
            return Map.Layers[layerName];
        }

        /// <summary>
        /// Returns the first label layer whose name matches layerName ignoring case, so asking for
        /// "roads" finds a layer named "Roads". If none matches and create is true, a new label
        /// layer with that name is added; if create is false, the result is null.
        /// </summary>
        public LabelLayer GetLabelLayer(string layerName, bool create)
        {
            LabelLayer ll = null;
            // The filter limits the walk to label layers, so feature layers with the same name are
            // never returned.
            System.Collections.IEnumerator layersEnumerator = Map.Layers.GetMapLayerEnumerator(MapLayerFilterFactory.FilterByLayerType(LayerType.Label));
            while (layersEnumerator.MoveNext())
            {
                ll = layersEnumerator.Current as LabelLayer;
                if (String.Compare(ll.Name, layerName, true) == 0)
                {
                    return ll;
                }
            }

            if (create)
            {
                ll = new LabelLayer(layerName);
                // Inserted at index 0, ahead of every existing layer in the collection, rather
                // than appended.
                Map.Layers.Insert(0, ll);
                return ll;
            }
            return null;
        }

        /// <summary>
        /// Walks the label layers in collection order and returns the first label source bound to
        /// layer.Table. If two label layers both hold a source for that table, the one earlier in
        /// Map.Layers wins; null means no label layer labels this table.
        /// </summary>
        public LabelSource GetLabelSource(FeatureLayer layer)
        {
            //get the label layers
            System.Collections.IEnumerator labelLayerEnumerator = Map.Layers.GetMapLayerEnumerator(MapLayerFilterFactory.FilterByLayerType(LayerType.Label));
            while (labelLayerEnumerator.MoveNext())
            {
                LabelLayer ll = labelLayerEnumerator.Current as LabelLayer;

                if (ll != null)
                {

                    //look for the label source
                    LabelSource ls = GetLabelSource(ll, layer.Table);

                    if (ls != null)
                    {
                        return ls;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first source of this label layer that the table filter accepts, or null. The
        /// source name is not checked, so with several sources on one table the first in the
        /// collection is returned.
        /// </summary>
        public LabelSource GetLabelSource(LabelLayer labelLayer, Table table)
        {
            //Build filter by table.
            ILabelSourceFilter filter = LabelSourceFilterFactory.FilterByTable(table);

            //Apply filter to the sources of the label layer
            System.Collections.IEnumerator labelsourceEnnumerator = labelLayer.Sources.GetEnumerator(filter);

            while (labelsourceEnnumerator.MoveNext())
            {
                LabelSource ls = labelsourceEnnumerator.Current as LabelSource;
                if (ls != null)
                {
                    return ls;
                }
            }
            return null;
        }

        /// <summary>
        /// Replaces rather than duplicates: every source on this table whose name equals labelName
        /// ignoring case is removed, then a fresh source is appended. For example, with sources
        /// "Kota", "KOTA" and "Jalan" on the table, asking for "kota" removes the first two, keeps
        /// "Jalan", and ends with the new "kota" last.
        /// </summary>
        public LabelSource CreateLabelSource(LabelLayer labelLayer, Table table, string labelName)
        {
            LabelSource ls = null;

            //Build filter by table.
            ILabelSourceFilter filter = LabelSourceFilterFactory.FilterByTable(table);

            //Apply filter to the sources of the label layer
            // Matches are removed after the walk, as removing one would change the sources being
            // enumerated.
            ArrayList matches = new ArrayList();
            System.Collections.IEnumerator labelSourceEnumerator = labelLayer.Sources.GetEnumerator(filter);
            while (labelSourceEnumerator.MoveNext())
            {
                ls = labelSourceEnumerator.Current as LabelSource;
                if (ls != null)
                {
                    if (String.Compare(ls.Name, labelName, true) == 0)
                    {
                        matches.Add(ls);
                    }
                }
            }
            // Runs only after the enumeration has finished, so the enumerator never sees the
            // collection change under it.
            foreach (LabelSource match in matches)
            {
                labelLayer.Sources.Remove(match);
            }

            //create a new label source
            ls = new LabelSource(table,labelName);
            // Appended at the end of the layer's sources, so it comes after any sources that were
            // kept.
            labelLayer.Sources.Append(ls);

            return ls;
        }

        /// <summary>
        /// Returns the Style of the first FeatureOverrideStyleModifier on the layer. It returns
        /// null for a null layer, for a null or empty modifier list, or when no modifier is of the
        /// override type.
        /// </summary>
        public CompositeStyle GetLayerFeatureOverrideStyleModifier(FeatureLayer layer)
        {

            if (layer == null) return null;

            if (layer.Modifiers != null && layer.Modifiers.Count > 0)
            {
                foreach (FeatureStyleModifier mod in layer.Modifiers)
                {
                    if (mod is FeatureOverrideStyleModifier)
                    {
                        return (mod as FeatureOverrideStyleModifier).Style;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Resolves a style in this order: the layer's override modifier, then the MI_Style of the
        /// first feature in the layer's table. It returns null if the table can't be found or no
        /// style is read. Unlike the method above, Modifiers is iterated without a null check.
        /// </summary>
        public MapInfo.Styles.Style GetLayerStyle(FeatureLayer layer)
        {

            if (layer == null) return null;

            foreach (FeatureStyleModifier m in layer.Modifiers)
            {
                if (m is FeatureOverrideStyleModifier)
                {
                    return (m as FeatureOverrideStyleModifier).Style;
                }
            }

            // The catalog is searched by the layer alias first and by the layer name only when the
            // alias finds no table.
            Table t = MapInfo.Engine.Session.Current.Catalog.GetTable(layer.Alias);
            if (t == null)
            {
                t = MapInfo.Engine.Session.Current.Catalog.GetTable(layer.Name);
            }
            if (t != null)
            {
                int nTmp = 0;

                // Picks the read path by where the first space falls in the table alias. The SQL
                // branch pastes the alias unquoted into the statement, so an alias with a space
                // after its first character goes through the catalog search below, which takes the
                // alias as an argument.
                nTmp = t.Alias.ToString().IndexOf(" ");

                if (nTmp == -1 || nTmp == 0)
                {
                    // The predominant geometry type of the Obj column decides which geometry types
                    // the WHERE clause keeps. A point table reads only point styles, so a stray
                    // line in it can't supply the style.
                    GeometryColumn _objColumn = t.TableInfo.Columns["Obj"] as GeometryColumn;
                    if (_objColumn.PredominantGeometryType.ToString() != null)
                    {
                        MIConnection cnn = new MIConnection();
                        MICommand cmd = cnn.CreateCommand();
                        if (_objColumn.PredominantGeometryType.ToString() == "Point" || 
                            _objColumn.PredominantGeometryType.ToString() == "MultiPoint")
                        {
                            cmd.CommandText = "Select MI_Style from " + t.Alias + " Where MI_GeometryType(Obj) = 'Point' or MI_GeometryType(Obj) = 'MultiPoint'";
                        }
                        else if (_objColumn.PredominantGeometryType.ToString() == "MultiCurve" || 
                                _objColumn.PredominantGeometryType.ToString() == "Curve")
                        {
                            cmd.CommandText = "Select MI_Style from " + t.Alias + " Where MI_GeometryType(Obj) = 'MultiCurve' or MI_GeometryType(Obj) = 'Curve' ";
                        }
                        else if (_objColumn.PredominantGeometryType.ToString() == "Polygon" || 
                                _objColumn.PredominantGeometryType.ToString() == "MultiPolygon")
                        {
                            cmd.CommandText = "Select MI_Style from " + t.Alias + " Where MI_GeometryType(Obj) = 'Polygon' or MI_GeometryType(Obj) = 'MultiPolygon' ";
                        }
                        // A new MIConnection is opened for this single query and closed right
                        // after, so no connection is shared between calls.
                        cnn.Open();
                        // ExecuteScalar gives the first column of the first row, here the style of
                        // the first matching feature. A value that is not a Style becomes null,
                        // and the method then falls through to return null.
                        Style style1 = cmd.ExecuteScalar() as Style;
                        cmd.Dispose();
                        cnn.Close();
                        if (style1 != null)
                        {
                            return style1;
                        }
                    }
                }
                else
                {
                    // Searches every row of the table but fetches only the MI_Style column. The
                    // loop then returns the style of the first feature that has one.
                    SearchInfo spInfo = SearchInfoFactory.SearchAll();
                    spInfo.QueryDefinition.SetColumns(new string[] { "MI_Style" });
                    IResultSetFeatureCollection ftrCol = MapInfo.Engine.Session.Current.Catalog.Search(t.Alias, spInfo);
                    if (ftrCol.Count > 0)
                    {
                        for (int j = 0; j < ftrCol.Count; j++)
                        {
                            if (ftrCol[j] != null && ftrCol[j].Style != null)
                            {
                                return ftrCol[j].Style;
                            }
                        }
                    }
                }
            }

            // Reached when no table matched, or when neither branch yielded a style.
            return null;
        }

        /// <summary>
        /// Removes every modifier of type FeatureOverrideStyleModifier from the layer, leaving
        /// other modifier types in place. After this, GetLayerStyle falls back to the table's
        /// stored styles.
        /// </summary>
        public void RemoveLayerOverrideStyles(FeatureLayer layer)
        {
            try
            {
                FeatureStyleModifiers fsm = layer.Modifiers;

                IFeatureStyleModifierFilter filter = FeatureStyleModifierFilterFactory.FilterByType(typeof(FeatureOverrideStyleModifier));
                System.Collections.IEnumerator enumerator = fsm.GetEnumerator(filter, true);
                while (enumerator.MoveNext())
                {
                    FeatureOverrideStyleModifier osm = enumerator.Current as FeatureOverrideStyleModifier;
                    fsm.Remove(osm);
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a null layer, goes to the Enterprise Library policy named
                // "ExceptionPolicy". The return value of HandleException is ignored, so this
                // method never rethrows by itself.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #region IDisposable Members

        /// <summary>
        /// Follows the standard dispose pattern; the class declares no finalizer, so
        /// SuppressFinalize has no effect here.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Releases nothing and leaves the Map alone, so the caller keeps ownership of the Map and
        /// must dispose it separately.
        /// </summary>
        private void Dispose(bool disposing)
        {
            // Check to see if Dispose has already been called.
            if (!this.disposed)
            {
                // There are no managed resources to release.
            }
            // Set unconditionally, so repeated Dispose calls are harmless.
            disposed = true;
        }

        #endregion
    }
}
