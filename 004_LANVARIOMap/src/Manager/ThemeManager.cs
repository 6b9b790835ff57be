using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using MapInfo.Data;
using MapInfo.Geometry;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using System.Xml.Serialization;
using System.Configuration;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.View;

namespace LANVARIO.Map.Manager {
    /// <summary>
    /// ThemeManager class singleton instance
    /// </summary>
    public partial class ThemeManager : IDisposable {

        //Dispose
        private bool disposed = false;

        /// <summary>
        /// IsRefeshMap
        /// </summary>
        public bool IsRefeshMap;

        #region Ranged Theme
        //Dialog For Apply Ranged Theme
        /// <summary>
        /// ModifyRangedTheme ModifyRangedThemeDlg
        /// </summary>
        public ModifyRangedTheme modifyRangedThemeDlg;

        //Ranged Theme
        private RangedTheme themaeRange;

        /// <summary>
        /// Range Theme Upper part Settings Class
        /// </summary>
        public LegendsFrameThemeSettings RangeThemeFrame {
            // GetModifyRangedThemeDlg replaces this value with the dialog's frame settings each
            // time it runs.
            get { return _RangeFrameThemeSettings; }
            set { _RangeFrameThemeSettings = value; }
        }

        //Upper part Setting for Range Them
        private LegendsFrameThemeSettings _RangeFrameThemeSettings;

        //Range Theme Settings Class
        private RangeThemeChangeSettings _RangeThemeSettings;

        //Range Theme Lower Settings For Legend rows
        private List<LegacyThemeLegendItem> _RangeThemeLegendItems;
        private List<LegacyCustomRange> _RangeThemeCustomItems;

        /// <summary>
        /// Other Color Default
        /// </summary>
        private Color RangeThemeOtherForegroundColor;

        /// <summary>
        /// Overlay Other Color Default
        /// </summary>
        private Color OverlayotherthemeForegroundColor;

        /// <summary>
        /// Default Theme
        /// </summary>
        private Color[] _DefaultTheme;

        /// <summary>
        /// Default Theme that contains different shades of green color
        /// </summary>
        private Color[] _GreenTheme;

        /// <summary>
        /// This is used to set default '_pmm_default_timescale_symbology'
        /// </summary>
        public DefaultTimeScaleMappingSymbolStyleSettings DefaultTimeScaleMappingSymbolStyleSettings;

        /// <summary>
        /// This is used to set default '_pmm_default_branchlocation_symbology'
        /// </summary>
        public DefaultBranchLocationMapSetting DefaultBranchLocationMapSettings;

        /// <summary>
        /// This is used to set default '_pmm_default_theme_settings'
        /// </summary>
        public RangeThemeChangeSettings DefaultRangeThemeChangeSettings;

        /// <summary>
        /// This is used to set default '_pmm_default_overlay_settings'
        /// </summary>
        public OverlayThemeChangeSettings DefaultOverlayThemeChangeSettings;

        /// <summary>
        /// This is used to set default '_pmm_default_pie_settings'
        /// </summary>
        public PieThemeChartChangeSettings DefaultPieChartChangeSettings;

        /// <summary>
        /// This is used to set default '_pmm_default_dotdensity_settings'
        /// </summary>
        public DotDensityChangeSettingsDialog DefaultDotDensityChangeSetting;

        /// <summary>
        /// This is used to apply Custom coordinate and layer visibility on the maps.
        /// </summary>
        public CustomCoordinateApplyPrefrence custCoordApplyPrefrence;

        /// <summary>
        /// bool flag to determine whether the "Display in thematic mode" should be applied again on the leftover Dotdensity Layer.
        /// Whether DotDensityChangeSettingsDialog class is visible or hide.
        /// </summary>
        public bool IsDotDensityDialogCancel;

        #endregion

        #region Pie Chart Theme

        //Bool for Active Theme in Map Control
        private bool _ApplyPieTheme;

        //Dialog For Apply Pie Theme
        /// <summary>
        /// PieThemeLegend
        /// </summary>
        public ModifyPieTheme modifyPieThemeDlg;

        //Pie theme
        private PieTheme themePie;

        //On opening any version 4 map, it sets the size of pies based on this value.
        private double pieSize;

        /// <summary>
        /// PieThemeFrame
        /// </summary>
        public LegendsFrameThemeSettings PieThemeFrame {
            get { return _PieFrameThemeSettings; }
            set { _PieFrameThemeSettings = value; }
        }

        //Pie theme Settings Class
        private LegendsFrameThemeSettings _PieFrameThemeSettings;

        /// <summary>
        /// Default Pie theme Settings
        /// </summary>
        public LegendsFrameThemeSettings _DefaultPieFrameThemeSettings;

        //Pie theme Settings break Classes 1-6
        private PieChartSettings _PieChartSettings;

        //Pie theme Lower Settings For Legend rows
        private List<LegacyThemeLegendItem> _PieLegendItems;

        public LegendsFrameThemeSettings _PieFrameThemeCurrentSettings { get; set; }
        #endregion

        #region Dot Density Theme

        //Bool for Active Theme in Map Control
        private bool _ApplyDotDensity;

        /// <summary>
        /// DotDensitySelectedLayer
        /// </summary>
        public DemogVars DotDensitySelectedLayer;

        /// <summary>
        /// DotDensitySmallApplySelectedLayer
        /// </summary>
        public DemogVars DotDensitySmallApplySelectedLayer;

        //DotDensity theme
        private DotDensityTheme dotDensityTheme;

        /// <summary>
        /// DotDensityThemeLegend
        /// </summary>
        public ModifyDotDensityThemeDlg DotDensityThemeLegend {
            get { return modifyDotDensityThemeDlg; }
        }

        //Dialog DotDensityThemeApply
        private ModifyDotDensityThemeDlg modifyDotDensityThemeDlg;

        //Dot density theme Settings Class
        private DotDensitySettings _DotDensitySettings;

        /// <summary>
        /// DotDensityFrameThemeSettings
        /// </summary>
        public LegendsFrameThemeSettings DotDensityFrameThemeSettings {
            get { return _DotDensityFrameThemeSettings; }
            set { _DotDensityFrameThemeSettings = value; }
        }

        //Dot density theme Lower Settings For Legend rows
        private LegendsFrameThemeSettings _DotDensityFrameThemeSettings;
        private List<LegacyThemeLegendItem> _DotDensityLegendItems;

        /// <summary>
        /// Default Dot density theme Settings
        /// </summary>
        public LegendsFrameThemeSettings _DefaultDotDensityFrameThemeSettings;

        #endregion

        #region Thematic Overlay
        //Bool for Active Theme in Map Control
        private bool _ApplyThematicOverlay;

        /// <summary>
        /// ThematicOverlaySelectedLayer
        /// </summary>
        public DemogVars ThematicOverlaySelectedLayer;

        /// <summary>
        /// ModifyOverlayTheme modifyThematicOverLayThemeDlg;
        /// </summary>
        public ModifyOverlayTheme modifyThematicOverLayThemeDlg;

        //Ranged Theme
        private RangedTheme themeOverlayRange;

        /// <summary>
        /// OverlayThemeFrame
        /// </summary>
        public LegendsFrameThemeSettings OverlayThemeFrame {
            get { return _OverlayFrameThemeSettings; }
            set { _OverlayFrameThemeSettings = value; }
        }

        //Upper part Setting for Range Them
        private LegendsFrameThemeSettings _OverlayFrameThemeSettings;

        //Range Theme Settings Class
        private RangeThemeChangeSettings _ThematicOverlaySettings;

        //Range Theme Lower Settings For Legend rows
        private List<LegacyThemeLegendItem> _ThematicOverlayLegendItems;
        private List<LegacyCustomRange> _ThematicOverlayCustomItems;

        //Default Theme
        private Color[] _DefaultOverlay;

        /// <summary>
        /// Default Interior
        /// </summary>
        private SimpleInterior[] _defaultInterior;

        /// <summary>
        ///  Default Interior that contains different shades of green color
        /// </summary>
        private SimpleInterior[] _GreenInterior;

        //Default ColorBreaks
        private int[][] colorBreaks = new int[16][];
        #endregion

        #region LAYERCONTROLPREFRENCES
        //This is used to electively apply 'Layer Control Prefrences' on the open map or 
        //not on the opne map. That means it will only be applied at the startup of application.
        //If this bool is true then that means 'Layer Control Prefrences' options (for entire application) is turned on.
        public bool LayerControlPrefrencesOn;

        #endregion

        /// <summary>
        /// apply prefrence
        /// </summary>
        public ApplyPrefrence ApplyPrefrence = ApplyPrefrence.MapSettings;

        /// <summary>
        /// Coordinate File Status
        /// </summary>
        public CoordinateFileStatus coordinateFileStatus = CoordinateFileStatus.LatLonNotFound;

        /// <summary>
        /// DotDensity Prefrence
        /// </summary>
        public DotDensityPrefrence IsDotDensityDialogApply = DotDensityPrefrence.DotDensityDialog;

        /// <summary>
        /// Theme Shading Apply Prefrence
        /// </summary>
        public ThemeShadingApplyPrefrence IsModifyThemeApply = ThemeShadingApplyPrefrence.ModifyThemeDialog;

        /// <summary>
        /// Theme Overlay Apply Prefrence
        /// </summary>
        public ThemeOverlayApplyPrefrence IsModifyOverlayApply = ThemeOverlayApplyPrefrence.ModifyOverlayDialog;

        /// <summary>
        /// Pie Apply Prefrence
        /// </summary>
        public PieApplyPrefrence IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;

        /// <summary>
        /// Grid Atlas Apply Prefrence
        /// </summary>
        public GridAtlasApplyPrefrence IsModifyGridApply = GridAtlasApplyPrefrence.Default;

        /// <summary>
        /// Pie Columns Information
        /// </summary>
        public Dictionary<string, DemogVars> PieColumnsInformation = new Dictionary<string, DemogVars>();

        /// <summary>
        /// Last Pie Columns Information
        /// </summary>
        public Dictionary<string, DemogVars> LastPieColumnsInformation = new Dictionary<string, DemogVars>();

        /// <summary>
        /// decimal(500, 0, 0, false, 1) is 500 with a scale of 1, which gives 50.0.
        /// </summary>
        private decimal baseDefaultValue = new decimal(500, 0, 0, false, 1); //Base BMW Custom Default Range list with zero index

        /// <summary>
        /// This dictionary is used to keep track of layers and its indices on the map control.
        /// </summary>
        public Dictionary<String, int> layerIndexOnMap = new Dictionary<String, int>();

        //information of BranchMappingWizard to be browsed from old configuration files.
        /// <summary>
        /// string selectedInstitutes
        /// </summary>
        public string selectedInstitutes = string.Empty;
        public string selectedHoldingCompanies = string.Empty;
        public bool showEntireDataTable = true;
        public string colorByValue = string.Empty;
        public string colorByBranchTextforLegend = string.Empty;
        public string labelByValue = string.Empty;
        public short defaultBranchPointCode = ConstantHelper.DEFAULTBRANCHPOINTCODE;
        public double defaultBranchPointSize = ConstantHelper.DEFAULTBRANCHPOINTSIZE;
        public string databaseName = string.Empty;
        public string tableName = string.Empty;
        public string searchWhere = string.Empty;
        public string bankTypeSelected = string.Empty;
        public string branchDepositAmtOperator = string.Empty;
        public string LeftAmount = string.Empty;
        public string RightAmount = string.Empty;
        public int getSelectedBranchLocation = -1;
        public string instituteType = string.Empty;
        public string InstitutionsIds = string.Empty;
        public string HoldingssIds = string.Empty;
        public string parentPath = string.Empty;
        public bool showGraduatedSymbol = true;
        public bool isSpecificInstAllChecked = true;
        public string unselectedIds = string.Empty;

        /// <summary>
        /// This is used to set custom coordinate prefrences.
        /// </summary>
        public CustomCoordinate custCoord;

        /// <summary>
        /// bool isCustomCoordinateCheck
        /// </summary>
        public OptionCustomCoordinate _customCoordinate;

        /// <summary>
        /// CustomCordSymbolSetting
        /// </summary>
        public CustomCordSymbolSetting custcordSettings;

        /// <summary>
        /// Branch InstituteIds
        /// </summary>
        public string branchInstituteIds = string.Empty;

        /// <summary>
        /// isMultiplePrint
        /// </summary>
        public bool isMultiplePrint = true;

        /// <summary>
        /// SendToBackCTL
        /// </summary>
        public Dictionary<string, bool> SendToBackCTL = new Dictionary<string, bool>();

        //Printing
        private bool Grd, half;
        PaperSize dia;
        //To keep checking whether range theme is getting shade on the map
        /// <summary>
        /// bool rangeThemeShadingOnMap
        /// </summary>
        public bool rangeThemeShadingOnMap;
        /// <summary>
        /// DemogVars rangeThemeDemogvarFromPie
        /// </summary>
        public DemogVars rangeThemeDemogvarFromPie;

        /// <summary>
        /// Holds the selected tool type on map control.
        /// </summary>
        public MapToolType mapToolType;

        /// <summary>
        /// Default Branch Point Style
        /// </summary>
        public BasePointStyle defaultBranchPointStyle;
        /// <summary>
        /// default Branch Point Style To Apply
        /// </summary>
        public BasePointStyle defaultBranchPointStyleToApply;
        /// <summary>
        /// selectedBranchInstitutionTable
        /// </summary>
        public DataTable selectedBranchInstitutionTable;
        /// <summary>
        /// branchMappingDataTable
        /// </summary>
        public DataTable branchMappingDataTable;

        // PMM - SCRIPT GENERATED PRINTING - START

        /// <summary>
        /// _pmmAABatchPrintOverlayBinStyle
        /// </summary>
        public List<CompositeStyle> _pmmAABatchPrintOverlayBinStyle;

        /// <summary>
        /// _pmmAABatchPrintBinStyle
        /// </summary>
        public List<CompositeStyle> _pmmAABatchPrintBinStyle;

        // PMM - SCRIPT GENERATED PRINTING - END

        /// <summary>
        /// maxNoOfIndividualCountInBMW
        /// </summary>
        public short maxNoOfIndividualCountInBMW;
        /// <summary>
        /// boolDisplayRest
        /// </summary>
        public bool boolDisplayRest = false;
        /// <summary>
        /// BMW DefaultColorList
        /// </summary>
        public List<Color> BMWDefaultColorList;
        /// <summary>
        /// BMWColorList
        /// </summary>
        public List<Color> BMWColorList;
        /// <summary>
        /// BMWDisplayRestBranchStyle
        /// </summary>
        public BasePointStyle BMWDisplayRestBranchStyle;
        /// <summary>
        /// branchMappingSymbolStyle
        /// </summary>
        public BasePointStyle branchMappingSymbolStyle;
        private IndividualValueTheme _peerBranchMappingTheme;

        private RangedTheme _pointRangeTheme;

        /// <summary>
        ///colorForBankIndividualTheme
        /// </summary>
        public Dictionary<string, Color> colorForBankIndividualTheme;
        /// <summary>
        /// branchBankType
        /// </summary>
        public List<BranchColumnByValue> branchBankType;

        /// <summary>
        /// These strings are the names of the distribution methods as they appear in saved settings
        /// and the dialog. Comparisons depend on the exact text.
        /// </summary>
        private const string cControlThemeType_Value_Custom = "Custom";
        private const string cControlThemeType_Value_EqualCount = "Equal Count";
        private const string cControlThemeType_Value_EqualRanges = "Equal Ranges"; // Equal Interval
        private const string cControlThemeType_Value_NaturalBreak = "Natural Break";
        private const string cControlThemeType_Value_Quantile = "Quantile";
        private const string cControlThemeType_Value_StandardDeviation = "Standard Deviation";

        /// <summary>
        /// branchPeerMappingFilters
        /// </summary>
        public BranchMappingDataOnLegend branchPeerMappingFilters;

        /// <summary>
        /// LegacyStyleSettings
        /// </summary>
        LegacySavedMapManager LegacyStyleSettings;

        /// <summary>
        /// ApplyMapConfigSetting
        /// </summary>
        public MapConfigSettingForm MapConfigSetting { get; set; }

        /// <summary>
        /// isBatch
        /// </summary>
        public bool IsBatch { get; set; }
        /// <summary>
        /// isNewAssessmentmap
        /// </summary>
        public int IsNewAssessmentmap { get; set; }

        /// <summary>
        /// Legend PieTheme Image
        /// </summary>
        public System.Drawing.Bitmap LANVARIOLegendPieThemeImage { get; set; }

        /// <summary>
        /// isIncludeTractOutSideChanged
        /// </summary>
        public bool isIncludeTractOutSideChanged;

        public bool isGridPrintTitleRemoved;

        public int isCurrentFileMapData;
        /// <summary>
        /// RestoreSaveMapID
        /// </summary>
        public int RestoreSaveMapID;
        /// <summary>
        /// RestoreSaveMap
        /// </summary>
        public bool RestoreSaveMap;

        /// <summary>
        /// DefaultActiveMapToolName
        /// </summary>
        public String DefaultActiveMapToolName { get; set; }

        /// <summary>
        /// DefaultSavedActiveTool
        /// </summary>
        public string DefaultSavedActiveTool { get; set; }

        //Managed resources variable
        private static volatile ThemeManager instance;

        /// <summary>
        /// _IsRemoveLegend
        /// </summary>
        public bool _IsRemoveLegend { get; set; }
        /// <summary>
        /// String LastLayerAlias
        /// </summary>
        public string LastLayerAlias { get; set; }

        /// <summary>
        /// The constructor is private, so Instance is the only way in. The theme names start as
        /// placeholders until a layer is chosen.
        /// </summary>
        private ThemeManager() {
            LastThemeName = "No layer selected";
            ApplyThemeName = "No layer selected";
            ApplyTheme = true;

            LastPieThemeName = "NA";
            ApplyPieThemeName = "NA";
            // This goes through the property setter. Because the value is true, any existing pie
            // theme is kept.
            ApplyPieTheme = true;

            LegacyStyleSettings = new LegacySavedMapManager();
        }

        /// <summary>
        /// MapControl
        /// </summary>
        public MapControl MapControl { get; set; }

        #region Range Theme


        /// <summary>
        /// Apply Theme
        /// </summary>
        public bool ApplyTheme { get; set; }

        /// <summary>
        /// LastApplyTheme
        /// </summary>
        public bool LastApplyTheme { get; set; }

        /// <summary>
        /// ApplyThemeLayer
        /// </summary>
        public FeatureLayer ApplyThemeLayer { get; set; }

        /// <summary>
        /// LastThemeName
        /// </summary>
        public string LastThemeName { get; set; }

        /// <summary>
        /// ApplyThemeName
        /// </summary>
        public string ApplyThemeName { get; set; }

        /// <summary>
        /// Range Theme Bins Styles
        /// </summary>
        public List<AreaStyle> RangeThemeBinStyles { get; set; }

        /// <summary>
        /// Range Theme Others bin Style
        /// </summary>
        public AreaStyle RangeThemeOthersBinStyle { get; set; }

        /// <summary>
        /// Inflection Settings
        /// </summary>
        public InflectionSerializable RangeThemeInflectionInfo { get; set; }

        /// <summary>
        /// To be set to false once any other kind of thematic layer is applied on the map.
        /// </summary>
        public bool IsRangeThemeOnMap { get; set; }

        /// <summary>
        /// To be set to false once any other kind of thematic layer is applied on the map.
        /// </summary>
        public bool IsOverlayThemeOnMap { get; set; }

        /// <summary>
        /// To be set to false once any other kind of thematic layer is applied on the map.
        /// </summary>
        public bool IsDotDensityThemeOnMap { get; set; }

        /// <summary>
        /// To be set to false once any other kind of thematic layer is applied on the map.
        /// </summary>
        public bool IsPieChartThemeOnMap { get; set; }


        #endregion

        #region Pie Chart Theme

        /// <summary>
        /// ApplyPieTheme
        /// </summary>
        public bool ApplyPieTheme {
            get { return _ApplyPieTheme; }
            set {
                _ApplyPieTheme = value;
                // Setting this to false drops the pie theme, so the next open builds a new one.
                if (!_ApplyPieTheme) // it will be false When you close Pie Dialog.
                    themePie = null;
            }
        }

        /// <summary>
        /// ApplyPieThemeTable
        /// </summary>
        public Table ApplyPieThemeTable {
            get;
            set;
        }

        /// <summary>
        /// ApplyPieThemelayer
        /// </summary>
        public ObjectThemeLayer ApplyPieThemelayer {
            get;
            set;
        }

        /// <summary>
        /// LastPieThemeName
        /// </summary>
        public string LastPieThemeName {
            get;
            set;
        }

        /// <summary>
        /// ApplyPieThemeName
        /// </summary>
        public string ApplyPieThemeName {
            get;
            set;
        }

        /// <summary>
        /// IsLastPieThemeDlgOpen
        /// </summary>
        public bool IsLastPieThemeDlgOpen {
            get;
            set;
        }

        /// <summary>
        /// Pie Theme First Time
        /// </summary>
        public bool IsFirstPieTheme {
            get;
            set;
        }

        /// <summary>
        /// Pie Theme Fill Style
        /// </summary>
        public List<BaseInterior> ThemePieFillStyle {
            get;
            set;
        }

        /// <summary>
        /// Pie Theme Expression
        /// </summary>
        public List<string> ThemePieExpression {
            get;
            set;
        }
        #endregion

        #region Dot Density Theme

        /// <summary>
        /// ApplyDotDensity
        /// </summary>
        public bool ApplyDotDensity {
            get { return _ApplyDotDensity; }
            set { _ApplyDotDensity = value; }
        }

        /// <summary>
        /// ApplyDotDensityName
        /// </summary>
        public string ApplyDotDensityName {
            get;
            set;
        }

        /// <summary>
        /// LastDotDensityName
        /// </summary>
        public string LastDotDensityName {
            get;
            set;
        }

        /// <summary>
        /// IsLastDotDensityThemeDlgOpen
        /// </summary>
        public bool IsLastDotDensityThemeDlgOpen {
            get;
            set;
        }

        /// <summary>
        /// ApplyDotDensityThemeLayer
        /// </summary>
        public FeatureLayer ApplyDotDensityThemeLayer {
            get;
            set;
        }

        #endregion

        #region Thematic Overlay

        /// <summary>
        /// ApplyThematicOverlay
        /// </summary>
        public bool ApplyThematicOverlay {
            get { return _ApplyThematicOverlay; }
            set { _ApplyThematicOverlay = value; }
        }

        /// <summary>
        /// ApplyThematicOverlayName
        /// </summary>
        public string ApplyThematicOverlayName {
            get;
            set;
        }

        /// <summary>
        /// LastThematicOverlayName
        /// </summary>
        public string LastThematicOverlayName {
            get;
            set;
        }

        /// <summary>
        /// IsThematicOverlayThemeDlgOpen
        /// </summary>
        public bool IsThematicOverlayThemeDlgOpen {
            get;
            set;
        }

        /// <summary>
        /// ApplyThematicOverlayThemeLayer
        /// </summary>
        public FeatureLayer ApplyThematicOverlayThemeLayer {
            get;
            set;
        }

        /// <summary>
        /// GetThemeOverlayTheme
        /// </summary>
        public RangedTheme GetThemeOverlayTheme {
            get;
            set;
        }

        /// <summary>
        /// Thematic Overlay Bins Styles
        /// </summary>
        public List<AreaStyle> ThematicOverlayBinStyles {
            get;
            set;
        }

        /// <summary>
        /// Thematic Overlay Others bin Style
        /// </summary>
        public AreaStyle ThematicOverlayOthersBinStyle {
            get;
            set;
        }

        /// <summary>
        /// Inflection Settings
        /// </summary>
        public InflectionSerializable ThematicOverlayInflectionInfo {
            get;
            set;
        }

        /// <summary>
        /// Is Last Map Restore
        /// </summary>
        public bool IsLastMapRestore {
            get;
            set;
        }

        #endregion

        #region Theme Manager

        /// <summary>
        /// Gets theme manager instance 
        /// </summary>
        public static ThemeManager Instance {
            // Double-checked locking. The volatile field makes sure other threads see a fully
            // built instance. Only the first caller to get the lock creates it.
            get { //property defined singleton model.
                if (instance == null) { //if there is no instance available create new one 
                    lock (syncRoot) {
                        if (instance == null) {
                            instance = new ThemeManager();
                        }
                    }
                }
                return instance;
            }
        }

        #endregion
        #region Other Functions:
        public void GetModifyRangedThemeDlg() {
            // For a new assessment map in batch mode, the dialog's current range count and
            // rounding are copied into the defaults. A later rebuild then produces the same
            // histogram and colours.
            if (IsBatch && IsNewAssessmentmap == 1) {
                //After integated with geoLab project to produce same histogram and colors as PMM produce before conversion, below changes made.
                if (DefaultRangeThemeChangeSettings == null) {
                    DefaultRangeThemeChangeSettings = new RangeThemeChangeSettings();
                }
                if ((modifyRangedThemeDlg != null) && (modifyRangedThemeDlg.rangedTheme != null)) {
                    DefaultRangeThemeChangeSettings.AllowEmptyRanges = modifyRangedThemeDlg.rangedTheme.AllowEmptyRanges;
                    // This line overwrites the value from the line above, so the stored
                    // AllowEmptyRanges always comes from the checkbox.
                    DefaultRangeThemeChangeSettings.AllowEmptyRanges = modifyRangedThemeDlg.chkAllowEmptyRange.Checked;
                    DefaultRangeThemeChangeSettings.NumRanges = modifyRangedThemeDlg.numericUpDownRangeCount.Value;
                    DefaultRangeThemeChangeSettings.RoundBy = (decimal)modifyRangedThemeDlg.RoundBy;
                }
                // Saved range settings are restored only for special variables during a saved-map
                // restore.
                if (DefaultRangeManager.IsSpecialVariable() && RestoreSaveMap) {
                    RestoreRangeThemeSettings(RestoreSaveMapID);
                }
            }
            else if (IsBatch && IsNewAssessmentmap == 0 && modifyRangedThemeDlg != null && modifyRangedThemeDlg.rangedTheme.Table != null && modifyRangedThemeDlg.rangedTheme.Table.IsOpen) {
                //Update the Theme with Custom Ranges

                DefaultRangeThemeChangeSettings.AllowEmptyRanges = modifyRangedThemeDlg.rangedTheme.AllowEmptyRanges;
                DefaultRangeThemeChangeSettings.AllowEmptyRanges = modifyRangedThemeDlg.chkAllowEmptyRange.Checked;
                // This path forces 4 ranges. The theme is then recomputed in order: values, then
                // bins, then styles, because each step uses the result of the one before.
                DefaultRangeThemeChangeSettings.NumRanges = 4;
                
                modifyRangedThemeDlg.rangedTheme.Recompute();
                modifyRangedThemeDlg.rangedTheme.RecomputeBins();
                modifyRangedThemeDlg.rangedTheme.RecomputeStyles();
                // Nulling themaeRange makes the rebuild block below run.
                themaeRange = null;
            }
            //Reset the value to 0.
            IsNewAssessmentmap = 0;

            // This rebuilds the theme when none exists, when the dialog's theme has no table, or
            // when a saved map is being restored. Setting themaeRange to null above forces this
            // path.
            if (themaeRange == null || modifyRangedThemeDlg.rangedTheme.Table == null || (IsLastMapRestore)) { //This block runs for the first time only for a new layer in the map.
                // The palettes used below (_DefaultTheme, _GreenTheme,
                // RangeThemeOtherForegroundColor) are filled here, before any bin is coloured.
                InitThemeColors();
                if (ApplyThemeLayer == null)
                    return;
                // Clearing the modifiers first stops a second ranged theme from stacking on the
                // layer when it is rebuilt.
                ApplyThemeLayer.Modifiers.Clear();
                // When the saved settings say no ranged theme should be created, the layer
                // reference is dropped and no dialog is built. The cleanup at the end of the
                // method is then skipped, so _RangeThemeSettings stays set.
                if (_RangeThemeSettings != null && !_RangeThemeSettings.CreateRangedTheme) {
                    ApplyThemeLayer = null;
                    return;
                }
                // The precedence is: these literals, then DefaultRangeManager, then saved
                // settings. Each step can overwrite the one before, so the order must stay as it
                // is.
                bool allowEmptyRanges = true; // EQUAL RANGES.
                int numberOfRanges = 4;
                DistributionMethod distributeRange = DistributionMethod.EqualRangeSize;
                SpreadByPart spredBy = default(SpreadByPart); // Assign default SpreadBy for all Layers
                DefaultRangeManager.SetDefaultRange(false, ref numberOfRanges, ref distributeRange); // This method is being called here because whenever a new layer of Band is being opened and is tried chances are for Layer Control Prefrences to be used there. If its used then Default Range selection would be inturrupted badly.
                if (_RangeThemeSettings != null) {
                    allowEmptyRanges = _RangeThemeSettings.AllowEmptyRanges;
                    numberOfRanges = (int)_RangeThemeSettings.NumRanges;
                    // Enum.Parse throws if the saved string is not a member name of the enum.
                    // Saved settings must therefore hold exact names.
                    distributeRange = (DistributionMethod)Enum.Parse(typeof(DistributionMethod), _RangeThemeSettings.DistributionMethod);
                    spredBy = (SpreadByPart)Enum.Parse(typeof(SpreadByPart), _RangeThemeSettings.SpreadBy);
                }
                //Create Ranged Theme
                themaeRange = new RangedTheme(ApplyThemeLayer, "MapData", "MapData", numberOfRanges, distributeRange);
                themaeRange.AllowEmptyRanges = allowEmptyRanges;
                // The default RoundBy is applied first. Saved settings then replace it, and when
                // saved Rounding is off, RoundBy becomes 0.
                if (Instance.DefaultRangeThemeChangeSettings != null)
                    themaeRange.RoundBy = Convert.ToDouble(Instance.DefaultRangeThemeChangeSettings.RoundBy);
                if (_RangeThemeSettings != null) {
                    if (_RangeThemeSettings.Rounding) {
                        themaeRange.RoundBy = (double)_RangeThemeSettings.RoundBy;
                    }
                    else
                        themaeRange.RoundBy = 0;
                    //Custom Ranges
                    if (distributeRange == DistributionMethod.CustomRanges && _RangeThemeCustomItems != null && themaeRange.Bins.Count == _RangeThemeCustomItems.Count) {
                        for (int i = 0; i < themaeRange.Bins.Count; i++) {
                            themaeRange.Bins[i].Min = _RangeThemeCustomItems[i].Min;
                            themaeRange.Bins[i].Max = _RangeThemeCustomItems[i].Max;
                        }
                    }
                }
                //Set the Range Theme to the layer
                ApplyThemeLayer.Modifiers.Append(themaeRange);

                //Range Theme Bin Styles
                if (_RangeThemeSettings != null && RangeThemeBinStyles != null && RangeThemeBinStyles.Count == themaeRange.Bins.Count) {
                    // Each style is cloned, so the theme does not share style objects with the
                    // saved list, which is cleared at the end of the method.
                    for (int i = 0; i < RangeThemeBinStyles.Count; ++i) {
                        themaeRange.Bins[i].Style.AreaStyle = (AreaStyle)RangeThemeBinStyles[i].Clone();
                    }
                    //Range Theme Others Bins Style
                    if (RangeThemeOthersBinStyle != null) {
                        themaeRange.AllOthersBin.Style.AreaStyle = (AreaStyle)RangeThemeOthersBinStyle.Clone();
                    }
                    else {
                        // With no saved others-bin style, features outside every range are drawn
                        // with a transparent interior.
                        themaeRange.AllOthersBin.Style.AreaStyle.Interior = new SimpleInterior(2, Color.Empty, Color.Transparent, true);
                    }
                    if (RangeThemeInflectionInfo != null && RangeThemeInflectionInfo.Inflected) {
                        themaeRange.Inflected = true;
                        themaeRange.InflectionIndex = RangeThemeInflectionInfo.InflectionIndex;
                        themaeRange.InflectionColor = RangeThemeInflectionInfo.InflectionColor;
                    }
                }
                else {
                    // Call the below script generated function to palce bins with repective colors before generating legend image, according to bins count.
                    if (Instance.MapControl.printExportFromPMMAssessment ||
                        Instance.isIncludeTractOutSideChanged)  {
                        // In batch printing, bins take the batch styles by index. A bin with no
                        // matching entry keeps the style the theme gave it.
                        if (_pmmAABatchPrintBinStyle.Count > 0) {
                            for (int i = 0; i < themaeRange.Bins.Count; i++) {
                                if (_pmmAABatchPrintBinStyle.Count > i) {
                                    themaeRange.Bins[i].Style.AreaStyle.Interior = _pmmAABatchPrintBinStyle[i].AreaStyle.Interior;
                                }
                            }
                        }
                        else {
                            //Set Bins Color Default
                            if (themaeRange.Bins.Count < 5) {
                                for (int i = 0; i < themaeRange.Bins.Count; i++) {
                                    themaeRange.Bins[i].Style.AreaStyle.Interior = new SimpleInterior(2, _DefaultTheme[i], Color.Transparent, true);
                                }
                            }
                            else if (themaeRange.Bins.Count <= colorBreaks.Length) {
                                for (int i = 0; i < themaeRange.Bins.Count; i++) {
                                    // Each row of colorBreaks holds indices into _GreenTheme, one
                                    // for each bin.
                                    themaeRange.Bins[i].Style.AreaStyle.Interior = new SimpleInterior(2, _GreenTheme[colorBreaks[(themaeRange.Bins.Count) - 1][i]]);
                                }
                            }
                        }
                    }
                    else {
                        //Set Bins Color Default
                        if (themaeRange.Bins.Count < 5) {
                            for (int i = 0; i < themaeRange.Bins.Count; i++) {
                                themaeRange.Bins[i].Style.AreaStyle.Interior = new SimpleInterior(2, _DefaultTheme[i], Color.Transparent, true);
                            }
                        }
                        else if (themaeRange.Bins.Count <= colorBreaks.Length) {                            
                            for (int i = 0; i < themaeRange.Bins.Count; i++) {                                
                                themaeRange.Bins[i].Style.AreaStyle.Interior = new SimpleInterior(2, _GreenTheme[colorBreaks[(themaeRange.Bins.Count) - 1][i]]);
                            }
                        }
                    }
                    // The others bin gets the default "other" colour only on this path. When saved
                    // bin styles are used, it follows the saved style instead.
                    themaeRange.AllOthersBin.Style.AreaStyle.Interior = new SimpleInterior(2, RangeThemeOtherForegroundColor, Color.Transparent, true);
                }
                //Range Theme Lower Settings For Legend rows
                if (_RangeThemeSettings != null && _RangeFrameThemeSettings != null && !_RangeFrameThemeSettings.UseAsTemplate) {
                    if (_RangeThemeLegendItems != null && themaeRange.Bins.Count == _RangeThemeLegendItems.Count) {
                        for (int i = 0; i < themaeRange.Bins.Count; i++) {
                            //Apply Legend Item Text
                            //Added this code to show legend rows in old style as they were in previous versions (PMM 3.6)
                            if (_RangeFrameThemeSettings.ShowRangeLabel)
                                themaeRange.Bins[i].LegendRow.Text = _RangeThemeLegendItems[i].ItemText;
                            themaeRange.Bins[i].LegendRow.Visible = _RangeThemeLegendItems[i].Visible;
                        }
                    }
                }
                // SpreadBy is set after the bin styles are placed. Without saved settings, it is
                // the enum default.
                themaeRange.SpreadBy = spredBy;

                //Set the thematic to Resource Manager
                modifyRangedThemeDlg = new ModifyRangedTheme(MapControl, themaeRange);
                if (_RangeThemeSettings != null && _RangeFrameThemeSettings != null) {
                    modifyRangedThemeDlg.RestoreLegendsFrameThemeSettings(_RangeFrameThemeSettings, _RangeFrameThemeSettings.UseAsTemplate);
                    modifyRangedThemeDlg.RestoreDefaultTheme();
                    if (!_RangeThemeSettings.Rounding)
                        modifyRangedThemeDlg.RestoreRoundBy(_RangeThemeSettings.RoundBy);
                }
                // On a hidden layer the theme is attached but not applied. The name
                // "NotApplyOnMap" routes the next call to the branch below.
                if (ApplyThemeLayer.IsVisible) {
                    ApplyModifyRangedTheme();
                    LastThemeName = ApplyThemeName;
                }
                else
                    LastThemeName = "NotApplyOnMap";
            }
            else if (LastThemeName.Equals("NotApplyOnMap")) {
                //This code block is added to apply thematic settings for 'undoing' a custom range
                ApplyThemeLayer.Modifiers.Clear();
                LastThemeName = "default";
                ApplyModifyRangedTheme();
                ApplyThemeLayer.Modifiers.Append(themaeRange);
            }
            //Update modifyRangedThemeDlg; used for batch print with export to tiff or jpg. It also used for print to PDF
            //PMM - SCRIPT GENERATED PRINTING - START
            if (Instance.MapControl.printExportFromPMMAssessment ||
                Instance.isIncludeTractOutSideChanged) {
                // In batch print or export, the dialog applies its own batch settings. The
                // default-settings step below is skipped.
                modifyRangedThemeDlg.ApplyThemeForBatchPrinting();
            }
            else {
                // Rounding force default of 2 digits. Once we clicked cf tool on the layercontrol and
                // created a employment 5 recode theme shading, there is rounding issue.
                if (_RangeThemeSettings == null && DefaultRangeThemeChangeSettings != null && modifyRangedThemeDlg.rangedTheme.Table != null && modifyRangedThemeDlg.rangedTheme.Table.IsOpen) {
                    modifyRangedThemeDlg.rangedTheme.AllowEmptyRanges = DefaultRangeThemeChangeSettings.AllowEmptyRanges;
                    modifyRangedThemeDlg.chkAllowEmptyRange.Checked = DefaultRangeThemeChangeSettings.AllowEmptyRanges;
                    modifyRangedThemeDlg.numericUpDownRangeCount.Value = DefaultRangeThemeChangeSettings.NumRanges;
                    modifyRangedThemeDlg.rangedTheme.Distribution = DistributionMethodSelection(DefaultRangeThemeChangeSettings.DistributionMethod);
                    if (DefaultRangeThemeChangeSettings.Rounding) {
                        modifyRangedThemeDlg.rangedTheme.RoundBy = Convert.ToDouble(DefaultRangeThemeChangeSettings.RoundBy);
                    }
                    DefaultRangeManager.UpdateCustomRangeIfRequired(modifyRangedThemeDlg, false);
                    // A range count of 2 skips recalculation, so the theme keeps the bins it
                    // already has.
                    if (DefaultRangeThemeChangeSettings.NumRanges != 2) {
                        modifyRangedThemeDlg.RecalculateThemes();
                    }
                    //Restore the default values
                    modifyRangedThemeDlg.RestoreDefaultTheme();
                    // Custom ranges are checked again because RestoreDefaultTheme can change the
                    // bins set just before it.
                    DefaultRangeManager.UpdateCustomRangeIfRequired(modifyRangedThemeDlg, false);
                }
            }
            // Saved settings, bin styles and inflection info are used once. Clearing them here
            // means the next layer opened falls back to the defaults instead of inheriting this
            // layer's saved look.
            _RangeThemeSettings = null;
            if (RangeThemeBinStyles != null) {
                RangeThemeBinStyles.Clear();
                RangeThemeBinStyles = null;
            }
            RangeThemeOthersBinStyle = null;
            RangeThemeInflectionInfo = null;
            // The frame settings are read back from the dialog, so whatever it restored or changed
            // is what gets saved later.
            _RangeFrameThemeSettings = modifyRangedThemeDlg.RangeThemeFrame;
            // GetTheme points at the dialog's theme object, not at themaeRange directly. In the
            // batch branch above, themaeRange is nulled while the dialog keeps its theme.
            this.GetTheme = modifyRangedThemeDlg.rangedTheme;
            // The restore flag lasts for one call only, so the next call on this layer keeps the
            // existing theme instead of rebuilding it.
            IsLastMapRestore = false;
        }
        #endregion
    }
}
