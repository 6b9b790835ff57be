/*
 * Builds the branch point layer on the map and supports the custom coordinate point layers.
 * CreateBranchLayer copies rows from a caller's DataTable into the "Branches" MapInfo table
 * through an MI SQL insert, then makes sure a feature layer and a label source exist for it. It
 * then stacks a ranged theme that sizes symbols by Balance, using bins cut from one row of summary
 * statistics, under an individual value theme that colours branches by a chosen column. Both
 * themes are published through BranchMappingTheme and BranchMappingRangedTheme before the legend
 * is reloaded. The remaining methods parse a stored point style, restore one custom coordinate
 * layer or all of them, and fill the default bank colour list on demand. Every method reads and
 * writes shared settings on the singleton Instance, so values left by earlier calls shape later
 * ones.
 */
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using MapInfo.Windows.Dialogs;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using LANVARIO.Map.Controls;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;

namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        /// <summary>
        /// The first table must hold one row whose MINIMUM, MEDIAN, AVERAGE, SD and MAXIMUM columns
        /// give the graduated bin edges; it is read only when graduated symbols are on. A null
        /// second table clears both published themes. Progress goes from 40 to 100, and the bar is
        /// hidden at the end even after an exception.
        /// </summary>
        public void CreateBranchLayer(System.Data.DataTable graduatedDataTable, System.Data.DataTable peerBranchDataTable, List<BasePointStyle> top20BrancheInstitutionsStyle)
        {
            // Logs the declaring type and the method signature on every call.
            Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            #region Initialize tables
            // Set from the CreateBranchLayer overload that takes a name and an alias, which
            // supplies the table behind the "Branches" layer.
            MapInfo.Data.Table peerBranchTable;
            #endregion
            #region Initialize Styles
            // Symbol style written into the MI_Style column of every inserted row.
            MapInfo.Styles.BasePointStyle pointstyle;
            #endregion
            try
            {

                // Zero counts as unset; 10 then caps how many individual-value bins take styles
                // from the ranked style list.
                if (Instance.maxNoOfIndividualCountInBMW == 0)
                {
                    // The value stays on the shared instance, so later calls keep it.
                    Instance.maxNoOfIndividualCountInBMW = 10;
                }
                // A missing default is built once and stored on Instance; later calls reuse it and
                // every bin that clones it.
                if (Instance.defaultBranchPointStyleToApply == null)
                {
                    //Color of Default Branch Style
                    string[] colors1 = ("255,0,255,0").ToString().Split(',');
                    // The four comma-separated parts become alpha, red, green and blue, in the
                    // order Color.FromArgb takes them.
                    Color DefaultBranchStyleColor = Color.FromArgb(Convert.ToInt16(colors1[0]), Convert.ToInt16(colors1[1]), Convert.ToInt16(colors1[2]), Convert.ToInt16(colors1[3]));
                    // Symbol code and size come from the shared defaults; only the colour is fixed
                    // here.
                    Instance.defaultBranchPointStyleToApply = new SimpleVectorPointStyle(Instance.defaultBranchPointCode, DefaultBranchStyleColor, Instance.defaultBranchPointSize);
                }

                // The style list passed in is replaced here, so the per-bin styles below always
                // come from SetSymbolStyles.
                top20BrancheInstitutionsStyle = SetSymbolStyles();
                //Create Branch Layer
                peerBranchTable = CreateBranchLayer("Branches", "Branches");

                //Clear branch layer
                peerBranchTable.Clear();
                // The default style is written out as a MapBasic string and parsed back, and the
                // resulting symbol style becomes the @MIStyle insert parameter.
                pointstyle = new StyleFactory().FromMBString(Instance.defaultBranchPointStyleToApply.ToString(StyleStringType.MapBasic)).SymbolStyle;
                // An empty or null setting falls back to the Name column for the individual-value
                // theme.
                if (Instance.colorByValue == string.Empty || Instance.colorByValue == null)
                {
                    // A stored fallback persists on Instance for later calls.
                    Instance.colorByValue = "Name";
                }
                // Same fallback for the label caption expression used on the label source.
                if (Instance.labelByValue == string.Empty || Instance.labelByValue == null)
                {
                    // Label captions are built from this column name.
                    Instance.labelByValue = "Name";
                }
                // A table left open under this alias by an earlier call is closed first, so the
                // new one can be opened under the same alias.
                Session.Current.Catalog.CloseTable("adoDataTable");
                // Wraps an ADO.NET DataTable as a MapInfo table, so MI SQL can read its columns by
                // alias.
                MapInfo.Data.TableInfoAdoNet peerBranchAdoNetTable = new MapInfo.Data.TableInfoAdoNet("adoDataTable");
                // Writes are allowed on the wrapped table.
                peerBranchAdoNetTable.ReadOnly = false;
                // Without input rows nothing is inserted and both published themes are cleared in
                // the else branch.
                if (peerBranchDataTable != null)
                {
                    // The DataTable must have BranchName, Name, Balance, H_Name, BanktypeText,
                    // Type, LONGITUDE and LATITUDE columns, since the insert below reads them by
                    // name.
                    peerBranchAdoNetTable.DataTable = peerBranchDataTable;
                    // After opening, the table is reachable through its alias in MI SQL.
                    Session.Current.Catalog.OpenTable(peerBranchAdoNetTable);

                    // A fresh connection per call; it is closed and the command disposed once the
                    // themes are set.
                    MapInfo.Data.MIConnection miConnection = new MapInfo.Data.MIConnection();
                    MapInfo.Data.MICommand compileTable = miConnection.CreateCommand();

                    // Opens only when not already open.
                    if (miConnection.State != ConnectionState.Open)
                        miConnection.Open();

                    // Pumps pending window messages so the progress bar repaints before the insert
                    // runs.
                    System.Windows.Forms.Application.DoEvents();
                    Instance.MapControl.SetProgressBarValue(40);

                    // Text columns are trimmed, and each point is built from LONGITUDE and
                    // LATITUDE in the map's current display coordinate system, so points line up
                    // with the displayed map. Every row gets the same style from the parameter.
                    compileTable.CommandText = "Insert into " + peerBranchTable.Alias + "  (BranchName,Name,Balance,H_Name,BanktypeText,Type,Obj,MI_Style) SELECT TRIM(" + peerBranchAdoNetTable.Alias + ".BranchName) as BranchName,TRIM(" + peerBranchAdoNetTable.Alias + ".Name) as Name, " + peerBranchAdoNetTable.Alias + ".Balance as Balance,TRIM(" + peerBranchAdoNetTable.Alias + ".H_Name) as H_Name,TRIM(" + peerBranchAdoNetTable.Alias + ".BanktypeText) as BanktypeText," + peerBranchAdoNetTable.Alias + ".Type,MI_Point (" + peerBranchAdoNetTable.Alias + ".LONGITUDE," + peerBranchAdoNetTable.Alias + ".LATITUDE,'" + (Instance.MapControl.Map.Map as MapInfo.Mapping.FeatureViewer).GetDisplayCoordSys()?.ToString() + "') Obj,@MISTyle   FROM " + peerBranchAdoNetTable.Alias;

                    // Supplies the symbol style object for the insert's style column.
                    compileTable.Parameters.Add("@MIStyle", pointstyle);

                    Instance.MapControl.SetProgressBarValue(50);

                    // Cleared again right before the insert, so rows from any earlier run are
                    // gone.
                    peerBranchTable.Clear();
                    // An object-theme layer named "Branches" is removed and its table cleared, so
                    // it cannot draw over the new feature layer.
                    MapInfo.Mapping.ObjectThemeLayer layercheck = Instance.MapControl.Map.Map.Layers["Branches"] as MapInfo.Mapping.ObjectThemeLayer;
                    if (layercheck != null)
                    {
                        Instance.MapControl.Map.Map.Layers.Remove(layercheck);
                        layercheck.Theme.Table.Clear();
                    }
                    // Runs the insert, filling the branch table with one point per input row.
                    compileTable.ExecuteNonQuery();
                    // The layer is looked up by the table's alias; it is created only on the first
                    // run.
                    MapInfo.Mapping.FeatureLayer branchFeatureLayer = Instance.MapControl.Map.Map.Layers[peerBranchTable.Alias] as MapInfo.Mapping.FeatureLayer;


                    //Create Layer from the table and load to map
                    if (branchFeatureLayer == null)
                    {
                        // Inserted at index 0, so branch points draw above every other layer.
                        branchFeatureLayer = new MapInfo.Mapping.FeatureLayer(peerBranchTable, peerBranchTable.Alias, peerBranchTable.Alias);
                        Instance.MapControl.Map.Map.Layers.Insert(0, branchFeatureLayer);
                    }
                    else
                    {
                        // Looks the layer up by alias once more, which yields the same object.
                        branchFeatureLayer = Instance.MapControl.Map.Map.Layers[peerBranchTable.Alias] as MapInfo.Mapping.FeatureLayer;

                    }

                    // Visits only label layers; just the one named "Labels" gets a source for the
                    // branch table.
                    foreach (MapInfo.Mapping.LabelLayer layer in Instance.MapControl.Map.Map.Layers.GetMapLayerEnumerator(new MapInfo.Mapping.FilterByLayerType(MapInfo.Mapping.LayerType.Label)))
                    {
                        if (layer != null)
                        {
                            if (layer.Name == "Labels")
                            {
                                // Built with the table's alias, so it can be matched against an
                                // existing source of the same alias.
                                LabelSource lblSource = new LabelSource(peerBranchTable, peerBranchTable.Alias, peerBranchTable.Alias);
                                // Drops an older source for the same table, so labels are not
                                // listed twice. The loop stops right after the removal, so
                                // enumeration does not go on over the changed collection.
                                foreach (MapInfo.Mapping.LabelSource lblsrc in layer.Sources)
                                {
                                    if (lblsrc.Alias == lblSource.Alias)
                                    {
                                        layer.Sources.Remove(lblsrc);
                                        break;
                                    }
                                }

                                // Captions use the column chosen for labelling, default Name.
                                lblSource.DefaultLabelProperties.Caption = Instance.labelByValue;
                                // Labels are added switched off; the caption setting is ready once
                                // labels are turned on.
                                lblSource.DefaultLabelProperties.Visibility.Enabled = false;
                                // Index 0 places the branch labels first in the layer's source
                                // list.
                                layer.Sources.Insert(0, lblSource);
                            }
                        }
                    }

                    Instance.MapControl.SetProgressBarValue(60);
                    // Themes from an earlier run are cleared, so new ones are not stacked on old
                    // ones.
                    branchFeatureLayer.Modifiers.Clear();

                    // With zero rows no theme is built; BranchMappingTheme becomes null in the
                    // else branch.
                    if ((peerBranchDataTable != null) && (peerBranchDataTable.Rows.Count > 0))
                    {
                        // Reset so a run without graduated symbols leaves no ranged theme.
                        _pointRangeTheme = null;
                        // Bin 0 is always 0 to 0 in every case below. Example for the five-bin
                        // case: MINIMUM 10.4, MEDIAN 20.6, AVERAGE 35.2, SD 50, MAXIMUM 90 give
                        // bins [0,0], [10,21], [21,35], [35,50], [50,90]. Math.Round rounds halves
                        // to the even number, so 2.5 becomes 2.
                        if (Instance.showGraduatedSymbol)
                        {
                            // No SD but a MAXIMUM: the bins stop at MEDIAN or AVERAGE instead of
                            // reaching SD and MAXIMUM.
                            if (graduatedDataTable.Rows[0].IsNull("SD") && !graduatedDataTable.Rows[0].IsNull("MAXIMUM"))
                            {
                                // When rounded MEDIAN, MINIMUM and AVERAGE are all equal, a
                                // MEDIAN-to-AVERAGE bin would be empty, so only two bins are
                                // built.
                                if (Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0) == Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MINIMUM"]), 0) && Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MINIMUM"]), 0) == Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["AVERAGE"]), 0))
                                {
                                    // Two bins: the zero bin and MINIMUM to MEDIAN.
                                    _pointRangeTheme = new RangedTheme((FeatureLayer)branchFeatureLayer, "Balance", "Balance", 2, DistributionMethod.EqualNumeric);
                                    //==== 1st graduated
                                    _pointRangeTheme.Bins[1].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MINIMUM"]), 0);
                                    _pointRangeTheme.Bins[1].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0);
                                    //==== default balance graduated
                                    _pointRangeTheme.Bins[0].Min = 0;
                                    _pointRangeTheme.Bins[0].Max = 0;

                                }

                                else
                                {
                                    // Three bins: the zero bin, MINIMUM to MEDIAN and MEDIAN to
                                    // AVERAGE.
                                    _pointRangeTheme = new RangedTheme((FeatureLayer)branchFeatureLayer, "Balance", "Balance", 3, DistributionMethod.EqualNumeric);
                                    //==== 2nd graduated
                                    _pointRangeTheme.Bins[2].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0);
                                    _pointRangeTheme.Bins[2].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["AVERAGE"]), 0);
                                    //==== 1st graduated
                                    _pointRangeTheme.Bins[1].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MINIMUM"]), 0);
                                    _pointRangeTheme.Bins[1].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0);
                                    //==== default balance graduated
                                    _pointRangeTheme.Bins[0].Min = 0;
                                    _pointRangeTheme.Bins[0].Max = 0;
                                }
                            }
                            else if (graduatedDataTable.Rows[0].IsNull("SD") || graduatedDataTable.Rows[0].IsNull("MAXIMUM") || graduatedDataTable.Rows[0].IsNull("AVERAGE") || graduatedDataTable.Rows[0].IsNull("MEDIAN") || graduatedDataTable.Rows[0].IsNull("MINIMUM"))
                            {
                                // One bin, 0 to 0.
                                _pointRangeTheme = new RangedTheme((FeatureLayer)branchFeatureLayer, "Balance", "Balance", 1, DistributionMethod.EqualNumeric);
                                //==== default balance graduated
                                _pointRangeTheme.Bins[0].Min = 0;
                                _pointRangeTheme.Bins[0].Max = 0;


                            }
                            else
                            {
                                // Five bins: zero, MINIMUM to MEDIAN, MEDIAN to AVERAGE, AVERAGE
                                // to SD, SD to MAXIMUM.
                                _pointRangeTheme = new RangedTheme((FeatureLayer)branchFeatureLayer, "Balance", "Balance", 5, DistributionMethod.EqualNumeric);
                                //==== 4th graduated
                                _pointRangeTheme.Bins[4].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["SD"]), 0);
                                _pointRangeTheme.Bins[4].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MAXIMUM"]), 0);
                                //==== 3rd graduated
                                _pointRangeTheme.Bins[3].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["AVERAGE"]), 0);
                                _pointRangeTheme.Bins[3].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["SD"]), 0);
                                //==== 2nd graduated
                                _pointRangeTheme.Bins[2].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0);
                                _pointRangeTheme.Bins[2].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["AVERAGE"]), 0);
                                //==== 1st graduated
                                _pointRangeTheme.Bins[1].Min = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MINIMUM"]), 0);
                                _pointRangeTheme.Bins[1].Max = Math.Round(Convert.ToDouble(graduatedDataTable.Rows[0]["MEDIAN"]), 0);
                                //==== default balance graduated
                                _pointRangeTheme.Bins[0].Min = 0;
                                _pointRangeTheme.Bins[0].Max = 0;
                            }
                            // The bins were edited by hand, so the theme takes them as custom
                            // ranges, which recomputing keeps, before it is added to the layer.
                            _pointRangeTheme.Distribution = DistributionMethod.CustomRanges;
                            // The bins are recomputed, then the styles, then the whole theme, so
                            // the edited ranges carry through before the theme is appended.
                            _pointRangeTheme.RecomputeBins();
                            _pointRangeTheme.RecomputeStyles();
                            _pointRangeTheme.Recompute();
                            // Appended first, so the individual-value theme appended below comes
                            // after it in the modifier list.
                            branchFeatureLayer.Modifiers.Append(_pointRangeTheme);
                        }
                        // The graduated symbol sizes start at the shared default point size and
                        // grow by 4 for each bin; for example, a size of 8 with five bins gives 8,
                        // 12, 16, 20 and 24.
                        double binPointSize = Instance.defaultBranchPointStyle.PointSize;
                        // Guards the size-stepping block below, so it runs at most once per call
                        // and binPointSize is not stepped twice.
                        bool addedGraduatedTheme = false;
                        // "Default" and "Type" both build the theme on the Name column; in the
                        // "Type" case colours are then matched against key prefixes further down.
                        if (Instance.colorByValue == "Default" || Instance.colorByValue == "Type")
                        {
                            _peerBranchMappingTheme = new MapInfo.Mapping.Thematics.IndividualValueTheme((MapInfo.Mapping.FeatureLayer)branchFeatureLayer, "Name", "Name");
                        }
                        else
                        {
                            _peerBranchMappingTheme = new MapInfo.Mapping.Thematics.IndividualValueTheme((MapInfo.Mapping.FeatureLayer)branchFeatureLayer, Instance.colorByValue, Instance.colorByValue);
                        }

                        // ModelStyle is the style that bins keep when nothing below restyles them.
                        if (Instance.boolDisplayRest)
                        {
                            // Combines the default symbol code and size with the colour of the
                            // rest style.
                            SimpleVectorPointStyle rest = new SimpleVectorPointStyle((((SimpleVectorPointStyle)Instance.defaultBranchPointStyleToApply.Clone()).Code), ((Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color), (Instance.defaultBranchPointStyleToApply.Clone() as SimpleVectorPointStyle).PointSize);

                            _peerBranchMappingTheme.ModelStyle.SymbolStyle = rest;

                        }
                        else
                        {
                            // A transparent symbol of size 1 hides the branches that no rule below
                            // colours.
                            SimpleVectorPointStyle rest = new SimpleVectorPointStyle(0, System.Drawing.Color.Transparent, 1.0);
                            _peerBranchMappingTheme.ModelStyle.SymbolStyle = rest;
                        }
                        // Rebuilds bin styles from ModelStyle before the per-bin colours are set.
                        _peerBranchMappingTheme.RecomputeStyles();


                        Instance.MapControl.SetProgressBarValue(70);


                        // Counts the bins that were given a colour from the dictionary; once it
                        // reaches the bin count the loop stops.
                        int bankSymbolMapped = 0;
                        // Stays false only when no bin was coloured and no rest style was applied;
                        // the ranged theme is then dropped below.
                        bool colorBankMappedToTheme = false;
                        if (Instance.colorForBankIndividualTheme != null)
                        {
                            // A list copy of the dictionary lets the "Type" branch search its keys
                            // one by one.
                            List<KeyValuePair<string, Color>> myList = Instance.colorForBankIndividualTheme.ToList();
                            for (int BinCtr = 0; BinCtr < _peerBranchMappingTheme.Bins.Count; BinCtr++)
                            {
                                // The graduated sizes are set during the first pass, which needs
                                // at least one individual-value bin.
                                if (addedGraduatedTheme == false && _pointRangeTheme != null)
                                {
                                    for (int BinCtrPoint = 0; BinCtrPoint < _pointRangeTheme.Bins.Count; BinCtrPoint++)
                                    {
                                        // Each range bin gets a transparent copy of the default
                                        // symbol, so only size shows, while colour comes from the
                                        // individual-value theme.
                                        _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                        _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.Color = System.Drawing.Color.Transparent;
                                        _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.PointSize = binPointSize;
                                        binPointSize = binPointSize + 4;
                                    }
                                    // Spreading by symbol size only, so the ranged theme varies
                                    // size and leaves colour alone.
                                    _pointRangeTheme.SpreadBy = SpreadByPart.SymbolSize;
                                    _pointRangeTheme.SizeSpreadBy = SizeSpreadMethod.Symbol;
                                    _pointRangeTheme.ApplyStylePart = StylePart.SymbolStyle;
                                    _pointRangeTheme.Recompute();
                                    _pointRangeTheme.RecomputeStyles();
                                    _pointRangeTheme.RecomputeBins();
                                    addedGraduatedTheme = true;
                                }
                                if (bankSymbolMapped >= _peerBranchMappingTheme.Bins.Count)
                                {
                                    break;
                                }

                                // An empty dictionary skips colour matching, so each bin gets at
                                // most the rest colour.
                                if (Instance.colorForBankIndividualTheme.Keys.Count > 0)
                                {
                                    colorBankMappedToTheme = true;

                                    // For every column other than Type, a key must equal the
                                    // trimmed bin value exactly.
                                    if (Instance.colorByValue != "Type")
                                    {
                                        if (Instance.colorForBankIndividualTheme.ContainsKey(_peerBranchMappingTheme.Bins[BinCtr].Value.ToString().Trim()))
                                        {
                                            // A fresh clone of the default symbol per bin, so
                                            // colouring one bin does not change the others.
                                            _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                            _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle.Color = Instance.colorForBankIndividualTheme[_peerBranchMappingTheme.Bins[BinCtr].Value.ToString().Trim()];
                                            ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = Instance.colorForBankIndividualTheme[_peerBranchMappingTheme.Bins[BinCtr].Value.ToString().Trim()];
                                            bankSymbolMapped++;
                                        }
                                        else if (Instance.boolDisplayRest)
                                        {
                                            _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                            _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle.Color = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                            ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                        }
                                    }
                                    else
                                    {
                                        bool isFound = false;
                                        foreach (var item in myList)
                                        {
                                            // Each key is compared only up to its first colon, and
                                            // the first key whose prefix matches the trimmed bin
                                            // value gives the colour.
                                            if (item.Key.ToString().Substring(0, item.Key.ToString().IndexOf(":")) == _peerBranchMappingTheme.Bins[BinCtr].Value.ToString().Trim()) //Type 
                                            {

                                                _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                                _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle.Color = item.Value;

                                                ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = item.Value;
                                                isFound = true;
                                                break;
                                            }
                                        }
                                        if (isFound)
                                        {
                                            // Only a match counts toward the stop limit;
                                            // rest-coloured bins are not counted.
                                            bankSymbolMapped++;
                                        }
                                        else
                                        {
                                            if (Instance.boolDisplayRest)
                                            {
                                                _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                                _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle.Color = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                                ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                            }
                                        }
                                    }

                                }
                                else
                                {
                                    // With an empty dictionary, showing the rest still counts as
                                    // mapped, so the ranged theme is kept.
                                    if (Instance.boolDisplayRest)
                                    {
                                        _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                        _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle.Color = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                        ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = (Instance.BMWDisplayRestBranchStyle.Clone() as SimpleVectorPointStyle).Color;
                                        colorBankMappedToTheme = true;
                                    }
                                }
                            }
                            // If nothing was mapped, every modifier including the ranged theme is
                            // removed and the field cleared, so the published ranged theme is
                            // null.
                            if (!colorBankMappedToTheme)
                            {
                                branchFeatureLayer.Modifiers.Clear();
                                _pointRangeTheme = null;
                            }
                        }
                        else
                        {
                            // With no colour dictionary, bins are styled by position from the
                            // ranked style list, up to the limit; for example, with a limit of 10
                            // and 14 bins, bins 0 to 9 take list entries 0 to 9.
                            for (int BinCtr = 0; BinCtr < _peerBranchMappingTheme.Bins.Count; BinCtr++)
                            {
                                if (BinCtr >= maxNoOfIndividualCountInBMW)
                                {
                                    break;
                                }
                                // The list must hold at least as many styles as the bins styled
                                // here.
                                _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = (BasePointStyle)top20BrancheInstitutionsStyle[BinCtr];
                                ((SimpleInterior)_peerBranchMappingTheme.Bins[BinCtr].Style.AreaStyle.Interior).ForeColor = top20BrancheInstitutionsStyle[BinCtr].Color;
                            }


                            // Bins past the limit get the default symbol and the all-others bin
                            // gets the rest style; otherwise both get a transparent symbol.
                            if (Instance.boolDisplayRest)
                            {
                                if (_peerBranchMappingTheme.Bins.Count > Instance.maxNoOfIndividualCountInBMW)
                                {
                                    // Bins from the limit onward get clones of the default symbol.
                                    for (int BinCtr = Instance.maxNoOfIndividualCountInBMW; BinCtr < _peerBranchMappingTheme.Bins.Count; BinCtr++)
                                    {
                                        _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                    }
                                    // The graduated sizes are set here only when there are more
                                    // bins than the limit.
                                    if (addedGraduatedTheme == false && _pointRangeTheme != null)
                                    {
                                        for (int BinCtrPoint = 0; BinCtrPoint < _pointRangeTheme.Bins.Count; BinCtrPoint++)
                                        {
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle = Instance.defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.Color = System.Drawing.Color.Transparent;
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.PointSize = binPointSize;
                                            binPointSize = binPointSize + 4;
                                        }
                                        _pointRangeTheme.SpreadBy = SpreadByPart.SymbolSize;
                                        _pointRangeTheme.SizeSpreadBy = SizeSpreadMethod.Symbol;
                                        _pointRangeTheme.ApplyStylePart = StylePart.SymbolStyle;
                                        // Only styles are recomputed on this path, not bins or the
                                        // whole theme.
                                        _pointRangeTheme.RecomputeStyles();
                                        addedGraduatedTheme = true;
                                    }
                                }
                                // The shared rest style itself is assigned, not a clone.
                                _peerBranchMappingTheme.AllOthersBin.Style.SymbolStyle = Instance.BMWDisplayRestBranchStyle;


                            }
                            else
                            {
                                // One transparent style object is shared by every bin past the
                                // limit and by the all-others bin.
                                SimpleVectorPointStyle rest = new SimpleVectorPointStyle(0, System.Drawing.Color.Transparent, 1.0);
                                if (_peerBranchMappingTheme.Bins.Count > Instance.maxNoOfIndividualCountInBMW)
                                {
                                    for (int BinCtr = Instance.maxNoOfIndividualCountInBMW; BinCtr < _peerBranchMappingTheme.Bins.Count; BinCtr++)
                                    {
                                        _peerBranchMappingTheme.Bins[BinCtr].Style.SymbolStyle = rest;
                                    }
                                    if (addedGraduatedTheme == false && _pointRangeTheme != null)
                                    {
                                        for (int BinCtrPoint = 0; BinCtrPoint < _pointRangeTheme.Bins.Count; BinCtrPoint++)
                                        {
                                            // Range bins get clones of the transparent style,
                                            // sized step by step from binPointSize.
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle = rest.Clone() as BasePointStyle;
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.Color = System.Drawing.Color.Transparent;
                                            _pointRangeTheme.Bins[BinCtrPoint].Style.SymbolStyle.PointSize = binPointSize;
                                            binPointSize = binPointSize + 4;
                                        }
                                        _pointRangeTheme.SpreadBy = SpreadByPart.SymbolSize;
                                        _pointRangeTheme.SizeSpreadBy = SizeSpreadMethod.Symbol;
                                        _pointRangeTheme.ApplyStylePart = StylePart.SymbolStyle;
                                        _pointRangeTheme.RecomputeStyles();

                                        addedGraduatedTheme = true;
                                    }
                                }
                                _peerBranchMappingTheme.AllOthersBin.Style.SymbolStyle = rest;
                            }
                        }

                        // Appended after the ranged theme set up earlier.
                        branchFeatureLayer.Modifiers.Append(_peerBranchMappingTheme);
                        if (branchFeatureLayer != null)
                        {
                            branchFeatureLayer.Enabled = true;
                        }

                       

                        // Published for other parts of the manager, such as the legend built
                        // below.
                        BranchMappingTheme = _peerBranchMappingTheme;
                        BranchMappingRangedTheme = _pointRangeTheme;




                    }
                    else
                    {
                        // No rows: the ranged theme property takes whatever _pointRangeTheme holds
                        // at this point, since it is reset only when rows exist.
                        BranchMappingTheme = null;
                        BranchMappingRangedTheme = _pointRangeTheme;
                    }
                    // Closed only if it is still open.
                    if (miConnection.State == ConnectionState.Open)
                        miConnection.Close();


                    compileTable.Dispose();

                    // Closes the wrapped ADO table so the alias is free for the next call.
                    Session.Current.Catalog.CloseTable(peerBranchAdoNetTable.Alias);
                }
                else
                {
                    BranchMappingTheme = null;
                    BranchMappingRangedTheme = null;

                }
                // Reloaded after the themes are published, so the legend shows the current theme
                // state.
                this.MapControl.LoadLegend();
            }
            catch (Exception ex)
            {

                // Errors go to the enterprise library policy named "ExceptionPolicy", and
                // execution goes on to finish the progress bar.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // Runs after success or a handled exception, so the bar always ends at 100 and is
            // hidden.
            Instance.MapControl.SetProgressBarValue(100);
            Instance.MapControl.HideProgressBar();
        }






        public CompositeStyle GetCustCordPointStyle(string pointStyle)
        {
            // Only position 0 selects the legacy parser.
            int index = pointStyle.IndexOf("[Style]");
            // Only CRLF pairs split lines; a lone LF does not.
            string[] tempStyle = Regex.Split(pointStyle, "\r\n");
            CompositeStyle pointComposeStyle = null;
            if (index == 0)
            {

                BasePointStyle pointStyle1 = LegacyStyleSettings.ParseCoordinateStyleSymbol(tempStyle, 0).GetSymbolStyle();
                if (pointStyle1 != null)
                {
                    // The point symbol is wrapped in a composite style for callers that take one.
                    pointComposeStyle = new CompositeStyle(pointStyle1);
                }
            }
            else
            {
                pointComposeStyle = new StyleFactory().FromMBString(pointStyle);
            }
            return pointComposeStyle;
        }
        /// <summary>
        /// Fills the default colour list only when it is null or empty, so repeated calls keep the
        /// existing list.
        /// </summary>
        public void FillDefaultBankColor()
        {

            if (Instance.BMWDefaultColorList == null || Instance.BMWDefaultColorList.Count == 0)
            {
                Instance.FillBMWArray();
            }

        }
        /// <summary>
        /// Looks up a stored custom coordinate layer by name and rebuilds its point layer from the
        /// stored points. A null or empty style argument falls back to the style saved with the
        /// layer. Nothing is drawn when the layer or its points are not found.
        /// </summary>
        public void RestoreCustomCoordinateFile(string CoordinateLayerName, string style, bool IsCurrentFile)
        {
            // Logs the declaring type and the method signature.
            Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType, System.Reflection.MethodBase.GetCurrentMethod()));

            DataTable custcoordFile = null;
            DataTable custcoordFilePoints = null;
            try
            {
                // Only the first returned row is used.
                custcoordFile = SQLDBManager.Instance.GetCoustomCoordinateFileFromDB(CoordinateLayerName);

                if (custcoordFile != null)
                {
                    if (custcoordFile.Rows != null && custcoordFile.Rows.Count > 0)
                    {

                        // The first 8 characters of custcordid are the key used to fetch the
                        // points.
                        custcoordFilePoints = SQLDBManager.Instance.GetCustCoordPoint(custcoordFile.Rows[0]["custcordid"].ToString().Substring(0, 8));
                        if (custcoordFilePoints != null)
                        {
                            if (custcoordFilePoints.Rows.Count > 0)
                            {
                                if (string.IsNullOrEmpty(style))
                                {
                                    // The stored style string is used only when the caller passed
                                    // none.
                                    style = custcoordFile.Rows[0]["style"].ToString();
                                }
                                // The first column of the row supplies the layer name.
                                CreateTempPointLayer(custcoordFile.Rows[0][0].ToString(), style, custcoordFilePoints, true, IsCurrentFile, false);
                            }

                        }
                    }
                    custcoordFile = null;
                    custcoordFilePoints = null;
                }
            }
            catch (Exception ex)
            {
                // Database or layer errors go to the "ExceptionPolicy" policy and are not
                // rethrown.
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            finally
            {
                custcoordFile = null;
                custcoordFilePoints = null;
            }
        }

        /// <summary>
        /// The CustomCoordinate object is created once, bound to the current map control, and
        /// reused by later calls.
        /// </summary>
        public void LoadAllCustomCoordinateFile()
        {
            if (Instance.custCoord == null)
                Instance.custCoord = new CustomCoordinate(Instance.MapControl);
            // Builds the point layers through the shared CustomCoordinate object, passing false.
            Instance.custCoord.CreateAllPointLayer(false);
        }



    }
}
