/*
 * Restores saved branch-mapping, range-theme, display-area and legend-frame settings into
 * ThemeManager's shared fields, either from a legacy settings object or from XML text stored for a
 * saved map ID. On the legacy path, RestoreBranchMappingSettings(LegacyBranchInfo) turns coded
 * enums and delimited strings into the field values the branch wizard reads.
 * RestoreBranchMappingLegendSettings(LegacyBranchInfo) then builds the legend filter object from
 * those same fields, so it must run second. RestoreBranchMappingLastSelectedCustomArea only acts
 * once that filter object exists. The saved-map path fetches text from SQLDBManager by
 * MapsThemeKeys key and deserializes it with XmlSerializer, and both range-theme restores end by
 * mirroring _RangeThemeSettings into DefaultRangeThemeChangeSettings.
 */
using System;
using System.Collections.Generic;
using System.Text;

using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Styles;
using MapInfo.Windows.Controls;
using System.Drawing;

using LANVARIO.Map.Controls;
using System.IO;
using LANVARIO.Map.Entities;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Text.RegularExpressions;
using Microsoft.Practices.EnterpriseLibrary.Logging;
namespace LANVARIO.Map.Manager
{
    public partial class ThemeManager : IDisposable
    {
        /// <summary>
        /// Translates a legacy branch-settings object into the manager's branch fields and returns
        /// true. It returns false and leaves every field untouched when branchSettings is null.
        /// Each group of fields is first reset to a default and then overwritten from the input, so
        /// nothing from a previously restored map survives.
        /// </summary>
        public bool RestoreBranchMappingSettings(LegacyBranchInfo branchSettings)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (branchSettings != null)
            {
                // An empty FilterIds means no filter, and isSpecificInstAllChecked stays true. A
                // non-empty value clears that flag and fills the institution pair or the
                // holding-company pair, depending on FilterIdType. Any other FilterIdType clears
                // the flag but leaves both id strings empty.
                selectedInstitutes = string.Empty;
                selectedHoldingCompanies = string.Empty;
                isSpecificInstAllChecked = true;
                InstitutionsIds = string.Empty;
                HoldingssIds = string.Empty;
                if (!string.IsNullOrEmpty(branchSettings.FilterIds))
                {
                    isSpecificInstAllChecked = false;
                    if (branchSettings.FilterIdType == LegacyFilterType.Institution)
                    {
                        selectedInstitutes = branchSettings.FilterIds;
                        InstitutionsIds = branchSettings.FilterIds;
                    }
                    else if (branchSettings.FilterIdType == LegacyFilterType.HoldingCompany)
                    {
                        selectedHoldingCompanies = branchSettings.FilterIds;
                        HoldingssIds = branchSettings.FilterIds;
                    }
                }
                // The institute type is fixed to "I", the same value RestoreBranchMapping passes
                // to PopulateSpecificInstitutionData.
                instituteType = "I";
                maxNoOfIndividualCountInBMW = branchSettings.MaxNoOfColor;
                boolDisplayRest = branchSettings.ShowRestAsOneColor;
                showEntireDataTable = true;
                // Maps the ColorBy code to a legend caption and a data column. Codes 0 and 3, and
                // any unknown code, all give "Institution"/"Name". For example, ColorBy 1 gives
                // "Holding Companies" and column "H_Name".
                switch (branchSettings.ColorBy)
                {
                    case 0:
                        colorByBranchTextforLegend = "Institution";
                        colorByValue = "Name";
                        break;
                    case 1:
                        colorByBranchTextforLegend = "Holding Companies";
                        colorByValue = "H_Name";
                        break;
                    case 2:
                        colorByBranchTextforLegend = "Bank Type";
                        colorByValue = "Type";
                        break;
                    case 3:
                        colorByBranchTextforLegend = "Institution";
                        colorByValue = "Name";
                        break;
                    default:
                        colorByBranchTextforLegend = "Institution";
                        colorByValue = "Name";
                        break;
                }
                // Maps the LabelBy code to the label column. An unrecognised code falls back to
                // "BranchName", the same as code 0.
                switch (branchSettings.LabelBy)
                {
                    case 0:
                        labelByValue = "BranchName";
                        break;
                    case 1:
                        labelByValue = "Name";
                        break;
                    case 2:
                        labelByValue = "H_Name";
                        break;
                    case 3:
                        labelByValue = "BanktypeText";
                        break;
                    default:
                        labelByValue = "BranchName";
                        break;
                }
                defaultBranchPointCode = ConstantHelper.DEFAULTBRANCHPOINTCODE;
                defaultBranchPointSize = ConstantHelper.DEFAULTBRANCHPOINTSIZE;
                databaseName = string.Empty;
                tableName = string.Empty;
                // BranchDataSource holds "database;table", split on the semicolon. For example,
                // "Data;Branches" gives databaseName "Data" and tableName "Branches". With fewer
                // than two parts both names stay empty, and parts after the second are ignored.
                if (!string.IsNullOrEmpty(branchSettings.BranchDataSource))
                {
                    string[] dataSet = Regex.Split(branchSettings.BranchDataSource, ";");
                    if (dataSet.Length > 1)
                    {
                        databaseName = dataSet[0];
                        tableName = dataSet[1];
                    }
                }

                // These defaults stand for no bank-type filter, no deposit filter and location
                // code 1. They remain in force when BranchData is null.
                bankTypeSelected = string.Empty;
                branchDepositAmtOperator = "all";
                LeftAmount = string.Empty;
                RightAmount = string.Empty;
                getSelectedBranchLocation = 1;
                searchWhere = string.Empty;

                if (branchSettings.BranchData != null)
                {
                    bankTypeSelected = string.Empty;
                    if (!string.IsNullOrEmpty(branchSettings.BranchData.BankTypeString))
                    {
                        // Only the first character of each comma-separated item is parsed, and
                        // only digits 1 to 4 are kept. For example, "1 Bank,3 Savings Bank,9
                        // Other" becomes "1,3". The same codes 1 to 4 appear as DISPLAY values in
                        // branchBankType below.
                        var bankTypeData = branchSettings.BranchData.BankTypeString.Split(',');
                        var bankTypeValueBuilder = new StringBuilder();
                        for (int k = 0; k < bankTypeData.Length; k++)
                        {
                            int bankTypeInt;
                            if (int.TryParse(bankTypeData[k].Substring(0, 1), out bankTypeInt))
                            {
                                if (bankTypeInt > 0 && bankTypeInt < 5)
                                {
                                    bankTypeValueBuilder.Append(bankTypeInt.ToString());
                                    bankTypeValueBuilder.Append(",");
                                }
                            }
                        }
                        // Drops the trailing comma. If no item yielded a valid code,
                        // bankTypeSelected stays empty, and the legend restore reads that as all
                        // bank types.
                        if (bankTypeValueBuilder.Length > 0)
                        {
                            bankTypeValueBuilder.Remove(bankTypeValueBuilder.Length - 1, 1);
                            bankTypeSelected = bankTypeValueBuilder.ToString();
                        }
                    }
                    // Size1 becomes the left bound for every operator except "all", and Size2 is
                    // used only for Between. A SizeMethod outside these four cases keeps the "all"
                    // default. The legend restore turns these operator strings into numeric codes
                    // 0 to 3.
                    switch (branchSettings.BranchData.SizeMethod)
                    {
                        case LegacySizeMethod.All:
                            branchDepositAmtOperator = "all";
                            break;
                        case LegacySizeMethod.GreaterThan:
                            branchDepositAmtOperator = ">";
                            LeftAmount = branchSettings.BranchData.Size1.ToString();
                            break;
                        case LegacySizeMethod.LessThan:
                            branchDepositAmtOperator = "<";
                            LeftAmount = branchSettings.BranchData.Size1.ToString();
                            break;
                        case LegacySizeMethod.Between:
                            branchDepositAmtOperator = "Between";
                            LeftAmount = branchSettings.BranchData.Size1.ToString();
                            RightAmount = branchSettings.BranchData.Size2.ToString();
                            break;
                    }
                    // The location code is 1 for all, 2 for map area and 4 for custom. Any other
                    // GeoType keeps 1. The legend restore copies this code into BranchLocationTag.
                    switch (branchSettings.BranchData.GeoType)
                    {
                        case LegacyGeoType.All:
                            getSelectedBranchLocation = 1;
                            break;
                        case LegacyGeoType.MapArea:
                            getSelectedBranchLocation = 2;
                            break;
                        case LegacyGeoType.Custom:
                            getSelectedBranchLocation = 4;
                            break;
                    }
                    parentPath = string.Empty;
                    searchWhere = string.Empty;
                    // GeoString is a comma-separated list of "ID Name" items; the text before the
                    // first space is used as the state id. Each id becomes a quoted clause with
                    // single quotes doubled, and the clauses are joined with OR. For example, "CA
                    // California,NV Nevada" gives "(Branch.State='CA') OR (Branch.State='NV')".
                    // Items with no space, or with a space at position 0, are skipped.
                    if (branchSettings.BranchData.GeoType == LegacyGeoType.Custom && !string.IsNullOrEmpty(branchSettings.BranchData.GeoString))
                    {
                        var geoStringwithComma = branchSettings.BranchData.GeoString.Split(',');
                        var finalWhereString = new StringBuilder();
                        for (int j = 0; j < geoStringwithComma.Length; j++)
                        {
                            var spaceIndex = geoStringwithComma[j].IndexOf(' ');
                            if (spaceIndex > 0)
                            {
                                string addId = geoStringwithComma[j].Substring(0, spaceIndex).Trim();
                                finalWhereString.Append("(Branch.State=");
                                finalWhereString.Append("'");
                                finalWhereString.Append(addId.Replace("'", "''"));
                                finalWhereString.Append("'");
                                finalWhereString.Append(") OR ");
                            }
                        }
                        if (finalWhereString.Length > 0)
                        {
                            // Cuts the string at the last " OR " so the trailing separator is
                            // removed and only the joined clauses remain.
                            searchWhere = finalWhereString.ToString().Remove(finalWhereString.ToString().LastIndexOf(" OR "));
                        }
                    }
                }
                // Fixed pairs of a bank-type display code and its label, replacing whatever list
                // was held before.
                branchBankType = new List<BranchColumnByValue>()
                {
                    new BranchColumnByValue() {DISPLAY=3,VALUE="Savings Bank"},
                    new BranchColumnByValue() {DISPLAY=2,VALUE="Savings &amp;&amp; Loan Association"},
                    new BranchColumnByValue() {DISPLAY=1,VALUE="Bank"},
                    new BranchColumnByValue() {DISPLAY=4,VALUE="Credit Union"}
                };
                showGraduatedSymbol = branchSettings.Graduated;
                // branchInstituteIds is filled only when OneColorType selects institutions or
                // holding companies and the matching total (TotalInst or TotalHc) is positive. It
                // then holds the BranchID of each listed item, joined with commas. In every other
                // case it stays empty.
                branchInstituteIds = string.Empty;
                if (branchSettings.OneColorType == LegacyOneColorType.SelectedInstitutions && branchSettings.TotalInst > 0)
                {
                    if (branchSettings.Institutions != null && branchSettings.Institutions.Count > 0)
                    {
                        var idsBuilder = new StringBuilder();
                        foreach (var item in branchSettings.Institutions)
                        {
                            idsBuilder.Append(item.BranchID);
                            idsBuilder.Append(",");
                        }
                        if (idsBuilder.Length > 0)
                        {
                            idsBuilder.Remove(idsBuilder.Length - 1, 1);
                            branchInstituteIds = idsBuilder.ToString();
                        }
                    }
                }
                else if (branchSettings.OneColorType == LegacyOneColorType.SelectedHoldingCompanies && branchSettings.TotalHc > 0)
                {
                    if (branchSettings.HoldingCompanies != null && branchSettings.HoldingCompanies.Count > 0)
                    {
                        var idsBuilder = new StringBuilder();
                        foreach (var item in branchSettings.HoldingCompanies)
                        {
                            idsBuilder.Append(item.BranchID);
                            idsBuilder.Append(",");
                        }
                        if (idsBuilder.Length > 0)
                        {
                            idsBuilder.Remove(idsBuilder.Length - 1, 1);
                            branchInstituteIds = idsBuilder.ToString();
                        }
                    }
                }
                unselectedIds = string.Empty;

                // The default symbol is a green vector point built from the constant code and
                // size. The symbol to apply starts as a clone of it, so later edits to one do not
                // change the other. It is replaced by the saved symbol only when the whole
                // LayerInfo/StyleSettings/SymbolSettings chain is present.
                defaultBranchPointStyle = new SimpleVectorPointStyle(ConstantHelper.DEFAULTBRANCHPOINTCODE,
                    ColorTranslator.FromHtml("#00FF00"), ConstantHelper.DEFAULTBRANCHPOINTSIZE);
                defaultBranchPointStyleToApply = defaultBranchPointStyle.Clone() as BasePointStyle;

                if (branchSettings.LayerInfo != null && branchSettings.LayerInfo.StyleSettings != null && branchSettings.LayerInfo.StyleSettings.SymbolSettings != null)
                    defaultBranchPointStyleToApply = branchSettings.LayerInfo.StyleSettings.SymbolSettings.GetSymbolStyle();

                // BMWColorList is rebuilt only when RangeColors has entries; otherwise it keeps
                // its current value. Each saved range colour goes through
                // ConvertWin32ToARGBOpaque.
                FillDefaultBankColor();
                if (branchSettings.RangeColors != null && branchSettings.RangeColors.Count > 0)
                {
                    BMWColorList = new List<Color>();
                    foreach (var item in branchSettings.RangeColors)
                    {
                        BMWColorList.Add(item.ConvertWin32ToARGBOpaque());
                    }
                }
                // The "rest" style takes its symbol shape from the style to apply, or from a clone
                // of the default when that style is null. Only its colour is then replaced with
                // RestColor.
                BMWDisplayRestBranchStyle = defaultBranchPointStyle.Clone() as BasePointStyle;
                if (defaultBranchPointStyleToApply != null)
                    BMWDisplayRestBranchStyle = (BasePointStyle)defaultBranchPointStyleToApply.Clone();
                BMWDisplayRestBranchStyle.Color = branchSettings.RestColor.ConvertWin32ToARGBOpaque();
                // Cleared so per-bank colours from an earlier map do not carry over into this one.
                colorForBankIndividualTheme = null;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Rebuilds the filter object's list of previously selected custom areas from the legacy
        /// GeoString. It does nothing unless both branchSettings and branchPeerMappingFilters are
        /// non-null, so it only has an effect after RestoreBranchMappingLegendSettings has created
        /// the filter object.
        /// </summary>
        public void RestoreBranchMappingLastSelectedCustomArea(LegacyBranchInfo branchSettings)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            if (branchSettings != null && branchPeerMappingFilters != null)
            {
                // The list is reset first, so a geo type other than Custom, or an empty GeoString,
                // leaves it null rather than stale.
                branchPeerMappingFilters.prevLastSelectedCustomArea = null;
                if (branchSettings.BranchData.GeoType == LegacyGeoType.Custom && !string.IsNullOrEmpty(branchSettings.BranchData.GeoString))
                {
                    branchPeerMappingFilters.prevLastSelectedCustomArea = new List<CustomArea>();
                    var geoStringwithComma = branchSettings.BranchData.GeoString.Split(',');
                    for (int j = 0; j < geoStringwithComma.Length; j++)
                    {
                        CustomArea selectedCustomArea = null;
                        var spaceIndex = geoStringwithComma[j].IndexOf(' ');
                        if (spaceIndex > 0)
                        {
                            // For "NV Nevada", addId is "NV" and addName is the rest after the
                            // first space, trimmed to "Nevada".
                            string addId = geoStringwithComma[j].Substring(0, spaceIndex).Trim();
                            string addName = geoStringwithComma[j].Substring(spaceIndex).Trim();

                            // The stored state record is preferred. When the lookup returns
                            // nothing, or a record without a StateCode, a State-type area is built
                            // from the parsed id and name instead, so every item that has a space
                            // still adds one entry.
                            selectedCustomArea = SQLDBManager.Instance.GetCustomAreaState(addId);
                            if (selectedCustomArea == null || string.IsNullOrEmpty(selectedCustomArea.StateCode))
                            {
                                selectedCustomArea = new CustomArea();
                                selectedCustomArea.Type = AreaType.State;
                                selectedCustomArea.StateCode = addId;
                                selectedCustomArea.StateName = addName;
                            }

                            branchPeerMappingFilters.prevLastSelectedCustomArea.Add(selectedCustomArea);
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Builds the legend filter object from the fields that
        /// RestoreBranchMappingSettings(LegacyBranchInfo) has just set, so it must be called after
        /// that method. The field is reset to null first and stays null when branchSettings is
        /// null.
        /// </summary>
        public void RestoreBranchMappingLegendSettings(LegacyBranchInfo branchSettings)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            branchPeerMappingFilters = null;
            if (branchSettings != null)
            {
                branchPeerMappingFilters = new BranchMappingDataOnLegend();
                branchPeerMappingFilters.DataSourceIndex = 0;
                // Converts the location code (1, 2 or 4) to short through its text form.
                branchPeerMappingFilters.BranchLocationTag = short.Parse(getSelectedBranchLocation.ToString());
                branchPeerMappingFilters.BranchLocationText = string.Empty;
                if (branchSettings.BranchData != null)
                {
                    branchPeerMappingFilters.BranchLocationText = branchSettings.BranchData.GeoString;
                }

                // An empty bank-type string means every bank type is shown.
                branchPeerMappingFilters.BankTypeAll = string.IsNullOrEmpty(bankTypeSelected);
                branchPeerMappingFilters.BankTypes = bankTypeSelected;
                // BranchDepositAll compares exactly against "all", while the operator mapping
                // ignores case. The mapping is: all → 0, between → 1, > → 2, < → 3. Any other
                // operator text leaves BranchDepositOperator unassigned.
                branchPeerMappingFilters.BranchDepositAll = branchDepositAmtOperator == "all";
                if (string.Compare(branchDepositAmtOperator, "all", true) == 0)
                {
                    branchPeerMappingFilters.BranchDepositOperator = 0;
                }
                else if (string.Compare(branchDepositAmtOperator, "between", true) == 0)
                {
                    branchPeerMappingFilters.BranchDepositOperator = 1;
                }
                else if (string.Compare(branchDepositAmtOperator, ">", true) == 0)
                {
                    branchPeerMappingFilters.BranchDepositOperator = 2;
                }
                else if (string.Compare(branchDepositAmtOperator, "<", true) == 0)
                {
                    branchPeerMappingFilters.BranchDepositOperator = 3;
                }
                branchPeerMappingFilters.BranchDepositLeftAmount = LeftAmount;
                branchPeerMappingFilters.BranchDepositRightAmount = RightAmount;

                // Both "entire" flags start true. They are cleared together when the filter type
                // has a matching non-empty id string, and stay true for any other combination.
                branchPeerMappingFilters.isEntireInstituteSelected = true;
                branchPeerMappingFilters.isEntireHCSelected = true;
                if ((branchSettings.FilterIdType == LegacyFilterType.Institution) && !string.IsNullOrEmpty(selectedInstitutes))
                {
                    branchPeerMappingFilters.isEntireInstituteSelected = false;
                    branchPeerMappingFilters.isEntireHCSelected = false;
                }
                else if ((branchSettings.FilterIdType == LegacyFilterType.HoldingCompany) && !string.IsNullOrEmpty(selectedHoldingCompanies))
                {
                    branchPeerMappingFilters.isEntireInstituteSelected = false;
                    branchPeerMappingFilters.isEntireHCSelected = false;
                }
                branchPeerMappingFilters.InstituteIds = selectedInstitutes;
                branchPeerMappingFilters.HoldingIds = selectedHoldingCompanies;
                // The count is stored as text on the legend object.
                branchPeerMappingFilters.MaxIndividualIteems = maxNoOfIndividualCountInBMW.ToString();
                branchPeerMappingFilters.displayRestSelected = boolDisplayRest;
                // The rest colour and default symbol are read from the styles prepared by the
                // settings restore. The symbol is cloned so the legend holds its own object.
                branchPeerMappingFilters.displayRestColor = BMWDisplayRestBranchStyle.Color;
                branchPeerMappingFilters.defaultBranchSymbol = defaultBranchPointStyleToApply.Clone() as BasePointStyle;
                branchPeerMappingFilters.ColorByColumn = branchSettings.ColorBy;
                branchPeerMappingFilters.GraduatedSymbolApplied = showGraduatedSymbol;
                branchPeerMappingFilters.LabelByColumn = branchSettings.LabelBy;

                // Area history is cleared here; custom areas are filled again by
                // RestoreBranchMappingLastSelectedCustomArea.
                branchPeerMappingFilters.prevLastSelectedCustomArea = null;
                branchPeerMappingFilters.prevLastSelectedAssessmentArea = null;
            }
        }

        /// <summary>
        /// Restores branch mapping for a saved map. It first removes the existing branch layer.
        /// Only when saved settings are found does it go on to restore the legend and prepare the
        /// shared wizard. The wizard is created on MapControl.pbw only if none exists yet.
        /// </summary>
        public void RestoreBranchMapping(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            RemoveBranchLayer();
            if (RestoreBranchMappingSettings(savedMapID))
            {
                RestoreBranchMappingLegendSettings(savedMapID);
                if (MapControl.pbw == null)
                {
                    MapControl.pbw = new BranchMappingWizard();
                }
                // The institution data and the data-source list are filled before the saved
                // database and table names are used to select a data-source entry.
                MapControl.pbw.PopulateSpecificInstitutionData("I", true, false, true);
                MapControl.pbw.CensusYear = MapControl.DefaultLar.CensusYear;
                MapControl.pbw.StartPosition = FormStartPosition.CenterParent;
                MapControl.pbw.HideTreeViewPopups();
                MapControl.pbw.FillBranchMappingDataSource();
                MapControl.pbw.SetBranchMappingDataSourceSelectedIndex(databaseName, tableName);
            }
        }

        /// <summary>
        /// Loads the branch settings stored for a saved map and copies them field by field into the
        /// manager. It returns false and leaves every field unchanged when nothing is stored.
        /// Unlike the legacy overload, it carries values over as saved instead of translating
        /// codes.
        /// </summary>
        public bool RestoreBranchMappingSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            BranchMappingSettings branchSettings = null;
            string mapState = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.BranchMappingSettings, "");
            if (!string.IsNullOrEmpty(mapState))
            {
                // The "&#x1" sequence is stripped before XmlSerializer reads the text, because it
                // would reject that character reference.
                mapState = mapState.Replace("&#x1", "");
                using (MemoryStream mapStateStream = new MemoryStream(MapState.StringToUTF8ByteArray(mapState)))
                {
                    XmlSerializer deserializer = new XmlSerializer(typeof(BranchMappingSettings));
                    branchSettings = (BranchMappingSettings)deserializer.Deserialize(mapStateStream);
                    mapStateStream.Flush();
                    mapStateStream.Close();
                }
            }
            if (branchSettings != null)
            {
                selectedInstitutes = branchSettings.selectedInstitutes;
                selectedHoldingCompanies = branchSettings.selectedHoldingCompanies;
                maxNoOfIndividualCountInBMW = branchSettings.DefaultBinCountBinCount;
                boolDisplayRest = branchSettings.boolDisplayRest;
                showEntireDataTable = branchSettings.showEntireDataTable;
                colorByValue = branchSettings.colorByValue;
                colorByBranchTextforLegend = branchSettings.colorByBranchTextforLegend;
                labelByValue = branchSettings.labelByValue;
                defaultBranchPointCode = branchSettings.defaultBranchPointCode;
                defaultBranchPointSize = branchSettings.defaultBranchPointSize;
                databaseName = branchSettings.databaseName;
                tableName = branchSettings.tableName;
                searchWhere = branchSettings.searchWhere;
                bankTypeSelected = branchSettings.bankTypeSelected;
                branchDepositAmtOperator = branchSettings.branchDepositAmtOperator;
                LeftAmount = branchSettings.LeftAmount;
                RightAmount = branchSettings.RightAmount;
                getSelectedBranchLocation = branchSettings.getSelectedBranchLocation;
                instituteType = branchSettings.instituteType;
                InstitutionsIds = branchSettings.InstitutionsIds;
                HoldingssIds = branchSettings.HoldingssIds;
                parentPath = branchSettings.parentPath;
                branchBankType = branchSettings.branchBankType;
                showGraduatedSymbol = branchSettings.showGraduatedSymbol;
                isSpecificInstAllChecked = branchSettings.isSpecificInstAllChecked;
                unselectedIds = branchSettings.unselectedIds;
                branchInstituteIds = branchSettings.branchInstituteIds;

                // Each style is rebuilt with StyleInfo.GetPointStyle only when it was saved;
                // otherwise the current style object is kept.
                if (branchSettings.defaultBranchPointStyle != null)
                {
                    defaultBranchPointStyle = (BasePointStyle)StyleInfo.GetPointStyle(branchSettings.defaultBranchPointStyle);
                }

                if (branchSettings.defaultBranchPointStyleToApply != null)
                {
                    defaultBranchPointStyleToApply = (BasePointStyle)StyleInfo.GetPointStyle(branchSettings.defaultBranchPointStyleToApply);
                }

                // Both colour lists are replaced only when the saved list has entries; an absent
                // or empty list keeps the current colours.
                if (branchSettings.BMWColorDefaultList != null && branchSettings.BMWColorDefaultList.Count > 0)
                {
                    BMWDefaultColorList = new List<Color>();
                    foreach (var item in branchSettings.BMWColorDefaultList)
                    {
                        BMWDefaultColorList.Add(item.Color);
                    }
                }
                if (branchSettings.BMWColor != null && branchSettings.BMWColor.Count > 0)
                {
                    BMWColorList = new List<Color>();
                    foreach (var item in branchSettings.BMWColor)
                    {
                        BMWColorList.Add(item.Color);
                    }
                }
                if (branchSettings.BMWDisplayRestBranchStyle != null)
                {
                    BMWDisplayRestBranchStyle = (BasePointStyle)StyleInfo.GetPointStyle(branchSettings.BMWDisplayRestBranchStyle);
                }
                // The per-bank colour map is rebuilt only when entries were saved. Dictionary.Add
                // throws if two saved entries share a key.
                if (branchSettings.colorForBankIndividualTheme != null && branchSettings.colorForBankIndividualTheme.Count > 0)
                {
                    colorForBankIndividualTheme = new Dictionary<string, Color>();

                    foreach (var item in branchSettings.colorForBankIndividualTheme)
                    {
                        colorForBankIndividualTheme.Add(item.key, item.Color.Color);
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Loads the legend filter object stored for a saved map. It is reset to null first and
        /// stays null when nothing is stored.
        /// </summary>
        public void RestoreBranchMappingLegendSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            branchPeerMappingFilters = null;
            string mapState = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.BranchMappingLegendSettings, "");
            if (!string.IsNullOrEmpty(mapState))
            {
                mapState = mapState.Replace("&#x1", "");
                // Rewrites the upper-case element name to the type's own name, because
                // XmlSerializer expects the type name as the root element by default.
                mapState = mapState.Replace("BRANCHMAPPINGDATAONLEGEND", "BranchMappingDataOnLegend");

                using (MemoryStream mapStateStream = new MemoryStream(MapState.StringToUTF8ByteArray(mapState)))
                {
                    XmlSerializer deserializer = new XmlSerializer(typeof(BranchMappingDataOnLegend));
                    branchPeerMappingFilters = (BranchMappingDataOnLegend)deserializer.Deserialize(mapStateStream);
                    mapStateStream.Flush();
                    mapStateStream.Close();
                }
            }
        }

        /// <summary>
        /// Returns the stored display-area settings, or null when none are saved. It does not
        /// assign any manager field; the caller decides what to do with the result.
        /// </summary>
        public FormDisplayArea RestoreDisplayArea(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            FormDisplayArea themeSettingsDisplayArea = null;
            string mapState = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.DisplayArea, "");
            if (!string.IsNullOrEmpty(mapState))
            {
                mapState = mapState.Replace("&#x1", "");
                using (MemoryStream mapStateStream = new MemoryStream(MapState.StringToUTF8ByteArray(mapState)))
                {
                    XmlSerializer deserializer = new XmlSerializer(typeof(FormDisplayArea));
                    themeSettingsDisplayArea = (FormDisplayArea)deserializer.Deserialize(mapStateStream);
                    mapStateStream.Flush();
                    mapStateStream.Close();
                }
            }

            return themeSettingsDisplayArea;
        }

        /// <summary>
        /// Replaces the range settings with a fresh object whose CreateRangedTheme is false, so a
        /// range theme is not created. Any previously loaded settings are discarded.
        /// </summary>
        public void BlockRangeThemeCreation()
        {
            _RangeThemeSettings = new RangeThemeChangeSettings();
            _RangeThemeSettings.CreateRangedTheme = false;
        }

        /// <summary>
        /// The bin-style list is cleared before the field is nulled, so any other holder of the
        /// same list instance also sees it empty.
        /// </summary>
        public void ClearRangeThemeCreation()
        {
            _RangeThemeSettings = null;
            if (RangeThemeBinStyles != null)
            {
                RangeThemeBinStyles.Clear();
                RangeThemeBinStyles = null;
            }
            RangeThemeOthersBinStyle = null;
            RangeThemeInflectionInfo = null;
        }

        /// <summary>
        /// Loads range-theme settings for a saved map and returns whether any were stored. When
        /// found, CreateRangedTheme and ApplyTheme are set to true. When not found, a placeholder
        /// with CreateRangedTheme false is stored and ApplyTheme is left unchanged. In both cases
        /// the defaults are then mirrored.
        /// </summary>
        public bool RestoreRangeThemeSettings(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool retVal = false;

            _RangeThemeSettings = null;
            string mapState = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.RangeThemeSettings, "");
            if (!string.IsNullOrEmpty(mapState))
            {
                mapState = mapState.Replace("&#x1", "");
                using (MemoryStream mapStateStream = new MemoryStream(MapState.StringToUTF8ByteArray(mapState)))
                {
                    XmlSerializer deserializer = new XmlSerializer(typeof(RangeThemeChangeSettings));
                    _RangeThemeSettings = (RangeThemeChangeSettings)deserializer.Deserialize(mapStateStream);
                    mapStateStream.Flush();
                    mapStateStream.Close();
                }
            }

            if (_RangeThemeSettings != null)
            {
                _RangeThemeSettings.CreateRangedTheme = true;
                ApplyTheme = true;

                retVal = true;
            }
            else
            {
                _RangeThemeSettings = new RangeThemeChangeSettings();
                _RangeThemeSettings.CreateRangedTheme = false;

                retVal = false;
            }

            RestoreDefaultRangeThemeSettings();

            return retVal;
        }

        /// <summary>
        /// Translates a legacy ranged theme. A null theme returns false and leaves
        /// _RangeThemeSettings as it was, though the defaults are still mirrored. A non-null theme
        /// always returns true and sets ApplyTheme, even when it has no ranged settings.
        /// </summary>
        public bool RestoreRangeThemeSettings(LegacyTheme theme)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            bool retVal = false;

            if (theme != null)
            {
                if (theme.ThemeSettings != null && theme.ThemeSettings.RangedSettings != null)
                {
                    LegacyThemeSettingRanged rangeTheme = theme.ThemeSettings.RangedSettings;
                    // An Unknown distribution method clears both the manager's settings and the
                    // theme's own RangedSettings, so neither holds a ranged theme.
                    if (rangeTheme.RangeDistMethod == LegacyRangeDistMethod.Unknown)
                    {
                        _RangeThemeSettings = null;
                        theme.ThemeSettings.RangedSettings = null;
                    }
                    else
                    {
                        _RangeThemeSettings = new RangeThemeChangeSettings();
                        _RangeThemeSettings.DistributionMethod = rangeTheme.GetDistributionMethod().ToString();
                        // Custom bounds are left blank. Rounding is on exactly when RoundBy is
                        // non-zero. For example, RoundBy 0.5 gives Rounding true and RoundBy 0.5m,
                        // while RoundBy 0.0 gives Rounding false.
                        _RangeThemeSettings.CustomMinValue = "";
                        _RangeThemeSettings.CustomMaxValue = "";
                        _RangeThemeSettings.NumRanges = rangeTheme.TotalRanges;
                        _RangeThemeSettings.AllowEmptyRanges = rangeTheme.AllowEmptyRange;
                        _RangeThemeSettings.Rounding = (rangeTheme.RoundBy != 0.0);
                        _RangeThemeSettings.RoundBy = (decimal)rangeTheme.RoundBy;
                        _RangeThemeSettings.SpreadBy = rangeTheme.GetSpreadByPart().ToString();
                        _RangeThemeSettings.CreateRangedTheme = true;
                    }
                }
                else
                {
                    _RangeThemeSettings = null;
                }

                ApplyTheme = true;
                retVal = true;
            }

            RestoreDefaultRangeThemeSettings();

            return retVal;
        }

        /// <summary>
        /// Copies the current range settings into DefaultRangeThemeChangeSettings. When there are
        /// no settings, or CreateRangedTheme is false, the defaults are set to null. Otherwise
        /// values are copied only into an existing defaults object; this method never creates one.
        /// </summary>
        public void RestoreDefaultRangeThemeSettings()
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            if (_RangeThemeSettings == null || !_RangeThemeSettings.CreateRangedTheme)
            {
                DefaultRangeThemeChangeSettings = null;
            }
            else
            {
                if (DefaultRangeThemeChangeSettings != null)
                {
                    // The stored distribution text is parsed and passed through
                    // DistributionMethodSelection, and the decimal RoundBy is round-tripped
                    // through its string form.
                    DefaultRangeThemeChangeSettings.DistributionMethod = DistributionMethodSelection(ParseDistributionMethod(_RangeThemeSettings.DistributionMethod));
                    DefaultRangeThemeChangeSettings.CustomMinValue = _RangeThemeSettings.CustomMinValue;
                    DefaultRangeThemeChangeSettings.CustomMaxValue = _RangeThemeSettings.CustomMaxValue;
                    DefaultRangeThemeChangeSettings.NumRanges = _RangeThemeSettings.NumRanges;
                    DefaultRangeThemeChangeSettings.AllowEmptyRanges = _RangeThemeSettings.AllowEmptyRanges;
                    DefaultRangeThemeChangeSettings.Rounding = _RangeThemeSettings.Rounding;
                    DefaultRangeThemeChangeSettings.RoundBy = decimal.Parse(_RangeThemeSettings.RoundBy.ToString());
                    DefaultRangeThemeChangeSettings.SpreadBy = _RangeThemeSettings.SpreadBy;
                }
            }
        }

        /// <summary>
        /// Returns false when nothing is stored. Otherwise the text goes through bool.Parse, which
        /// accepts "True" or "False" in any case and throws on any other text.
        /// </summary>
        public bool IsRestoredRangeThemeCustomDisplay(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            string mapState = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, MapsThemeKeys.RangeThemeIsCustomDisplay, "");
            return (!string.IsNullOrEmpty(mapState) && bool.Parse(mapState));
        }

        /// <summary>
        /// Loads the range legend frame under its own key. UseAsTemplate is set only when a frame
        /// was found; otherwise RangeThemeFrame stays null.
        /// </summary>
        public void RestoreRangeLegendsFrameThemeSettings(int savedMapID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            RangeThemeFrame = GetLegendsFrameThemeSettings(savedMapID, MapsThemeKeys.RangeThemeFrame);
            if (RangeThemeFrame != null)
            {
                RangeThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }

        /// <summary>
        /// The same pattern as the range frame, but for the pie legend frame and its key. A missing
        /// frame leaves PieThemeFrame null.
        /// </summary>
        public void RestorePieLegendsFrameThemeSettings(int savedMapID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            PieThemeFrame = GetLegendsFrameThemeSettings(savedMapID, MapsThemeKeys.PieThemeFrame);
            if (PieThemeFrame != null)
            {
                PieThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }

        /// <summary>
        /// Restores the dot-density legend frame into DotDensityFrameThemeSettings. The template
        /// flag is applied only to a frame that was found.
        /// </summary>
        public void RestoreDotDensityLegendsFrameThemeSettings(int savedMapID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            DotDensityFrameThemeSettings = GetLegendsFrameThemeSettings(savedMapID, MapsThemeKeys.DotDensityFrame);
            if (DotDensityFrameThemeSettings != null)
            {
                DotDensityFrameThemeSettings.UseAsTemplate = useAsTemplate;
            }
        }

        /// <summary>
        /// Restores the thematic overlay legend frame. When none is stored, OverlayThemeFrame
        /// becomes null and the template flag is not applied.
        /// </summary>
        public void RestoreOverlayLegendsFrameThemeSettings(int savedMapID, bool useAsTemplate)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            OverlayThemeFrame = GetLegendsFrameThemeSettings(savedMapID, MapsThemeKeys.ThematicOverlayFrame);
            if (OverlayThemeFrame != null)
            {
                OverlayThemeFrame.UseAsTemplate = useAsTemplate;
            }
        }
    }
}
