/*
 * Picks which map layer alias to chart for an area type, census year and activity year, and builds
 * a point layer from a DataTable of coordinates. The public GetLayerAlias probes the map for
 * year-suffixed layer names such as "msa13", "county15" or "tr2015", counting down from the
 * activity year. It looks each name up with the private overload and falls back to a generic alias
 * when nothing matches. The County and Tract cases also store their result in LastLayerAlias.
 * CreateTempPointLayer opens the rows as an ADO.NET table and copies them with one Insert…Select
 * into a MapInfo table. It then adds a feature layer and a label source for that table to the map.
 */
using System;
using System.Data;
using System.Linq;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using LANVARIO.Map.Entities;
using MapInfo.Styles;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using System.Windows.Forms;

namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        #region Public Instance

        /// <summary>
        /// Static, so one lock object is shared by every ThemeManager instance.
        /// </summary>
        private static object syncRoot = new Object();

        #endregion

        /// <summary>
        /// Get the layer associated with layer name, search all the layers in map.
        /// if layer not found, return empty string.
        /// </summary>
        /// <param name="layername"></param>
        /// <returns></returns>
        private string GetLayerAlias(string layername)
        {
            String returnAlias = string.Empty;
            foreach (IMapLayer layer in MapControl.Map.Map.Layers)
            {
                if (layer.Alias.ToLower().Trim() == layername.ToLower())
                {
                    returnAlias = layer.Alias;
                    break;
                }
            }
            return returnAlias;
        }

        /// <summary>
        /// Get the layer alias name which agrees with the current charting parameter
        /// </summary>
        /// <returns></returns>
        public string GetLayerAlias(AreaType areaType, int CensusYear, int ActivityYear)
        {
            // Only the last two digits are probed; for example, 2013 gives 13 and 2000 gives 0.
            int activityTwoDigitYear = ActivityYear % 100;
            string twoDigitYear = string.Empty;
            string _layerName = string.Empty;
            string _layerAlias = string.Empty;

            switch (areaType)
            {
                case AreaType.MSA:
                    // Counts down from the activity year to 1, so ActivityYear 2013 tries msa13,
                    // msa12 … msa01 and stops at the first layer found. With ActivityYear 2000 the
                    // loop never runs and "msa" is used.
                    for (int i = activityTwoDigitYear; i > 0; i--)
                    {
                        // Single digits are zero-padded so that 7 becomes "msa07".
                        if (i < 10)
                        {
                            twoDigitYear = "0" + i.ToString();
                        }
                        else
                        {
                            twoDigitYear = i.ToString();
                        }
                        _layerName = "msa" + twoDigitYear;

                        _layerAlias = GetLayerAlias(_layerName);

                        if ("" != _layerAlias)
                            break;
                    }
                    if ("" == _layerAlias)
                    {
                        _layerAlias = "msa";
                    }
                    break;

                case AreaType.County:
                    // county data from 2004 to 2009 can be mapped using 2004 county layer.
                    // county data of 2010 and later to current has unique boundary for each year.
                    if (CensusYear == 2010 || CensusYear == 2020)
                    {
                        for (int i = activityTwoDigitYear; i >= 10; i--)
                        {
                            twoDigitYear = i.ToString();
                            _layerName = "county" + twoDigitYear;

                            _layerAlias = GetLayerAlias(_layerName);

                            if ("" != _layerAlias)
                                break;
                        }
                    }
                    else if (ActivityYear >= 2004 && CensusYear == 2000)
                    {
                        _layerAlias = GetLayerAlias("county04");
                    }

                    if ("" == _layerAlias)
                    {
                        _layerAlias = "county";
                    }
                    // Only the County and Tract cases record LastLayerAlias; MSA and State leave
                    // it as it was.
                    LastLayerAlias = _layerAlias;
                    break;

                case AreaType.Tract:
                    // tract data of 2010 and later has unique boundary for each year.
                    // tract data from 2004 can be mapped using 2004 tract layer.
                    if (CensusYear == 2010 || CensusYear == 2020)
                    {
                        for (int i = activityTwoDigitYear; i >= 10; i--)
                        {
                            twoDigitYear = i.ToString();
                            // "tr20" plus the two digits rebuilds a four-digit year, e.g. 15 gives
                            // "tr2015".
                            _layerName = "tr20" + twoDigitYear;

                            _layerAlias = GetLayerAlias(_layerName);

                            if ("" != _layerAlias)
                                break;
                        }
                    }
                    else if (CensusYear == 2000)
                    {
                        // Census-2000 tracts prefer tr2004 for activity years from 2004 on, and
                        // otherwise or when it is absent use tr2000.
                        if (ActivityYear >= 2004)
                        {
                            _layerAlias = GetLayerAlias("tr2004");
                        }

                        if ("" == _layerAlias)
                            _layerAlias = GetLayerAlias("tr2000");
                    }

                    if ("" == _layerAlias)
                    {
                        _layerAlias = "Tract";
                    }
                    LastLayerAlias = _layerAlias;
                    break;

                case AreaType.State:
                    _layerAlias = "State";
                    break;

            }
            return _layerAlias;
        }

        /// <summary>
        /// Create Temp Layer
        /// </summary>
        /// <param name="dtfilterData"></param>
        /// <param name="FileName"></param>
        public void CreateTempPointLayer(string FileName, string pointStyle, DataTable dtfilterData, bool Isvisible, bool IsCurrentFileLayer, bool IsLabelSourceVisible)
        {
            Logger.Write(String.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            try
            {

                string strTableName = string.Empty;
                MapInfo.Styles.BasePointStyle _symbolStyle = null;
                string _fileName = LANVARIO.Map.Controls.AddCustomCoordinateFile.RemoveSpecialCharacters(FileName.TrimEnd());
                strTableName = "CustCoordLayer_" + _fileName;
                Table mitable = LANVARIO.Map.Controls.CustomLabelHelper.Instance.MapInfoTableInfoMemTable(strTableName, FileName, false);
                _symbolStyle = Instance.GetCustCordPointStyle(pointStyle).SymbolStyle;
                // Every call reuses the catalog alias "adoDataTable", so any table still open
                // under it is closed before the new one is opened.
                Session.Current.Catalog.CloseTable("adoDataTable");
                TableInfoAdoNet adoTableInfo = new TableInfoAdoNet("adoDataTable");
                adoTableInfo.ReadOnly = false;
                // dtfilterData must hold the Name, LON, LAT, STATE, MSA, COUNTY, CENSUSTRAC and
                // TRCT_INCM_CATG columns, because the Insert below reads them by name.
                adoTableInfo.DataTable = dtfilterData;

                Session.Current.Catalog.OpenTable(adoTableInfo);
                MIConnection connection = new MIConnection();
                connection.Open();
                MICommand updaterow = connection.CreateCommand();
                // Each source row becomes one point built from LON/LAT in the map's display
                // coordinate system. The trimmed Name fills both Name and ToolTip, and every point
                // gets the same symbol style through @MIStyle.
                updaterow.CommandText = "Insert into " + mitable.Alias + "(Name,ToolTip,obj,STATE,MSA,COUNTY,CENSUSTRAC,TRCT_INCM_CATG,MI_Style) " +
                "  Select TRIM(" + adoTableInfo.Alias + ".Name) as Name,TRIM(" + adoTableInfo.Alias + ".Name) as ToolTip,MI_Point (" + adoTableInfo.Alias + ".LON," + adoTableInfo.Alias + ".LAT,'" + ((FeatureViewer)Instance.MapControl.Map.Map).GetDisplayCoordSys() + "') Obj," +
                adoTableInfo.Alias + ".STATE" + "," + adoTableInfo.Alias + ".MSA" + "," + adoTableInfo.Alias + ".COUNTY" + "," + adoTableInfo.Alias + ".CENSUSTRAC" + "," + adoTableInfo.Alias + ".TRCT_INCM_CATG" + ",@MIStyle  " +
                "  from " + adoTableInfo.Alias;

                updaterow.Parameters.Add("@MIStyle", _symbolStyle);
                updaterow.ExecuteNonQuery();
                updaterow.Dispose();
                connection.Close();
                FeatureLayer CustFileLayer = new FeatureLayer(mitable, FileName, strTableName);
                CustFileLayer.Enabled = Isvisible;
                // The fixed index 2 places the new layer at that position in the layer collection
                // rather than appending it.
                MapControl.Map.Map.Layers.Insert(2, CustFileLayer);
                MapControl.LoadLegend();
                // A label source, captioned by the Name column, is added at the front of each
                // label layer named "Labels". IsLabelSourceVisible decides whether those labels
                // show.
                foreach (LabelLayer layer in MapControl.Map.Map.Layers.GetMapLayerEnumerator(new FilterByLayerType(LayerType.Label)))
                {
                    if (layer != null && layer.Name.ToString() == "Labels")
                    {
                        LabelSource FileLabels = new LabelSource(mitable, strTableName, strTableName);
                        FileLabels.DefaultLabelProperties.Caption = "Name";
                        FileLabels.DefaultLabelProperties.Visibility.Enabled = IsLabelSourceVisible;
                        layer.Sources.Insert(0, FileLabels);

                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are passed to the exception policy and not rethrown. A failure after
                // the Insert leaves the table filled but without a map layer or labels.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #region IDisposable

        public void Dispose()
        {
            Dispose(true);            
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            // Only sets the flag, whatever the value of disposing; no map objects are released.
            disposed = true; 
        }

        #endregion
    }
}
