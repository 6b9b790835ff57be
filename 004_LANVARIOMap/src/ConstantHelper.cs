namespace LANVARIO.Map
{
   
    /// <summary>
    /// Holds only shared values for the map component. Public const values are copied into every
    /// assembly that uses them at compile time, so changing one here takes effect elsewhere only
    /// after those assemblies are rebuilt. The static fields further down are the exception: they
    /// are read at run time and can be reassigned by any code.
    /// </summary>
    public class ConstantHelper
    {

	// maximum screen width for user zoom in 
	public const double MAXMAPWIDTH_DEGREES = 65;

	// ********************** MapX2 constants *********************
	// minimum zoom level for user zoom in
	public const double MINMAPZOOM_MILES = 0;

	// maximum zoom level for user zoom out 
	public const double MAXMAPZOOM_MILES = 25000;

	// Minimum map center X (longitude)
	public const double MINMAPCENTERX_DEGREES = -360;

	// Maximum map center X (longitude)
	public const double MAXMAPCENTERX_DEGREES = 360;

	// Latitude limit from -90 to 90
	public const double MINMAPCENTERY_DEGREES = -90;

	// Latitude limit from -90 to 90
	public const double MAXMAPCENTERY_DEGREES = 90;

	// ********************** End MapX2 constants *********************
	public const string DBCONNECTIONKEY = "WKFS";

	// string to use for tooltip on open file button
	public const string OPENSTRIPBUTTON_TOOLTIP = "Refresh Current File, Filter & Census Year from CRA Wiz®";

	// string to use for tool tip on arrow button
	public const string ARROWSTRIPBUTTON_TOOLTIP = "Pointer";

	// string to use for key of arrow button
	public const string ARROWSTRIPBUTTON_KEY = "ArrowSelect";

	// Tool tip for Zoom tool		
	public const string ZOOMINSTRIPBUTTON_TOOLTIP = "Zoom In";

	// String to use for testing zoom in button
	public const string ZOOMINSTRIPBUTTON_TEXT = "ZoomIn";

	// String to use for testing zoom out button
	public const string ZOOMOUTSTRIPBUTTON_TEXT = "ZoomOut";

	// Tool tip for Zoom out tool		
	public const string ZOOMOUTSTRIPBUTTON_TOOLTIP = "Zoom Out";

	// Tool tip for pan tool
	public const string PANSTRIPBUTTON_TOOLTIP = "Pan";

	// Tool tip for lable tool
	public const string LABELSTRIPBUTTON_TOOLTIP = "Label";

	// tool tip for ruleer button
	public const string RURELSTRIPBUTTON_TOOLTIP = "Ruler";

	// key for ruler button
	public const string RULERSTRIPBUTTON_KEY = "Ruler";

	// Tool tip for Select tool		
	public const string SELECTSTRIPBUTTON_TOOLTIP = "Select";

	// Select button key
	public const string SELECTSTRIPBUTTON_KEY = "Select";

	// Tool tip for SelectRadius tool
	public const string SELECTRADIUSSTRIPBUTTON_TOOLTIP = "Select Radius";

	// Selectradius button key
	public const string SELECTRADIUSSTRIPBUTTON_KEY = "SelectRadius";

 

	// Tool tip text for the select marquee tool
	public const string SELECTMARQUEESTRIPBUTTON_TOOLTIP = "Select Marquee";

	// Key for the select marquee tool
	public const string SELECTMARQUEESTRIPBUTTON_KEY = "SelectRect";

  

	// Tool tip text for the select polygon tool
	public const string SELECTPOLYGONSTRIPBUTTON_TOOLTIP = "Select Polygon";

	// Key for the select polygon tool
	public const string SELECTPOLYGONSTRIPBUTTON_KEY = "SelectPolygon";

	// Tool tip for Unselect tool		
	public const string UNSELECTSTRIPBUTTON_TOOLTIP = "Unselect All";

	// Tool tip for Addline tool		
	public const string ADDLINESTRIPBUTTON_TOOLTIP = "Insert Line";

	// String to use for Addline button
	public const string ADDLINESTRIPBUTTON_KEY = "AddLine";

	// String to use for Linestyle button
	public const string ADDLINESTYLESTRIPBUTTON_KEY = "LineStyle";

	// Tool tip for AddText tool		
	public const string ADDTEXTSTRIPBUTTON_TOOLTIP = "Insert Text";

	// String to use for AddText button
	public const string ADDTEXTSTRIPBUTTON_KEY = "AddText";

	// String to use for Addtext button
	public const string ADDTEXTSTYLESTRIPBUTTON_KEY = "TextStyle";

	// Tool tip for Addpoint tool		
	public const string ADDPOINTSTRIPBUTTON_TOOLTIP = "Insert Point";

	// String to use for Addpoint button
	public const string ADDPOINTSTRIPBUTTON_KEY = "AddPoint";

	// String to use for Addpoint button
	public const string ADDPOINTSTYLESTRIPBUTTON_KEY = "PointStyle";

	// Tool tip for Addrectangle tool		
	public const string ADDRECTSTRIPBUTTON_TOOLTIP = "Insert Rectangle";

	// String to use for Addrect button
	public const string ADDRECTSTRIPBUTTON_KEY = "AddRectangle";

	// String to use for Addrect style button
	public const string ADDRECTSTYLESTRIPBUTTON_KEY = "RectangleStyle";

	// Tool tip for Addellipse tool		
	public const string ADDELLIPSESTRIPBUTTON_TOOLTIP = "Insert Circle";

	// String to use for Addellipse button
	public const string ADDELLIPSESTRIPBUTTON_KEY = "AddCircle";

	// String to use for Addellipse button
	public const string ADDELLIPSESTYLESTRIPBUTTON_KEY = "CircleStyle";

	// Tool tip for Addpolygon tool		
	public const string ADDPOLYGONSTRIPBUTTON_TOOLTIP = "Insert Polygon";

	// String to use for Addpolygon button
	public const string ADDPOLYGONSTRIPBUTTON_KEY = "AddPolygon";

	// String to use for Addpolygon button
	public const string ADDPOLYGONSTYLESTRIPBUTTON_KEY = "PolygonStyle";

 

 
	// Tool tip for erase lables tool
	public const string ERASELABELSTRIPBUTTON_TOOLTIP = "Clear Manual Label";

 

 

	//  Tool tip for the legendbar tool
	public const string LEGENDBARSTRIPBUTTON_TOOLTIP = "Side Legend";

	// Tool tip for the print tool
	public const string PRINTSTRIPBUTTON_TOOLTIP = "Print";
	#region Layer Constants

	// Name of the map layer that contains the cosmetic objects
	public const string COSMETIC_LAYER_NAME = "User Defined Features";

	// Name of the outline map layer
	public const string OUTLINE_LAYER_NAME = "Outline";

	// Name of the outline legacy map layer
	public const string OUTLINE_LEGACYLAYER_NAME = "OutlineLegacy";

	// Name of the clipregion legacy map layer
	public const string CLIPREGION_LEGACYLAYER_NAME = "ClipRegionLegacy";

	// Name of the custom coordinate data map layer
	public const string CUSTCOORD_LAYER_NAME = "CustCoordLayer_";

	// Name of the Braching Location Map Radius data map layer
	public const string BRANCHRADIUS_LAYER_NAME = "BranchLocationMapRadius";

	// Name of the LMI Tracts data map layer
	public const string LMITRACTS_LAYER_NAME = "LMITracts";

	// Name of the Selected Area Display map layer
	public const string DISPLAYSEL_LAYER_NAME = "Selected_Area";

	// Name of the map layer that contains thematic layer and data item layer	
	public const string TEMPMEM_LAYER_NAME = "LANVARIOThemeLayer";

	// Name of the map layer that contains thematic layer and data item layer	
	public const string TEMPMEM_LAYER_NAME2 = "cbank2";

	/// <summary>
	/// Layer name that contains a space and a suffix, unlike TEMPMEM_LAYER_NAME2. Match it exactly
	/// where layers are looked up by name.
	/// </summary>
	public const string TEMPMEM_LAYER_NAME_CBANK2 = "Thematic Shading_2";
	/// <summary>
	/// Name of the boundary layer drawn at the top.
	/// </summary>
	public const string TOP_BOUNDARY_LAYER_NAME = "Place";

	// Name of the map layer that contains thematic layer which is created in memory directly by modifying .tab file might not use it
	public const string TEMPMEMALLTRACTASSESSMENT_LAYER_NAME = "LANVARIOAllTractAssessmentLayer";

	// Name of the map layer that contains Data Label layer
	public const string TEMPMEM_LABELLAYER_NAME = "LANVARIODataLabelLayer";

	// Name of the map layer that contains Data Label layer
	public const string TEMPMEM_LABELINFOTIPLAYER_NAME = "DataLabelInfoTips";

	#endregion



	#region Constants For _mapControl

	// Name of the MAPCONTROL control
	public const string MAPCONTROL_NAME = "_mapControl";

	#endregion
	
	#region Constants for Controls on Clickable Map Tab of mapform.aspx

	// Name of the SPLITCONTAINER control
	public const string SPLITCONTAINER_NAME = "splitContainer";


	// Name of the RadioButton census tract
	public const string RADIOBTNTRACT = "radioBtnCensusTract";


	// Name of the RadioButton country
	public const string RADIOBTNCOUNTY = "radioBtnCountry";


	// Name of the RadioButton msa
	public const string RADIOBTNMSA = "radioBtnMSA";


	// Name of the RadioButton state
	public const string RADIOBTNSTATE = "radioBtnState";

	// NAME OF THE RADIO BUTTON CURRENT FILE
	public const string RADIOBTNCURRENTFILE = "radioBtnCurrentFile";
	// NAME OF THE RADIO BUTTON USER DEFINED ASSESSMENT AREA
	public const string RADIOBTNUSERDEFINEASSESSMENT = "radioBtnUserDefineAssessment";

	// NAME OF THE RADIO BUTTON CUSTOM AREA
	public const string RADIOBTNCUSTOMAREA = "radioBtnCustomArea";

	// Name of the ChangeAssessmentArea custom area hyperlink button
	public const string LINKBUTTONCHANGEASSAREA = "linkLblChangeAssArea";

	// Name of the SelectYourArea custom area hyperlink button
	public const string LINKBUTTONSELECTYOURAREA = "linkLblSelectYourArea";

	// NAME OF THE LINK BUTTON THEMATIC SHADING
	public const string LINKLBLSELECTALAYERTHEMATICSHADING = "linkLblSelectALayerThematicShading";

	// NAME OF THE LINK BUTTON THEMATIC OVERLAY
	public const string LINKLBLSELECTALAYERTHEMATICOVERLAY = "linkLblSelectALayerThematicOverlay";

	// NAME OF THE LINK BUTTON DOT DENSITY
	public const string LINKLBLSELECTALAYERDOTDENSITY = "linkLblSelectALayerDotDensity";

	// NAME OF THE LINK BUTTON USEING A THEMATIC OVERLAY
	public const string LINKLBLCHGDISPTHEMATICOVERLAY = "linkLblChgDispThematicOverlay";

	// NAME OF THE LINK BUTTON USING DOT DENSITY
	public const string LINKLBLCHGDISPDOTDENSITY = "linkLblChgDispDotDensity";

	// NAME OF THE LINK BUTTON PIE CHART
	public const string LINKLBLSELECTALAYERPIECHART = "linkLblSelectALayerPieChart";

	// PIE CHART ALIAS PIE THEME
	public const string PIETHEMEALIASFOROBJECTLAYER = "PieTheme";

	//NAME OF THE LINK BUTTON FOR DATA LABEL USING DATA LABEL1
	public const string LINKLBLSELECTALAYERDATALABEL1 = "linkLblSelectALayerAddDataLabel1";	

	//NAME OF THE LINK BUTTON FOR DATA LABEL USING DATA LABEL2
	public const string LINKLBLSELECTALAYERDATALABEL2 = "linkLblSelectALayerAddDataLabel2";	

	//NAME OF THE LINK BUTTON FOR DATA LABEL USING DATA LABEL3
	public const string LINKLBLSELECTALAYERDATALABEL3 = "linkLblSelectALayerAddDataLabel3";	

	//NAME OF THE LINK BUTTON USING A THEMATIC SHADING
	public const string LINKLBLCHGDISPTHEMATICSHADING = "linkLblChgDispThematicShading";

 

	// Title for tab for search
	public const string TITLEUSERDEFINEDEASSESSMENTAREAS = "User Defined Assessment Areas";

	// Titlt for tab for custom data selected
	public const string TITLECUSTOMAREA = "Area";

	// Title for tab of MapLayerControl
	public const string TITLEMAPLAYERCONTROL = "Layer Selection";

	// Constant Used to identify a Data item is a Folder type or not
	public const string FOLDERTYPE = "2";
	/// <summary>
	/// Folder marker text, separate from the numeric FOLDERTYPE value "2".
	/// </summary>
	public const string FOLDERTYPEDUMMY = "Dummy";


	// Constant for no custom area selected
	public const string NOCUSTOMAREASELECTED = "Please select a Custom Area and click apply";

	// Constant for no asssessment area selected, for user define assessment area
	public const string ASSESSMENT_AREA_SELECTED_NONE_MSG = "Please select an User Defined Assessment area and click apply";

	//Message Caption to display after updation in database
	public const string MESSAGECAPTION = "Information";

	#endregion

	#region Constants For Tract
	/// <summary>
	/// The casing here differs from MSA and COUNTY, which are lower case. Keep each value exactly
	/// as written, because an ordinal comparison treats a different casing as a different value.
	/// </summary>
	public const string TRACT = "Tract";
	
	#endregion

	#region Constants For MSA
	/// <summary>
	/// Lower case, unlike TRACT and STATE.
	/// </summary>
	public const string MSA = "msa";
	#endregion
	
	#region Constants For COUNTY
	public const string COUNTY = "county";
	#endregion
	
	#region Constants For State
	public const string STATE = "State";
	#endregion

	// String for the selection of query
	// For Geographic Breakdown 
	public const string GEOBREAKDOWN = "Geographic Breakdown By:";

	// For data files display by using 
	public const string DATAFILEDISPLAY = "Data Files Displayed By:";

	// Query For Current area eg MSA
	public const string CURRENTFILEAREA = "Current File Area";

	// Query For User Define area
	public const string USERDEFINEDASSESSMENTAREA = "User Defined Assessment Area";

	// Query for Custom area eg MSA
	public const string CUSTOMAREA = "Custom Area";

	//TITLE OF TAB FOR PREVIEW SECTION
	public const string MAPVIEW = "Map View";

	//ADDED FOR Title for branch location fly out window
	// this is used to display tile for street geo demographic fly out window
	public const string LOANINFORMATION = "Loan Information";
	
	#region Table Names
	#endregion

	#region Filter columns

	// column to be displayed in Value tab and sort by
	public const string COLUMN = "Fips_55";
	#endregion

	#region map setting management

	/// <summary>
	/// Three-part names that include the database, so the call does not depend on the connection's
	/// current database. Every procedure in this block must keep the same prefix.
	/// </summary>
	public const string _spGetDefaultMap = "Procedures.dbo.wiz_map_DefaultMap_get";

	public const string _spGetSavedMapList = "Procedures.dbo.wiz_map_SavedMapList_get";

	public const string _spGetSavedMapID = "Procedures.dbo.wiz_map_SavedMap_get_id";

	public const string _spGetSavedMap = "Procedures.dbo.wiz_map_SavedMap_get";

	public const string _spInsertSavedMap = "Procedures.dbo.wiz_map_SavedMap_insert";

	public const string _spIsDuplicate = "Procedures.dbo.wiz_map_IsDuplicate";

	public const string _spMoveItem = "Procedures.dbo.wiz_map_MoveItem";

	public const string _spDeleteSavedMap = "Procedures.dbo.wiz_map_SavedMap_delete";

	public const string _spUpdateDefaultMap = "Procedures.dbo.wiz_map_DefaultMap_update";

	public const string _spInsertPrintLayout = "Procedures.dbo.wiz_map_Layout_insert";

	public const string _spGetPrintLayout = "Procedures.dbo.wiz_map_Layout_get";

	public const string _spInsertMapsTheme = "Procedures.dbo.wiz_map_MapsThemes_insert";

	public const string _spGetMapsTheme = "Procedures.dbo.wiz_map_MapsThemes_get";

	public const string _spGetMapProps = "Procedures.dbo.wiz_map_MapProps_get";

	public const string _spInsertMapsLayer = "Procedures.dbo.wiz_map_MapsLayers_insert";

	public const string _spGetMapsLayer = "Procedures.dbo.wiz_map_MapsLayers_get";


	/// <summary>
	/// Has the same value as _paramMapPropsID. The two constants are independent, so changing one
	/// does not change the other.
	/// </summary>
	public const string _paramSavedMapID = "@ID";

	public const string _paramParentID = "@parentID";

	public const string _paramMapName = "@mapName";

	public const string _paramMapSettings = "@mapInfo";

	public const string _paramMapID = "@mapID";

	public const string _paramUserID = "@userID";

	public const string _paramType = "@type";

	public const string _paramItemValue = "@itemValue";

	public const string _fldSavedMapID = "Id";

	public const string _fldParentID = "ParentId";

	public const string _fldMapName = "MapName";

	public const string _fldMapSettings = "MapInfo";

	public const string _fldMapID = "MapId";

	public const string _fldUserID = "UserId";

	public const string _fldType = "Type";

	public const string _fldItemValue = "ItemValue";

	public const string _paramLayoutSavedMapID = "@savedMapID";

	public const string _paramLayoutKey = "@key";

	public const string _paramLayoutSettings = "@value";

	public const string _fldLayoutSettings = "Value";

	/// <summary>
	/// Same parameter text as the layout and layer sets.
	/// </summary>
	public const string _paramThemeSavedMapID = "@savedMapID";

	public const string _paramThemeKey = "@key";

	public const string _paramThemeName = "@name";

	public const string _paramThemeSettings = "@value";

	public const string _fldThemeKey = "Key";

	public const string _fldThemeName = "Name";

	public const string _fldThemeSettings = "Value";

	/// <summary>
	/// Same text as _paramSavedMapID, but a separate constant.
	/// </summary>
	public const string _paramMapPropsID = "@ID";

	public const string _paramMapPropsMapID = "@MapID";

	public const string _fldMapPropsValue = "PropValue";

	/// <summary>
	/// Same parameter text as the layout and theme sets.
	/// </summary>
	public const string _paramLayerSavedMapID = "@savedMapID";

	public const string _paramLayerKey = "@key";

	public const string _paramLayerName = "@name";

	public const string _paramLayerSettings = "@value";

	public const string _fldLayerKey = "Key";

	public const string _fldLayerName = "Name";

	public const string _fldLayerSettings = "Value";

	public const string UDAA = "UDAA";

	public const string DT = "DT";

	public const string PTL = "PTL";

	public const string EXPORT = "EXPORT";

	public const string PRINT = "PRINT";

	public const string ADDEDCURRENTFILE = "ADDEDCURRENTFILE";

	public const string CLF = "CLF";

	// Constant to represent current file
	public const string CURRENTFILE = "Current File";

	// Constatnt to add new node to legacy file treeview
	public const string CURRENTFILEADDNEW = "Add New";

	// Constatnt to add new node to legacy file treeview
	public const string CURRENTFILEALL = "Current File: All";

	// Constatnt to add new node to legacy file treeview
	public const string CURRENTFILEACTIVE = "Current File: Active Filter";

	// Constatnt to add new node to legacy file treeview
	public const string CURRENTFILEORIGIN = "Current File: Originated";

	// Constatnt to add new node to legacy file treeview
	public const string CURRENTFILEORGPUR = "Current File: Originated and Purchased";

	// this string represents Parent Node For Pie Chart For Current File
	public const string PARENTNODEFORPIECHARTCURRENTFILE = "LOAN";

	// This constant is used to display outstanding Expression of Current File: Originated on PieChart
	public const string CURRENTFILEORIGINAGGEXP = "(lar.Action = '1')";

	// This constant is used to display outstanding Expression of Current File: Originated and Purchased on PieChart
	public const string CURRENTFILEORGPURAGGEXP = "(lar.Action = '1') or (lar.Action='6')";

	// This constant is used to display outstanding Expression of Current File:All on PieChart
	public const string CURRENTFILEALLAGGEXP = "(lar.Action = '1') or (lar.Action='2') or (lar.Action='3') or (lar.Action='4') or (lar.Action='5') or (lar.Action='6') or (lar.Action='7') or (lar.Action='8')";
	#endregion

	#region constants for LAR Search

	// Default value for maximumdata limit.This constant is added to get branch mapping functionality for Lar Search
	public const string BRANCHMAPPINGMAXDEFAULTVALUE = "10";
	/// <summary>
	/// Numeric limit, separate from the string default BRANCHMAPPINGMAXDEFAULTVALUE above.
	/// </summary>
	public const int BRANCHMAPPINGDATALIMITVALUE = 5000;

	#endregion


 

	#region Constants added for Data Labels

	// Name of the Linklable button for Data Label to display
	public const string LINKLBLCHGDISPLAYADDLAYERLABEL1 = "linkLblChgDispAddLayerLabel1";


	// Name of the Linklable button for Data Label to display
	public const string LINKLBLCHGDISPLAYADDLAYERLABEL2 = "linkLblChgDispAddLayerLabel2";

	// Name of the Linklable button for Data Label to display
	public const string LINKLBLCHGDISPLAYADDLAYERLABEL3 = "linkLblChgDispAddLayerLabel3";

 

	//NAME OF THE LINK BUTTON USING A PIECHART
	public const string LINKLBLCHGDISPPIECHART = "linkLblChgDispPieChart";

	// delete label for  data label us dropdown
	public const string DELETELABEL = "Select";

	/// <summary>
	/// The key text is identical to the constant's name.
	/// </summary>
	public const string DATALABELDISPLAYSETTING1 = "DATALABELDISPLAYSETTING1";
	/// <summary>
	/// The value is spelled "LabelSorce". Keep the spelling as it is, because stored or compared
	/// text must match it exactly.
	/// </summary>
	public const string DATALABELPREFIX = "LabelSorce";

	/// <summary>
	/// The same text is used by the ranged theme, dot density and thematic overlay "no layer"
	/// messages, but each is its own constant.
	/// </summary>
	public const string DATALABENONSELECTEDLAYER = "No layer selected";

	#endregion

	public const string EXCEPTIONPOLICYKEY = "ExceptionPolicy";

	#region constants added for RangedThematicSetting
	/// <summary>
	/// Lower-case "default" is paired with capitalised "Custom". The pie and overlay constants
	/// repeat the same pair.
	/// </summary>
	public const string RANGETHEMEDEFULTMESSAGE = "default";
	public const string RANGETHEMECUSTOMMESSAGE = "Custom";
	/// <summary>
	/// Same text as DATALABENONSELECTEDLAYER.
	/// </summary>
	public const string RANGETHEMENAMESSAGE = "No layer selected";
	/// <summary>
	/// These defaults are static fields, not const, so other code can reassign them at run time,
	/// and every later reader sees the change. Changing them here also needs no rebuild of callers.
	/// </summary>
	public static string DEFAULTRANGEDTHEMEFILTER = "Income as % of MSA Median";
	/// <summary>
	/// Default aggregate for ranged shading, returned as a percentage. When the summed median is
	/// null, zero or negative the CASE returns 0, so no division takes place. Otherwise the tiny
	/// 1e-20 is added to the divisor. Example: MED_FINC sum 60000 and msamedian sum 75000 give
	/// 60000 / 75000 * 100 = 80.
	/// </summary>
	public static string DEFAULTRANGEAGGEXPR = "CASE WHEN ISNULL(sum(USCENSUS.msamedian),0)<=0 THEN 0 ELSE sum(USCENSUS.MED_FINC)/(sum(USCENSUS.msamedian)+(1e-20))*100 END";
	public static  string DEFAULRANGETABLE = "uscensus";
	public static string DEFAULRANGEPARENT = "GeoDemographic Data";
	public static string DEFAULRANGEPARENTPATH = "GeoDemographic Data\\INCOME";

	/// <summary>
	/// Plural display names, distinct from the singular TRACT, MSA, COUNTY and STATE values.
	/// </summary>
	public const string TRACTS = "Tracts";
	public const string MSAS = "MSAs";
	public const string COUNTIES = "Counties";
	public const string STATES = "States";

	/// <summary>
	/// The three label modes shown to the user.
	/// </summary>
	public const string LABELSETTINGS_NONE = "No Label";
	public const string LABELSETTINGS_AUTO = "Auto Label";
	public const string LABELSETTINGS_MANUAL = "Manual Label";

	#endregion

	#region constants added for PieChartTheme
	// total count in piechart layer
	public const int TOTALCOUNTINPIELAYER = 5;

	// Default message for pie theme
	public const string PIETHEMEDEFULTMESSAGE = "default";

	// Customize message for pie theme
	public const string PIETHEMECUSTOMMESSAGE = "Custom";

	// Layer name shown when no layer is selected for pie theme
	public const string PIETHEMENAMESSAGE = "NA";

	// temporary memory layer name for pie chart
	public const string TEMPMEMPIELAYERNAME = "LANVARIOTempPieLayer";
	#endregion
	
	#region constants added for Dot Density
	// temporary memory layer name for dot density chart
	public const string TEMPMEMDOTDENSITYLAYERNAME = "LANVARIOTempDotDensityLayer";

	// Default value represented by one dot
	public const double VALUEPERDOT = 50;

	// no selected layer message for dotdensity
	public const string DOT_DENSITY_NON_SELECTED_LAYER = "No layer selected";

	// Constant to how max line width in Dot Density Legend
	public const double MAXLINEWIDTH = 3;

	// Constant to how width code in line style
	public const int LINESTYLE = 2;

	// Constant to how width code in area style
	public const int AREASTYLE = 2;
	#endregion

	#region constants added for ThematicOverlayThemeLayer
 
	// temporary memory layer for thematic overlay
	public const string TEMP_MEM_THEMATIC_OVERLAY_LAYERNAME = "LANVARIOTempThematicOverlayLayer";

	// Getting the layer name for Thematic Overlay.
	public const string THEMATIC_OVERLAY_NON_SELECTED_LAYER = "No layer selected";

	// Default message for thematic overlay
	public const string THEMATIC_OVERLAY_DEFULT_MESSAGE = "default";

	// Customize message for thematic overlay
	public const string THEMATIC_OVERLAY_CUSTOM_MESSAGE = "Custom";

	//temporary memory layer for Plot an Address
	public const string TEMP_PLOTANADDRESS_LAYERNAME = "LANVARIOTempPlotAnAddress";

	#endregion
	
	#region constants added for Active Year change message while redraw and save maps
	//Message for Activity Year change
	public const string ACTIVITY_YEAR_CHANGE_MESSAGE = "There have been MSA and/or County changes in your selected Area(s) for the selected Activity Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.";

	//Message for Census Year change
	public const string CENSUS_YEAR_CHANGE_MESSAGE = "There have been MSA and/or County changes in your selected Area(s) for the selected Census Year, as a result your existing map cannot be redrawn. To avoid losing your current map, please select ‘Cancel’ and save your map.";

	// Caption for active year change message
	public const string YEAR_CHANGE_MESSAGE_CAPTION = "Selected Year Change";
	#endregion
	
	#region constants for Custom Coordinates

	//Message for Custom Coordinate file selection
	public const string COORDINATE_FILE_SELECTION_MESSAGE = "Please select a Custom Coordinate File !";
	//Message for Custom Coordinate file delete confirmation
	public const string COORDINATE_FILE_DELETE_CONFIRMATION_MESSAGE = "Are you sure you wish to delete selected file?";

	//Message for Custom Coordinate file validation
	public const string COORDINATE_FILE_VALIDATE_MESSAGE = "The selected file does not contain Latitude and Longitude values !";

	// Message For Database Not Found For Current File
	public const string DATABASE_NOTFOUND_MESSAGE_CURRENTFILE = "{0}  Database is not found  for  current lar file !";

	// Message For Database Not Found For Coordinate File
	public const string DATABASE_NOTFOUND_MESSAGE_COORDINATEFILE = "{0}  Database is not found for  this coordinate file !";

	#endregion


	#region Layer Control Right click Menu options

	/// <summary>
	/// Right-click menu texts. The first five match entries in NotRemovableLayers, so keep them
	/// identical.
	/// </summary>
	public const string RTCLK_LAYERCONTROL_DATALABELS = "Data Labels";

	public const string RTCLK_LAYERCONTROL_DOTDENSITY = "Dot Density";

	public const string RTCLK_LAYERCONTROL_THEMATICSHADING = "Thematic Shading";

	public const string RTCLK_LAYERCONTROL_THEMATICOVERLAY = "Thematic Overlay";

	public const string RTCLK_LAYERCONTROL_PIECHART = "Pie Theme";

	/// <summary>
	/// Generic labels entry, not part of the protected layer list.
	/// </summary>
	public const string RTCLK_LABELS = "Labels";
	#endregion

	//List that should not be removed from Memory
	public const string NotRemovableLayers = "Tract Border: Streets,Tract Border: Railroad,Tract Border:,State,Tract 1990,Tract 2000,Tract 2004,Tract 2017,County,County 2004,County 2017,MSA,MSA 2004,MSA 2006,MSA 2007,MSA 2008,MSA 2009,MSA 2010,MSA 2017,Data Labels,Dot Density,Thematic Shading,Thematic Overlay,Pie Theme";

	#region SavedMaps constants
	/// <summary>
	/// Display text for the saved-maps tree root, separate from its node name.
	/// </summary>
	public const string SAVEDMAPS_ROOT_TEXT = "Maps";
		
	/// <summary>
	/// Node name for the root, distinct from its displayed text.
	/// </summary>
	public const string SAVEDMAPS_ROOT_NAME = "Root";
		
	/// <summary>
	/// Indexes into an image list. The open and closed root images are the same index, so the root
	/// looks the same whether expanded or collapsed.
	/// </summary>
	public const int SAVEDMAPS_ROOT_ICON_OPEN = 14;
		
	public const int SAVEDMAPS_ROOT_ICON_CLOSED = 14;
		
	public const int SAVEDMAPS_FOLDER_ICON_OPEN = 1;
		
	public const int SAVEDMAPS_FOLDER_ICON_CLOSED = 0;
		
	/// <summary>
	/// The selected map, selected layout and DISABLECHECKBOXIMAGE all use index 10. Changing the
	/// image at that index changes all three.
	/// </summary>
	public const int SAVEDMAPS_MAP_ICON_SEL = 10;
		
	public const int SAVEDMAPS_MAP_ICON_UNSEL = 3;
		
	public const int SAVEDMAPS_LAYOUT_ICON_SEL = 10;
		
	public const int SAVEDMAPS_LAYOUT_ICON_UNSEL = 15;
	/// <summary>
	/// Same image index as the selected map and layout icons.
	/// </summary>
	public const int DISABLECHECKBOXIMAGE = 10;

    #endregion

    #region Constants for save and open maps

    // Custom Coordinate
    public const string CUSTOM_COORDINATE = "Custom Coordinates";

	// Section headers for the map settings configuration file
	public const string LEGACYMAPSETTINGS_MAPINFO_SECTION			= "[MAPINFO]";
	/// <summary>
	/// Bracketed section headers; lookups compare the full text including the brackets.
	/// </summary>
	public const string LEGACYMAPSETTINGS_THEMEINFO_SECTION			= "[THEMEINFO]";
	public const string LEGACYMAPSETTINGS_LAYERINFO_SECTION			= "[LAYERINFO]";
	public const string LEGACYMAPSETTINGS_CUSTLABEL_SECTION			= "[CUSTLABEL]";
	public const string LEGACYMAPSETTINGS_CUSTLABEL_STYLE_SECTION	= "[CUSTLABEL_STYLE]";
	public const string LEGACYMAPSETTINGS_COSMETICINFO_SECTION		= "[COSMETICINFO]";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_SECTION		= "[BRANCHINFO]";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_LAYERINFO_SECTION = "[BRANCHINFO_LAYERINFO]";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_LAYERINFO_STYLE_SECTION = "[BRANCHINFO_LAYERINFO_STYLE]";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_BRANCHDATA_SECTION = "[BRANCHINFO_BRANCHDATA]";
    /// <summary>
    /// This header has no closing bracket, unlike the complete headers above. Comparing it for
    /// equality with a full header line never matches, so it can only be used as a prefix.
    /// </summary>
    public const string LEGACYMAPSETTINGS_LAYOUTINFO_SECTION = "[LAYOUTINFO";
	public const string LEGACYMAPSETTINGS_MANUALLABELGENERAL_SECTION = "[GENERAL]";
	/// <summary>
	/// Open-ended like the layout header; it only matches the start of a header line.
	/// </summary>
	public const string LEGACYMAPSETTINGS_MANUALLABELLAYER_SECTION	= "[LAYER";

	// Fields on the MapInfo section
	public const string LEGACYMAPSETTINGS_MAPINFO_MAPNAME				= "MAPNAME";
	/// <summary>
	/// Field keys are unique only inside their section. For example, MAPNAME appears in both this
	/// section and the Layer section.
	/// </summary>
	public const string LEGACYMAPSETTINGS_MAPINFO_MAPID					= "MAPID";
	public const string LEGACYMAPSETTINGS_MAPINFO_OUTLINEDOSNAME		= "OUTLINEDOSNAME";
	public const string LEGACYMAPSETTINGS_MAPINFO_CLIPDOSNAME			= "CLIPDOSNAME";
	public const string LEGACYMAPSETTINGS_MAPINFO_ZOOM					= "ZOOM";
	public const string LEGACYMAPSETTINGS_MAPINFO_CENTERLAT				= "CENTERLAT";
	public const string LEGACYMAPSETTINGS_MAPINFO_CENTERLON				= "CENTERLON";
	public const string LEGACYMAPSETTINGS_MAPINFO_AREATYPE				= "AREATYPE";
	public const string LEGACYMAPSETTINGS_MAPINFO_HIDESIDELEGEND		= "HIDESIDELEGEND";
	public const string LEGACYMAPSETTINGS_MAPINFO_SIDELEGENDWIDTH		= "SIDELEGENDWIDTH";
	public const string LEGACYMAPSETTINGS_MAPINFO_PARENTWINWIDTH		= "PARENTWINDOWWIDTH";
	public const string LEGACYMAPSETTINGS_MAPINFO_PARENTWINHEIGHT		= "PARENTWINDOWHEIGHT";
	public const string LEGACYMAPSETTINGS_MAPINFO_AREAYEAR				= "AREAYEAR";
	public const string LEGACYMAPSETTINGS_MAPINFO_USERDATADOSNAMEBASE	= "USERDATADOSNAMEBASE";
	public const string LEGACYMAPSETTINGS_MAPINFO_PREVIEW				= "PREVIEW";
	public const string LEGACYMAPSETTINGS_MAPINFO_AREAVALUE				= "AREAVALUE";
	public const string LEGACYMAPSETTINGS_MAPINFO_WIZFILTERVALUE		= "WIZFILTERVALUE";
	public const string LEGACYMAPSETTINGS_MAPINFO_MANUALLABELVALUE		= "MANUALLABELVALUE";
	public const string LEGACYMAPSETTINGS_MAPINFO_MAPLEVEL				= "MAPLEVEL";
	public const string LEGACYMAPSETTINGS_MAPINFO_THEMEEXIST			= "THEMEEXIST";
	public const string LEGACYMAPSETTINGS_MAPINFO_CUSTLABELEXIST		= "CUSTLABELEXIST";
	public const string LEGACYMAPSETTINGS_MAPINFO_COSMETICEXIST			= "COSMETICEXIST";
	public const string LEGACYMAPSETTINGS_MAPINFO_BRANCHEXIST			= "BRANCHEXIST";
	public const string LEGACYMAPSETTINGS_MAPINFO_LAYOUTEXIST			= "LAYOUTEXIST";
	public const string LEGACYMAPSETTINGS_MAPINFO_PRINTLAYOUTEXIST		= "PRINTLAYOUTEXIST";

	// Fields in the Manual Label Section
	public const string LEGACYMAPSETTINGS_MANUALLABEL_TOTALLAYER		= "TOTALLAYER";
	/// <summary>
	/// Count field, read together with the numbered label entries.
	/// </summary>
	public const string LEGACYMAPSETTINGS_MANUALLABEL_TOTALLABELS		= "TOTALLABELS";
	public const string LEGACYMAPSETTINGS_MANUALLABEL_LAYERNAME			= "LAYERNAME";
	/// <summary>
	/// A single-letter key, so it is easy to collide with other one-letter keys in the same
	/// section.
	/// </summary>
	public const string LEGACYMAPSETTINGS_MANUALLABEL_LABEL				= "L";

	// Fields on the custom label  section
	public const string LEGACYMAPSETTINGS_CUSTLABEL_VISIBLE				= "VISIBLE";
	public const string LEGACYMAPSETTINGS_CUSTLABEL_VALUEONLY			= "VALUEONLY";
	public const string LEGACYMAPSETTINGS_CUSTLABEL_STYLEOVERRIDE		= "STYLEOVERRIDE";

	// Fields on the Themes section
	public const string LEGACYMAPSETTINGS_THEMEINFO_TOTALTHEMES			= "TOTALTHEMES";

	// Fields on the Theme section
	public const string LEGACYMAPSETTINGS_THEME_TOTALMAPVARS			= "TOTALMAPVARS";
	/// <summary>
	/// Per-variable keys, counted by TOTALMAPVARS.
	/// </summary>
	public const string LEGACYMAPSETTINGS_THEME_VARNAME					= "VARNAME";
	public const string LEGACYMAPSETTINGS_THEME_VARVALUE				= "VARVALUE";
	public const string LEGACYMAPSETTINGS_THEME_VARSOURCE				= "VARSOURCE";
	public const string LEGACYMAPSETTINGS_THEME_VARTYPE					= "VARTYPE";
	public const string LEGACYMAPSETTINGS_THEME_FIELDALIAS				= "FIELDALIAS";
	public const string LEGACYMAPSETTINGS_THEME_VARVALUEEXTRA			= "VARVALUEEXTRA";
	public const string LEGACYMAPSETTINGS_THEME_MAPVARSEXIST			= "MAPVARSEXIST";
	public const string LEGACYMAPSETTINGS_THEME_THEMENAME				= "THEMENAME";
	public const string LEGACYMAPSETTINGS_THEME_THEMETYPE				= "THEMETYPE";
	/// <summary>
	/// "VISIBLE" is also the key for the custom label, legend item, layer and layout item fields.
	/// It is unique only within its own section, so always read it within the right section.
	/// </summary>
	public const string LEGACYMAPSETTINGS_THEME_VISIBLE					= "VISIBLE";
	public const string LEGACYMAPSETTINGS_THEME_LEGENDOVERRIDE			= "LEGENDOVERRIDE";
	public const string LEGACYMAPSETTINGS_THEME_CUSTOMTHEMESETTING		= "CUSTOMTHEMESETTING";
	
	// Fields on the Legend portion of the Theme section
	public const string LEGACYMAPSETTINGS_LEGEND_TOTALLEGENDITEMS		= "TOTALLEGENDITEMS";
	/// <summary>
	/// Legend field keys, counted alongside TOTALLEGENDITEMS.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LEGEND_SUBTITLE				= "SUBTITLE";
	public const string LEGACYMAPSETTINGS_LEGEND_OTHERTEXT				= "OTHERTEXT";
	public const string LEGACYMAPSETTINGS_LEGEND_TITLE					= "TITLE";
	public const string LEGACYMAPSETTINGS_LEGEND_SHOWALLOTHER			= "SHOWALLOTHER";
	public const string LEGACYMAPSETTINGS_LEGEND_SHOWEMPTYRANGES		= "SHOWEMPTYRANGES";
	public const string LEGACYMAPSETTINGS_LEGEND_SHOWRANGECOUNT			= "SHOWRANGECOUNT";
	public const string LEGACYMAPSETTINGS_LEGEND_TITLESTYLE				= "TITLESTYLE";
	public const string LEGACYMAPSETTINGS_LEGEND_SUBTITLESTYLE			= "SUBTITLESTYLE";
	public const string LEGACYMAPSETTINGS_LEGEND_BODYTEXTSTYLE			= "BODYTEXTSTYLE";

	// Fields on the Legend Item portion of the Legend section of the Theme section
	public const string LEGACYMAPSETTINGS_LEGENDITEM_VISIBLE			= "VISIBLE";
	public const string LEGACYMAPSETTINGS_LEGENDITEM_ITEMTEXT			= "ITEMTEXT";
	/// <summary>
	/// Same key text as the custom label and layer STYLEOVERRIDE fields.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LEGEND_STYLEOVERRIDE			= "STYLEOVERRIDE";
	
	// Fields on the ThemeSetting section theat are shared among theme types
	public const string LEGACYMAPSETTINGS_THEMESETTING_TOTALTHEMEITEMSTYLES	= "TOTALTHEMEITEMSTYLES";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLE		= "THEMEITEMSTYLE";
	/// <summary>
	/// Unlike the neighbouring field keys, this one and the pattern key begin with '_'. They read
	/// as suffixes joined to another key rather than as whole keys.
	/// </summary>
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLECOLOR	= "_COLOR";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLEPATTERN = "_PATTERN";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLEBORDERCOLOR	= "BORDERCOLOR";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLEBORDERSTYLE = "BORDERSTYLE";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLEBORDERWIDTHUNIT = "BORDERWIDTHUNIT";
	public const string LEGACYMAPSETTINGS_THEMESETTING_THEMEITEMSTYLEBORDERWIDTH	= "BORDERWIDTH";



	// Fields on the RangedThemeSetting section of the Theme section
	public const string LEGACYMAPSETTINGS_RANGED_RANGEDISTMETHOD		= "RANGEDISTMETHOD";
	/// <summary>
	/// Ranged theme keys. TOTALRANGES gives how many ranges follow.
	/// </summary>
	public const string LEGACYMAPSETTINGS_RANGED_ROUNDBY				= "ROUNDBY";
	public const string LEGACYMAPSETTINGS_RANGED_TOTALRANGES			= "TOTALRANGES";
	public const string LEGACYMAPSETTINGS_RANGED_SPREADBYCOLOR			= "SPREADBYCOLOR";
	public const string LEGACYMAPSETTINGS_RANGED_HIGHCOLOR				= "HIGHCOLOR";
	public const string LEGACYMAPSETTINGS_RANGED_LOWCOLOR				= "LOWCOLOR";
	public const string LEGACYMAPSETTINGS_RANGED_ALLOWEMPTYRANGE		= "ALLOWEMPTYRANGE";
	public const string LEGACYMAPSETTINGS_RANGED_OTHERSTYLEOVERRIDE		= "OTHERSTYLEOVERRIDE";

	// Fields on the RangedThemeSetting section of the Theme section
	public const string LEGACYMAPSETTINGS_RANGED_TOTALCUSTOMITEMS		= "TOTALCUSTOMITEMS";
	/// <summary>
	/// Short keys "MIN" and "MAX" for each custom range item, counted by TOTALCUSTOMITEMS.
	/// </summary>
	public const string LEGACYMAPSETTINGS_RANGED_CUSTOMRANGEMIN			= "MIN";
	public const string LEGACYMAPSETTINGS_RANGED_CUSTOMRANGEMAX			= "MAX";
	
	// Fields on the OtherStyle section of the RangedThemeSetting section
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_BORDERSTYLE		= "OTHERSTYLE_BORDERSTYLE";
	/// <summary>
	/// Every key here carries the OTHERSTYLE_ prefix, which keeps it apart from the plain BORDER*
	/// keys of item styles.
	/// </summary>
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_BORDERWIDTH		= "OTHERSTYLE_BORDERWIDTH";
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_COLOR				= "OTHERSTYLE_COLOR";
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_BORDERCOLOR		= "OTHERSTYLE_BORDERCOLOR";
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_BORDERWIDTHUNIT	= "OTHERSTYLE_BORDERWIDTHUNIT";
	public const string LEGACYMAPSETTINGS_OTHERSTYLE_PATTERN			= "OTHERSTYLE_PATTERN";

	// Fields on the DotDensitySetting section of the Theme section
	public const string LEGACYMAPSETTINGS_DOTDENSITY_DOTSIZE				= "DOTSIZE";
	/// <summary>
	/// Dot density keys. The stored VALUEPERDOT pairs with the default VALUEPERDOT constant.
	/// </summary>
	public const string LEGACYMAPSETTINGS_DOTDENSITY_MAXDOTS			= "MAXDOTS";
	public const string LEGACYMAPSETTINGS_DOTDENSITY_DOTCOLOR			= "DOTCOLOR";
	public const string LEGACYMAPSETTINGS_DOTDENSITY_VALUEPERDOT		= "VALUEPERDOT";

	// Fields on the PieSetting section of the Theme section
	public const string LEGACYMAPSETTINGS_PIE_PIESIZE					= "PIESIZE";
	/// <summary>
	/// Pie theme keys.
	/// </summary>
	public const string LEGACYMAPSETTINGS_PIE_VALUEPERPIESIZE			= "VALUEPERPIESIZE";
	public const string LEGACYMAPSETTINGS_PIE_PIEGRADUATED				= "PIEGRADUATED";
	public const string LEGACYMAPSETTINGS_PIE_HALFPIE					= "HALFPIE";

	// Fields on the LayerInfo section
	public const string LEGACYMAPSETTINGS_LAYERINFO_TOTALLAYERS			= "TOTALLAYERS";

	// Fields on the Layer section
	public const string LEGACYMAPSETTINGS_LAYER_MAPNAME					= "MAPNAME";
	/// <summary>
	/// Per-layer keys, counted by TOTALLAYERS.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LAYER_LAYERNAME				= "LAYERNAME";
	public const string LEGACYMAPSETTINGS_LAYER_ZOOMLAYER				= "ZOOMLAYER";
	public const string LEGACYMAPSETTINGS_LAYER_ZOOMMAX					= "ZOOMMAX";
	public const string LEGACYMAPSETTINGS_LAYER_ZOOMMIN					= "ZOOMMIN";
	public const string LEGACYMAPSETTINGS_LAYER_TAG						= "TAG";
	public const string LEGACYMAPSETTINGS_LAYER_FEATURETYPE				= "FEATURETYPE";
	public const string LEGACYMAPSETTINGS_LAYER_AUTOLABEL				= "AUTOLABEL";
	public const string LEGACYMAPSETTINGS_LAYER_EDITABLE				= "EDITABLE";
	public const string LEGACYMAPSETTINGS_LAYER_SELECTABLE				= "SELECTABLE";
	/// <summary>
	/// Shares the text "VISIBLE" with several other sections' fields.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LAYER_VISIBLE					= "VISIBLE";
	public const string LEGACYMAPSETTINGS_LAYER_STYLEOVERRIDE			= "STYLEOVERRIDE";

	// Fields on the CosmeticInfo section
	public const string LEGACYMAPSETTINGS_COSMETICINFO_TOTALFEATURES	= "TOTALFEATURES";

	// Fields on the Cosmetic Feature section
	public const string LEGACYMAPSETTINGS_COSMETICFEATURE_TEXT			= "TEXT";
	/// <summary>
	/// Cosmetic feature keys, counted by TOTALFEATURES.
	/// </summary>
	public const string LEGACYMAPSETTINGS_COSMETICFEATURE_LINELENGTH	= "LINELENGTH";
	public const string LEGACYMAPSETTINGS_COSMETICFEATURE_TOTALPOINTS	= "TOTALPOINTS";
	/// <summary>
	/// Point coordinate keys; X pairs with Y for each point counted by TOTALPOINTS.
	/// </summary>
	public const string LEGACYMAPSETTINGS_COSMETICFEATURE_POINTX		= "X";
	public const string LEGACYMAPSETTINGS_COSMETICFEATURE_POINTY		= "Y";

	// Fields in the BranchInfo section
	public const string LEGACYMAPSETTINGS_BRANCHINFO_GRADUATED			= "GRADUATED";
	/// <summary>
	/// Branch info keys; TOTALHC and TOTALINST are counts.
	/// </summary>
	public const string LEGACYMAPSETTINGS_BRANCHINFO_SHOWRESTASONECOLOR	= "SHOWRESTASONECOLOR";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_ONECOLORTYPE		= "ONECOLORTYPE";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_COLORMETHOD		= "COLORMETHOD";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_COLORBY			= "COLORBY";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_LABELBY			= "LABELBY";
 	public const string LEGACYMAPSETTINGS_BRANCHINFO_RESTCOLOR			= "RESTCOLOR";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_MAXNOOFCOLOR		= "MAXNOOFCOLOR";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_BRANCHDATASOURCE	= "BRANCHDATASOURCE";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_FILTERIDTYPE		= "FILTERIDTYPE";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_FILTERIDS			= "FILTERIDS";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_CUSTOMBRANCHLAYERINFO	= "CUSTOMBRANCHLAYERINFO";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_CUSTOMBRANCHDATAINFO	= "CUSTOMBRANCHDATAINFO";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_TOTALHC			= "TOTALHC";
	public const string LEGACYMAPSETTINGS_BRANCHINFO_TOTALINST			= "TOTALINST";

	// Fields in the Branch Data section
	public const string LEGACYMAPSETTINGS_BRANCHDATA_GEOSTRING			= "GEOSTRING";
	/// <summary>
	/// Branch data keys.
	/// </summary>
	public const string LEGACYMAPSETTINGS_BRANCHDATA_GEOTYPE			= "GEOTYPE";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_SIZEMETHOD			= "SIZEMETHOD";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_SIZE1				= "SIZE1";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_SIZE2				= "SIZE2";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_NAMESTRING			= "NAMESTRING";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_NAMECATEGORY		= "NAMECATEGORY";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_IDSTRING			= "IDSTRING";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_IDCATEGORY			= "IDCATEGORY";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_AGENCYSTRING		= "AGENCYSTRING";
	public const string LEGACYMAPSETTINGS_BRANCHDATA_BANKTYPESTRING		= "BANKTYPESTRING";

	// Fields on the LayoutInfo section
	public const string LEGACYMAPSETTINGS_LAYOUTINFO_TOTALITEMS			= "TOTALITEMS";
	/// <summary>
	/// Layout keys; TOTALITEMS gives the item count.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LAYOUTINFO_TITLE				= "TITLE";
	public const string LEGACYMAPSETTINGS_LAYOUTINFO_PRINTERORIENTATION = "PRINTERORIENTATION";

	// Fields on the LayoutItem Section
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_KEY				= "KEY";
	/// <summary>
	/// Shares the text "VISIBLE" with several other sections' fields.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_VISIBLE			= "VISIBLE";
	/// <summary>
	/// Per-item keys for layout items.
	/// </summary>
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_TYPE				= "TYPE";
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_SUBTYPE			= "SUBTYPE";
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_LEFT				= "LEFT";
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_TOP				= "TOP";
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_WIDTH				= "WIDTH";
	public const string LEGACYMAPSETTINGS_LAYOUTITEM_HEIGHT				= "HEIGHT";

	// fields on the Style section for all Layouts and Cosmetics
	public const string LEGACYMAPSETTINGS_STYLE_REGIONBACKCOLOR			= "REGIONBACKCOLOR";
	/// <summary>
	/// Style keys shared by layouts and cosmetics.
	/// </summary>
	public const string LEGACYMAPSETTINGS_STYLE_REGIONBORDERSTYLE		= "REGIONBORDERSTYLE";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONBORDERWIDTH		= "REGIONBORDERWIDTH";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONCOLOR				= "REGIONCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONBORDERCOLOR		= "REGIONBORDERCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONBORDERWIDTHUNIT	= "REGIONBORDERWIDTHUNIT";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONPATTERN			= "REGIONPATTERN";
	public const string LEGACYMAPSETTINGS_STYLE_REGIONTRANSPARENT		= "REGIONTRANSPARENT";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLTYPE				= "SYMBOLTYPE";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLBITMAPCOLOR		= "SYMBOLBITMAPCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLBITMAPNAME		= "SYMBOLBITMAPNAME";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLBITMAPOVERRIDECOLOR= "SYMBOLBITMAPOVERRIDECOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLBITMAPSIZE		= "SYMBOLBITMAPSIZE";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLBITMAPTRANSPARENT = "SYMBOLBITMAPTRANSPARENT";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLCHARACTER			= "SYMBOLCHARACTER";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_BOLD			= "SYMBOLFONT_BOLD";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_ITALIC		= "SYMBOLFONT_ITALIC";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_STRIKETHROUGH= "SYMBOLFONT_STRIKETHROUGH";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_UNDERLINE	= "SYMBOLFONT_UNDERLINE";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_CHARSET		= "SYMBOLFONT_CHARSET";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_NAME			= "SYMBOLFONT_NAME";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_SIZE			= "SYMBOLFONT_SIZE";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONT_WEIGHT		= "SYMBOLFONT_WEIGHT";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTBACKCOLOR		= "SYMBOLFONTBACKCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTCOLOR			= "SYMBOLFONTCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTHALO			= "SYMBOLFONTHALO";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTOPAQUE		= "SYMBOLFONTOPAQUE";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTROTATION		= "SYMBOLFONTROTATION";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLFONTSHADOW		= "SYMBOLFONTSHADOW";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLVECTORCOLOR		= "SYMBOLVECTORCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_SYMBOLVECTORSIZE		= "SYMBOLVECTORSIZE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_BOLD			= "TEXTFONT_BOLD";
	/// <summary>
	/// The _ALT keys are second spellings of the same text font properties. Each pair names one
	/// setting under two keys.
	/// </summary>
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_BOLD_ALT		= "FONTBOLD";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_CHARSET		= "TEXTFONT_CHARSET";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_CHARSET_ALT	= "FONTCHARSET";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_ITALIC			= "TEXTFONT_ITALIC";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_ITALIC_ALT		= "FONTITALIC";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_NAME			= "TEXTFONT_NAME";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_NAME_ALT		= "FONTNAME";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_SIZE			= "TEXTFONT_SIZE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_SIZE_ALT		= "FONTSIZE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_STRIKETHROUGH	= "TEXTFONT_STRIKETHROUGH";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_STRIKETHROUGH_ALT = "FONTSTRIKETHROUGH";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_UNDERLINE		= "TEXTFONT_UNDERLINE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_UNDERLINE_ALT	= "FONTUNDERLINE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_WEIGHT			= "TEXTFONT_WEIGHT";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONT_WEIGHT_ALT		= "FONTWEIGHT";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTBACKCOLOR		= "TEXTFONTBACKCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTCOLOR			= "TEXTFONTCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTCOLOR_ALT		= "FONTCOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTROTATION		= "TEXTFONTROTATION";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTALLCAPS			= "TEXTFONTALLCAPS";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTDBLSPACE		= "TEXTFONTDBLSPACE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTHALO			= "TEXTFONTHALO";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTOPAQUE			= "TEXTFONTOPAQUE";
	public const string LEGACYMAPSETTINGS_STYLE_TEXTFONTSHADOW			= "TEXTFONTSHADOW";
	public const string LEGACYMAPSETTINGS_STYLE_LINECOLOR				= "LINECOLOR";
	public const string LEGACYMAPSETTINGS_STYLE_LINESTYLE				= "LINESTYLE";
	public const string LEGACYMAPSETTINGS_STYLE_LINEWIDTH				= "LINEWIDTH";

	/// <summary>
	/// Lower-case column name; match it exactly where column lookups are case-sensitive.
	/// </summary>
	public const string LARDATA_LATITUDE_COLUMN_NAME = "latitude";


    #endregion

    #region Constants for Branch-mapping

    /// <summary>
    /// The value ends with a trailing space, which is part of the text and must be kept in any
    /// comparison.
    /// </summary>
    public const string BRANCHMAPPINGDEFAULTDATA = "Sample Branch Deposit Data ";

	/// <summary>
	/// Database and table names for the sample branch data.
	/// </summary>
	public const string BRANCHMAPPINGDEFAULTDATABASE = "ObjectStore";

	public const string BRANCHMAPPINGDEFAULTDATATABLENAME = "map_branchdeposit";

	// The default style to display the branch points on the map, the style must exist in symbol.xml
	public const string BRANCHDEFAULTSTYLE = "Symbol (49,0,11,\"MapInfo Real Estate\",0,0)";

	// The default number of bank colors.
	public const int DEFAULTBANKCOLORCOUNT = 10;

	// The default maximum number of bank colors.
	public const int DEFAULTMAXBANKCOLORCOUNT = 20;

	// The default display color for the non selected branch points.
	public const string DEFAULDISPLAYRESTCOLOR = "255,128,128,128";

	//Default Color for Branch Radius display
	public const string DEFAULTRADIUSDISPLAYCOLOR = "255,0,0,255";

	//Default size for Branch points displayed when Radius display on
	public const double DEFAULTBRANCHPOINTSIZE = 14.0;

	//Default symbol code for branch point displayed when Radius display on
	public const short DEFAULTBRANCHPOINTCODE = 34;

	// The default display color for the selected branch points.
	public const string DEFAULDISPLAYCOLORRFORALL = "255,0,255,0";

	#endregion

	// Warning mssage caption
	public const string WARNING_MSG_CAPTION = "Warning";



	/// <summary>
	/// Kept as a single delimited string containing '|' and '~' separators. Anything that splits it
	/// depends on that exact layout, so edit entries without disturbing the delimiters.
	/// </summary>
	public const string SKIPTOTITLECASE = "msa|U~LANVARIOTeam|O";


	//Warning Message display when user tries to check parent node for Pie Chart
	public const string MSGPIECHARTNODECHECKED="The parent node will not be selected if any of its child node(s) are already added in Selected Data Layers list.";

	//Warning Message display Print Maps
	public const string WARNINGMESSAGE_PRINT="Warning – You have chosen to print a batch of maps. Please click OK to continue";

	//Warning Message display when user Exports Maps
	public const string WARNINGMESSAGE_EXPORT="Warning – You have chosen to export a batch of maps. Please click OK to continue";

	// Warning when user tries to clear the display in the Branch Location Map Radius section,before creating any Radius
	public const string BRANCHLOCATIONMAP_CIRCLEWARNING = "Need to create circles first to clear";

	/// <summary>
	/// The current and older branch layer names differ only by the final "es". Code handling both
	/// must check each name.
	/// </summary>
	public const string BRANCHLAYER = "Branches";
	/// <summary>
	/// Older branch layer name.
	/// </summary>
	public const string LEGACYBRANCHLAYER = "Branch";

	// Constants for premium Mapping Module
	// Text for Tree View node 
	public const string PREMIUMMAPPINGMODULE = "Premium Mapping Module";
	/// <summary>
	/// Tree node texts for the premium module entries.
	/// </summary>
	public const string PMM_BRANCHLOCATIONMAPS = "Location Maps";
	public const string PMM_ASSESSMENTAREAMAPS = "Assessment Area Maps";
	public const string PMM_GRIDATLASMAPS = "Grid Atlas Maps";
	public const string PMM_TIMEINTERVALMAPS = "Time Interval Maps";
	public const string PMM_TIMESCALEMAPS = "Time Scale Maps";
	/// <summary>
	/// Default date field for time scale maps.
	/// </summary>
	public const string PMMTIMESCALEMAPSDEFAULTFIELD = "ActionDate";

	public const string CHECKAUTOLABEL_MSG = "Please set the layer visibility true for Current settings: Auto label";



	// For grid atlas
	public const string GRIDVALUES = "A,B,C,D,E,F,G,H,I,J,K,L,M,N,O,P,Q,R,S,T,U,V,W,X,Y,Z";
	
	// Constant to set value of grid ruler width, in Grid Atlas Maps
	public const int GRID_RULER_WIDTH = 19;

	/// <summary>
	/// Point size for custom coordinate symbols; branch points use 14.0.
	/// </summary>
	public const double DEFAULTCUSTOMCOORDINATEPOINTSIZE = 12.0;

	//Default symbol code for customcoordinate point displayed 
	public const short DEFAULTCUSTOMCOORDINATEPOINTCODE = 35;

	//Default symbol color for customcoordinate point displayed 
	public const string DEFAULTCUSTOMCOORDINATESYMBOLCOLOR = "255,128,128,128";
	/// <summary>
	/// Fixed culture name, used where number and date text must not depend on the user's settings.
	/// </summary>
	public const string DEFAULTCURRENTCULTURE = "en-US";

	// Message to use when the Use Data Label link is not Enabled
	public const string DATALABEL_MSG = "Please click on Data Labels link to enable the selected data labels";


	/// <summary>
	/// Timeout value for branch mapping institution runs. Its unit is set by the code that uses it.
	/// </summary>
	public const int BranchMappingInstitutionExecution_Timeout = 700;
 
	// Validation message for the Dot Density value per dot
	public const string DOT_DENSITY_VALIDATION_MSG = "Please enter a value between 1 and 999.";

 
    // Legend position
    public const short PRINT_LEGEND_X=25;

	
	#region Constants for symbol windows
		// Symbol Type for Neighborhood data
	public const string NeighborhoodSymbolType = "Neighborhood Data"; 
			// Symbol Type for Branch To data
	public const string BranchTo= "Branch To..."; 
			// Symbol Type for Branch From data
	public const string BranchFrom = "Branch From..."; 
	# endregion

	# region Constants for Data Import
	// To reduce numberof magic strings
	public const string CONTEXT_MENU_CUT = "Cut";
			// To reduce numberof magic strings
	public const string CONTEXT_MENU_PASTE = "Paste";

    	// To reduce numberof magic strings
	public const string NEW_FOLDER_TEXT = "New Folder";

	// Any name is fine, as long as this isn't the name of the folder. 
	public const string TEMP_PRINT_LAYOUT_NAME = "CurrentPrintLayout";

	// Constant for Default Map Name from Workspace File
	public const string DEFAULT_MAP_NAME_FROM_WKFS_WORK_SPACE = "DefaultMapNameFromWorkspaceFile";

	// Constant for Default Map Alias from Workspace File
	public const string DEFAULT_MAP_ALIAS_FROM_WKFS_WORK_SPACE = "DefaultMapAliasFromWorkspaceFile";

	#endregion

	
	#region Constants for Print and export with copyrights image

	// Constant variable for dpi
	public const int MAP_PRINT_EXPORT_DPI = 300;

	// Constant variable for Space Between Legend
	public const int SPACE_BETWEEN_LEGEND = 8;

	// Constant variable for Map Title Height, need to plus PrintPageSetupDialogDPI in some height need add
	public const int MAP_TITLE_HEIGHT = 40;

	// Margin adjustment for chart item title. Avoid text cut off.
	public const int MAP_LEGEND_ITEM_CONTROL_MARGIN_ADJUSTMENT = 17;

	// Constant variable for adjust print page setup dialog dpi
	public const int PRINT_PAGE_SETUP_DIALOG_DPI = 100;
	#endregion
	}
}
