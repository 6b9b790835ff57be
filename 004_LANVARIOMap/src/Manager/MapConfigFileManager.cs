/*
 * Loads a user's map settings from an XML document into a MapControl, and writes edited settings
 * back into that document before storing it for the current user through SQLDBManager.
 * LoadConfigurationfile walks the document element's setting groups in a fixed order. Each private
 * Load method finds its element with a document-wide XPath search, checks the text, and assigns a
 * value or a new settings object on MapControl. The public Save methods go the other way: they
 * copy values from MapControl, or in places from ThemeManager's MapControl, into existing child
 * elements matched by name. SaveMapSettingsDocument then serialises the whole document to text and
 * hands it to the database. No Save method creates elements, so the document passed in must
 * already hold every element it updates, as a previously loaded one does.
 */
using System;
using System.Collections;
using System.Globalization;
using System.Xml;
using System.Reflection;
using System.IO;
using System.Text;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// Keeps the MapControl whose default properties are filled and read, plus a MapDataPath
    /// string. The XmlDocument itself is passed into each call and not kept, so one instance can
    /// load one document and later save another.
    /// </summary>
    public class MapConfigFileManager : IDisposable
    {
        
        #region Public Properties

        /// <summary>
        /// Path string supplied through the second constructor or set later. It starts as an empty
        /// string, not null.
        /// </summary>
        public string MapDataPath
        {
            get
            {
                return _mapDataPath;
            }
            set
            {
                _mapDataPath = value;
            }
        }
        private string _mapDataPath = string.Empty;

        /// <summary>
        /// Target of every Load method and of most Save methods, set once by either constructor. If
        /// a caller passes null, any later assignment through it throws NullReferenceException.
        /// </summary>
        MapControl MapControl
        {
            get;
            set;
        }
        #endregion

        #region CTor

        /// <summary>
        /// Leaves MapDataPath at its empty-string default.
        /// </summary>
        public MapConfigFileManager(MapControl map)
        {
            this.MapControl = map;
        }

        /// <summary>
        /// Same as the one-argument form, but it also stores mapDataPath. A null argument is stored
        /// as null and replaces the empty-string default.
        /// </summary>
        public MapConfigFileManager(MapControl map, string mapDataPath)
        {
            this.MapControl = map;
            MapDataPath = mapDataPath;
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Applies every known setting group from doc to MapControl. A null doc, or a document
        /// element without children, loads nothing and still returns true. Otherwise the Load
        /// methods run one after another, and the first one that throws stops the rest; settings
        /// applied before it stay applied. Any exception goes to the Enterprise Library policy
        /// named "ExceptionPolicy" and is then rethrown, so true comes back only when nothing
        /// threw.
        /// </summary>
        public bool LoadConfigurationfile(XmlDocument doc)
        {
            try
            {
                string mapDataPath = MapDataPath;
                if (this.MapControl != null)
                {
                    string controlPath = this.MapControl.MapDataPath;
                }

                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                if (doc != null)
                {
                     // DocumentElement is null for a document without a root element. The
                     // HasChildNodes check below then throws NullReferenceException inside the
                     // try, so it is logged and rethrown.
                     XmlElement elem = doc.DocumentElement;

                    if (elem.HasChildNodes) //Assert, we should always have an XML one node.
                    {
                        // Each loader searches the whole document with a //Name XPath, so only the
                        // first matching element anywhere in the document counts. When an element
                        // is missing, SelectSingleNode returns null and the InnerText access
                        // throws. The string each loader returns (the element name on rejection,
                        // null on success) is not used here.
                        LoadDefaultActiveMapTool(elem);
                        LoadDefaultZoomCenter(elem);
                        LoadDefaultTopBoundaryLayerName(elem);
                        LoadDefaultExportImageType(elem);
                        LoadIsDefaultLegendVisibile(elem);
                        LoadDefaultThematicDataElement(elem);
                        LoadDefaultBankTypeFilter(elem);
                        LoadDefaultDisplayedNumberInstitutions(elem);
                        LoadDefaultBranchLocationMappingRadiusInMiles(elem);
                        LoadDefaultNumberGridPanels(elem);
                        LoadIsGridPanelNumbersVisibile(elem);
                        LoadIsOutsideAssessmentTractsVisible(elem);
                        LoadDefaultAddressSearchZoomInMiles(elem);
                        LoadDefaultRangeThemeSettings(elem);
                        LoadDefaultRangeThemeColourList(elem);
                        LoadDefaultRangeThemeColourStartEnd(elem);
                        LoadDefaultOverlayThemeSettings(elem);
                        LoadDefaultOverlayThemeFillStyleList(elem);
                        LoadDefaultPieChartColourList(elem);
                        LoadDefaultPieChartSettings(elem);
                        LoadDefaultDotDensitySettings(elem);
                        LoadDefaultOutlineStyle(elem);
                        LoadDefaultBankBranchColourList(elem);
                        LoadDefaultUserDefinedFeaturesStyle(elem);
                        LoadDefaultPrintLayoutSettings(elem);
                        LoadDefaultBranchLocationMappingBufferStyle(elem);
                        LoadDefaultBranchLocationMappingBankStyle(elem);
                        LoadDefaultGridBorderStyle(elem);
                        LoadDefaultTimeScaleMappingSymbolStyle(elem);
                        LoadDefaultCustCoordSymbolStyle(elem);
                        LoadDefaultRightClickLayerControlProtectedMapLayerList(elem);
                        LoadDefaultDataLabelSettings(elem);
                        LoadDefaultOverlayThemeForegroundColourList(elem); 
                    }
                }
            }
            catch (Exception ex)
            {
                // Routes the exception through the configured "ExceptionPolicy" before rethrowing.
                // The bare throw keeps the original stack trace for the caller.
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                throw;
            }
            return true;
        }
        #endregion


        #region Utilities
        /// <summary>
        /// Reports whether val parses as a Double under the given NumberStyles and the current
        /// thread culture. With NumberStyles.Integer, " 42" and "-7" pass, while "4.2" and "1,000"
        /// fail, because Integer allows only surrounding whitespace and a leading sign. With
        /// NumberStyles.Float, "4.2" passes where the culture's decimal separator is a period. The
        /// parse target is a Double, so a digit string too large for an int still passes. Null or
        /// empty text gives false.
        /// </summary>
        public bool isNumeric(string val, NumberStyles NumberStyle) 
        {
            try
            {
                Microsoft.Practices.EnterpriseLibrary.Logging.Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                Double Result;

                // The parsed value is discarded; callers convert the text again with Convert or
                // Parse.
                return Double.TryParse(val, NumberStyle, CultureInfo.CurrentCulture, out Result);
            }
            catch (Exception ex)
            {
                Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
            // Reached only after the policy has handled an exception from the logging or parse
            // call. The exception is not rethrown, and the text counts as non-numeric.
            return false;
        }
        #endregion
        #region Local Methods Load

        /// <summary>
        /// Loads the default active tool name. An empty element leaves MapControl's value unchanged
        /// and returns the element name as a rejection marker. Non-empty text is assigned exactly
        /// as written.
        /// </summary>
        private string LoadDefaultActiveMapTool(XmlElement root)
        {
            string Result = null;

            // With no DefaultActiveMapTool element anywhere, SelectSingleNode returns null and
            // this line throws NullReferenceException, which ends the whole load in
            // LoadConfigurationfile.
            string item1 = root.SelectSingleNode("//DefaultActiveMapTool").InnerText;


            if (item1 == null)
            {
                Result = "DefaultActiveMapTool";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0)
                {
                    Result = "DefaultActiveMapTool";
                }
                else
                {
                    MapControl.DefaultActiveMapTool = item1;

                }
            }

            // Runs on every path, so ThemeManager's saved tool is set even to an empty string when
            // MapControl's default was left alone.
            ThemeManager.Instance.DefaultSavedActiveTool = item1;

            return Result;
        }


        /// <summary>
        /// Same pattern for the top boundary layer name: empty text is skipped and reported by
        /// name, and anything else is stored as given.
        /// </summary>
        private string LoadDefaultTopBoundaryLayerName(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultTopBoundaryLayerName").InnerText;


            if (item1 == null)
            {
                Result = "DefaultTopBoundaryLayerName";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0)
                {
                    Result = "DefaultTopBoundaryLayerName";
                }
                else
                {
                    MapControl.DefaultTopBoundaryLayerName = item1;

                }
            }


            return Result;
        }

        /// <summary>
        /// Reads Zoom, Longitude and Latitude under the first DefaultZoomCenter element. If any of
        /// the three is empty, the whole group is rejected and MapControl keeps its previous
        /// DefaultZoomCenter.
        /// </summary>
        private string LoadDefaultZoomCenter(XmlElement root)
        {
            string Result = null;

            // The three child lookups below are relative to this node, so they must be direct
            // children of it. If this element or one of those children is missing, a null result
            // makes the InnerText access throw NullReferenceException.
            XmlNode rootElement = root.SelectSingleNode("//DefaultZoomCenter");

            string item1 = rootElement.SelectSingleNode("Zoom").InnerText;
            string item2 = rootElement.SelectSingleNode("Longitude").InnerText;
            string item3 = rootElement.SelectSingleNode("Latitude").InnerText;


            if (item1 == null || item2 == null || item3 == null)
            {
                Result = "DefaultZoomCenter";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0)
                {
                    Result = "DefaultZoomCenter";
                }
                else
                {
                    MapControl.DefaultZoomCenter = new MapControl.DefaultZoomCenterInfo() { Zoom = Convert.ToDouble(item1), Longitude = Convert.ToDouble(item2), Latitude = Convert.ToDouble(item3) };

                }
            }


            return Result;
        }

        /// <summary>
        /// Stores the export image type string exactly as written. This method checks only that it
        /// is non-empty, not that it names any particular format.
        /// </summary>
        private string LoadDefaultExportImageType(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultExportImageType").InnerText;

            if (item1 == null)
            {
                Result = "DefaultExportImageType";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0)
                {
                    Result = "DefaultExportImageType";
                }
                else
                {
                    MapControl.DefaultExportImageType = item1;

                }
            }
            return Result;
        }

        /// <summary>
        /// Loads legend visibility. Convert.ToBoolean accepts only "True" or "False", ignoring case
        /// and surrounding whitespace, so "true" gives true. Text such as "1" or "yes" throws
        /// FormatException inside the else-if and aborts the load.
        /// </summary>
        private string LoadIsDefaultLegendVisibile(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//IsDefaultLegendVisibile").InnerText;

            if (item1 == null)
            {
                Result = "IsDefaultLegendVisibile";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "IsDefaultLegendVisibile";
                }
                else if (Convert.ToBoolean(item1) == false && Convert.ToBoolean(item1) == true)
                {
                    Result = "IsDefaultLegendVisibile";
                }
                else
                {
                    MapControl.IsDefaultLegendVisibile = Convert.ToBoolean(item1);

                }
            }
            return Result;
        }

        /// <summary>
        /// Handles two separate elements, DefaultThematicDataElement and
        /// DefaultThematicDataElementSource, each assigned on its own, so one may be stored while
        /// the other is rejected. Result keeps the name of the later rejected element; when both
        /// are empty, the source element's name is returned.
        /// </summary>
        private string LoadDefaultThematicDataElement(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultThematicDataElement").InnerText;

            if (item1 == null)
            {
                Result = "DefaultThematicDataElement";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "DefaultThematicDataElement";
                }
                else
                {
                    MapControl.DefaultThematicDataElement = item1;

                }
            }

            string item2 = root.SelectSingleNode("//DefaultThematicDataElementSource").InnerText;

            if (item2 == null)
            {
                Result = "DefaultThematicDataElementSource";
            }
            else
            {
                //assert strings not empty
                if (item2.Length == 0)
                {
                    Result = "DefaultThematicDataElementSource";
                }
                else
                {
                    MapControl.DefaultThematicDataElementSource = item2;

                }
            }
            return Result;
        }

        /// <summary>
        /// Stores the bank type filter text unchanged; emptiness is the only check made.
        /// </summary>
        private string LoadDefaultBankTypeFilter(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultBankTypeFilter").InnerText;

            if (item1 == null)
            {
                Result = "DefaultBankTypeFilter";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "DefaultBankTypeFilter";
                }
                else
                {
                    MapControl.DefaultBankTypeFilter = item1;

                }
            }
            return Result;
        }

        /// <summary>
        /// Requires text that passes isNumeric with NumberStyles.Integer before converting. "25"
        /// stores 25, while "25.5" is rejected and MapControl keeps its value. Because isNumeric
        /// parses into a Double, "5000000000" passes the check, and Convert.ToInt32 then throws
        /// OverflowException, which reaches the catch in LoadConfigurationfile.
        /// </summary>
        private string LoadDefaultDisplayedNumberInstitutions(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultDisplayedNumberInstitutions").InnerText;

            if (item1 == null)
            {
                Result = "DefaultDisplayedNumberInstitutions";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "DefaultDisplayedNumberInstitutions";
                }
                else
                {
                    if (isNumeric(item1, NumberStyles.Integer) == false)
                    {
                        Result = "DefaultDisplayedNumberInstitutions";
                    }
                    else
                    {
                        MapControl.DefaultDisplayedNumberInstitutions = Convert.ToInt32(item1);
                    }

                }
            }
            return Result;
        }

        /// <summary>
        /// The radius goes through the integer check but is stored with double.Parse. "3" becomes
        /// 3.0, while "2.5" is rejected by the check, so only whole-number text reaches the
        /// property.
        /// </summary>
        private string LoadDefaultBranchLocationMappingRadiusInMiles(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultBranchLocationMappingRadiusInMiles").InnerText;

            if (item1 == null)
            {
                Result = "DefaultBranchLocationMappingRadiusInMiles";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "DefaultBranchLocationMappingRadiusInMiles";
                }
                else
                {
                    if (isNumeric(item1, NumberStyles.Integer) == false)
                    {
                        Result = "DefaultBranchLocationMappingRadiusInMiles";
                    }
                    else
                    {
                        MapControl.DefaultBranchLocationMappingRadiusInMiles = double.Parse(item1);
                    }

                }
            }
            return Result;
        }

        /// <summary>
        /// Uses the same integer rule as the institution count: "4" stores 4, and "four" or "4.0"
        /// is rejected and reported by element name.
        /// </summary>
        private string LoadDefaultNumberGridPanels(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultNumberGridPanels").InnerText;

            if (item1 == null)
            {
                Result = "DefaultNumberGridPanels";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "DefaultNumberGridPanels";
                }
                else
                {
                    if (isNumeric(item1, NumberStyles.Integer) == false)
                    {
                        Result = "DefaultNumberGridPanels";
                    }
                    else
                    {
                        MapControl.DefaultNumberGridPanels = Convert.ToInt32(item1);
                    }

                }
            }
            return Result;
        }

        /// <summary>
        /// Grid panel number visibility, parsed like the legend flag. SaveGridAtlasSettings writes
        /// this value back with bool.ToString, and its "True"/"False" form reads back here.
        /// </summary>
        private string LoadIsGridPanelNumbersVisibile(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//IsGridPanelNumbersVisibile").InnerText;

            if (item1 == null)
            {
                Result = "IsGridPanelNumbersVisibile";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "IsGridPanelNumbersVisibile";
                }
                else if (Convert.ToBoolean(item1) == false && Convert.ToBoolean(item1) == true)
                {
                    Result = "IsGridPanelNumbersVisibile";
                }
                else
                {

                    MapControl.IsGridPanelNumbersVisibile = Convert.ToBoolean(item1);

                }

            }
            return Result;
        }

        /// <summary>
        /// Outside-assessment-tract visibility follows the same Boolean rules: text other than a
        /// Boolean string throws FormatException from Convert.ToBoolean.
        /// </summary>
        private string LoadIsOutsideAssessmentTractsVisible(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//IsOutsideAssessmentTractsVisible").InnerText;

            if (item1 == null)
            {
                Result = "IsOutsideAssessmentTractsVisible";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0)
                {
                    Result = "IsOutsideAssessmentTractsVisible";
                }
                else if (Convert.ToBoolean(item1) == false && Convert.ToBoolean(item1) == true)
                {
                    Result = "IsOutsideAssessmentTractsVisible";
                }
                else
                {

                    MapControl.IsOutsideAssessmentTractsVisible = Convert.ToBoolean(item1);

                }

            }
            return Result;
        }

        /// <summary>
        /// Address search zoom uses the integer check and then Convert.ToInt32. " 10 " passes,
        /// because whitespace is allowed, and stores 10.
        /// </summary>
        private string LoadDefaultAddressSearchZoomInMiles(XmlElement root)
        {
            string Result = null;

            string item1 = root.SelectSingleNode("//DefaultAddressSearchZoomInMiles").InnerText;

            if (item1 == null)
            {
                Result = "DefaultAddressSearchZoomInMiles";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0)
                {
                    Result = "DefaultAddressSearchZoomInMiles";
                }
                else
                {
                    if (isNumeric(item1, NumberStyles.Integer) == false)
                    {
                        Result = "DefaultAddressSearchZoomInMiles";
                    }
                    else
                    {
                        //A valid integer ...
                        MapControl.DefaultAddressSearchZoomInMiles = Convert.ToInt32(item1);
                    }

                }
            }
            return Result;
        }

        private string LoadDefaultRangeThemeSettings(XmlElement root)
        {
            string Result = null;

            // Child names below are looked up relative to this node, so Method, NumberOfRanges and
            // the others must be direct children of DefaultRangeThemeSettings.
            XmlNode rootDefaultRangeThemeSettings = root.SelectSingleNode("//DefaultRangeThemeSettings");

            string item1 = rootDefaultRangeThemeSettings.SelectSingleNode("Method").InnerText;
            string item2 = rootDefaultRangeThemeSettings.SelectSingleNode("NumberOfRanges").InnerText;
            string item3 = rootDefaultRangeThemeSettings.SelectSingleNode("AllowEmptyRanges").InnerText;
            string item4 = rootDefaultRangeThemeSettings.SelectSingleNode("RoundRangeValues").InnerText;
            string item5 = rootDefaultRangeThemeSettings.SelectSingleNode("RoundBy").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultRangeThemeSettings";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultRangeThemeSettings";
                }
                else if (Convert.ToBoolean(item3) == false && Convert.ToBoolean(item3) == true)
                {
                    Result = "DefaultRangeThemeSettings";
                }
                else if (Convert.ToBoolean(item4) == false && Convert.ToBoolean(item4) == true)
                {
                    Result = "DefaultRangeThemeSettings";
                }
                else
                {
                    MapControl.DefaultRangeThemeSettings = new MapControl.DefaultRangeThemeSettingsInfo() { Method = item1, NumberOfRanges = Convert.ToInt32(item2), AllowEmptyRanges = Convert.ToBoolean(item3), RoundRangeValues = Convert.ToBoolean(item4), RoundBy = Convert.ToDouble(item5) };

                }
            }
            return Result;
        }

        /// <summary>
        /// Copies the four numbered fill colours and the "other" colour as raw text. The new object
        /// replaces MapControl's list as a whole, so a single empty field leaves all five old
        /// colours in place.
        /// </summary>
        private string LoadDefaultRangeThemeColourList(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultRangeThemeColourList = root.SelectSingleNode("//DefaultRangeThemeColourList");

            string item1 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor1").InnerText;
            string item2 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor2").InnerText;
            string item3 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor3").InnerText;
            string item4 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor4").InnerText;
            string item5 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColorOther").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultRangeThemeColourList";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultRangeThemeColourList";
                }
                else
                {
                    MapControl.DefaultRangeThemeColourList = new MapControl.DefaultRangeThemeColourListInfo() { FillColor1 = item1, FillColor2 = item2, FillColor3 = item3, FillColor4 = item4, FillColorOther = item5 };

                }
            }


            return Result;
        }

        /// <summary>
        /// Writes MapControl's range theme colours into the matching children of the first
        /// DefaultRangeThemeColourList element, then persists the document. Children with other
        /// names are left alone, and a missing child is not added. The document is saved even when
        /// the root has no children or the colour list is null; it then goes out unchanged. Result
        /// is never assigned, so the method returns null.
        /// </summary>
        public string SaveDefaultRangeThemeColourList(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes && MapControl.DefaultRangeThemeColourList != null)
            {
                // A missing DefaultRangeThemeColourList element makes SelectSingleNode return
                // null, and this loop throws NullReferenceException. There is no try here, so the
                // exception reaches the caller.
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultRangeThemeColourList").ChildNodes)
                {
                    if (rootElement2.Name == "FillColor1")
                        rootElement2.InnerText = MapControl.DefaultRangeThemeColourList.FillColor1;

                    if (rootElement2.Name == "FillColor2")
                        rootElement2.InnerText = MapControl.DefaultRangeThemeColourList.FillColor2;

                    if (rootElement2.Name == "FillColor3")
                        rootElement2.InnerText = MapControl.DefaultRangeThemeColourList.FillColor3;

                    if (rootElement2.Name == "FillColor4")
                        rootElement2.InnerText = MapControl.DefaultRangeThemeColourList.FillColor4;

                    if (rootElement2.Name == "FillColorOther")
                        rootElement2.InnerText = MapControl.DefaultRangeThemeColourList.FillColorOther;

                }
            }

            SaveMapSettingsDocument(doc);
            return Result;
        }

        /// <summary>
        /// Loads the overlay foreground colours from DefaultOverlayThemeForegroundColourList, using
        /// the same five child names and the same emptiness rule as the range theme colour list.
        /// </summary>
        private string LoadDefaultOverlayThemeForegroundColourList(XmlElement root)
        {
            string Result = null;
            XmlNode rootDefaultRangeThemeColourList = root.SelectSingleNode("//DefaultOverlayThemeForegroundColourList");
            
            string item1 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor1").InnerText;
            string item2 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor2").InnerText;
            string item3 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor3").InnerText;
            string item4 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColor4").InnerText;
            string item5 = rootDefaultRangeThemeColourList.SelectSingleNode("FillColorOther").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultOverlayThemeForegroundColourList";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultOverlayThemeForegroundColourList";
                }
                else
                {
                    MapControl.DefaultOverlayThemeForegroundColourList = new MapControl.DefaultOverlayThemeForegroundColourListInfo() { FillColor1 = item1, FillColor2 = item2, FillColor3 = item3, FillColor4 = item4, FillColorOther = item5 };

                }
            }

            return Result;
        }
        /// <summary>
        /// Mirror of SaveDefaultRangeThemeColourList for the overlay foreground colours.
        /// SaveDefaultOverlayThemeFillStyleList writes the same children, so either call stores
        /// them.
        /// </summary>
        public string SaveDefaultOverlayThemeForegroundColourList(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes && MapControl.DefaultOverlayThemeForegroundColourList != null)
            {
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultOverlayThemeForegroundColourList").ChildNodes)
               {
                    if (rootElement2.Name == "FillColor1")
                        rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor1;

                    if (rootElement2.Name == "FillColor2")
                        rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor2;

                    if (rootElement2.Name == "FillColor3")
                        rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor3;

                    if (rootElement2.Name == "FillColor4")
                        rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor4;

                    if (rootElement2.Name == "FillColorOther")
                        rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColorOther;

                }
            }
            SaveMapSettingsDocument(doc);
            return Result;
        }

        /// <summary>
        /// Takes the start and end fill colours as text. Both must be non-empty, or the existing
        /// pair on MapControl is kept.
        /// </summary>
        private string LoadDefaultRangeThemeColourStartEnd(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultRangeThemeColourStartEnd = root.SelectSingleNode("//DefaultRangeThemeColourStartEnd");

            string item1 = rootDefaultRangeThemeColourStartEnd.SelectSingleNode("FillColorStart").InnerText;
            string item2 = rootDefaultRangeThemeColourStartEnd.SelectSingleNode("FillColorEnd").InnerText;

            if (item1 == null || item2 == null)
            {
                Result = "DefaultRangeThemeColourStartEnd";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0)
                {
                    Result = "DefaultRangeThemeColourStartEnd";
                }
                else
                {
                    MapControl.DefaultRangeThemeColourStartEnd = new MapControl.DefaultRangeThemeColourStartEndInfo() { FillColorStart = item1, FillColorEnd = item2 };

                }
            }


            return Result;
        }

        /// <summary>
        /// Overlay theme settings use the same five fields and conversions as the range theme
        /// settings and produce a DefaultOverlayThemeSettingsInfo. A non-Boolean flag or a
        /// non-integer NumberOfRanges throws FormatException.
        /// </summary>
        private string LoadDefaultOverlayThemeSettings(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultOverlayThemeSettings = root.SelectSingleNode("//DefaultOverlayThemeSettings");

            string item1 = rootDefaultOverlayThemeSettings.SelectSingleNode("Method").InnerText;
            string item2 = rootDefaultOverlayThemeSettings.SelectSingleNode("NumberOfRanges").InnerText;
            string item3 = rootDefaultOverlayThemeSettings.SelectSingleNode("AllowEmptyRanges").InnerText;
            string item4 = rootDefaultOverlayThemeSettings.SelectSingleNode("RoundRangeValues").InnerText;
            string item5 = rootDefaultOverlayThemeSettings.SelectSingleNode("RoundBy").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultOverlayThemeSettings";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultOverlayThemeSettings";
                }
                else if (Convert.ToBoolean(item3) == false && Convert.ToBoolean(item3) == true)
                {
                    Result = "DefaultOverlayThemeSettings";
                }
                else if (Convert.ToBoolean(item4) == false && Convert.ToBoolean(item4) == true)
                {
                    Result = "DefaultOverlayThemeSettings";
                }
                else
                {
                    MapControl.DefaultOverlayThemeSettings = new MapControl.DefaultOverlayThemeSettingsInfo() { Method = item1, NumberOfRanges = Convert.ToInt32(item2), AllowEmptyRanges = Convert.ToBoolean(item3), RoundRangeValues = Convert.ToBoolean(item4), RoundBy = Convert.ToDouble(item5) };

                }
            }
            return Result;
        }

        /// <summary>
        /// Reads five fill style codes and stores them as ints through Convert.ToInt32. "3" gives
        /// 3, while text that is not an integer throws FormatException at the conversion and aborts
        /// the load.
        /// </summary>
        private string LoadDefaultOverlayThemeFillStyleList(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultOverlayThemeFillStyleList = root.SelectSingleNode("//DefaultOverlayThemeFillStyleList");

            string item1 = rootDefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle1").InnerText;
            string item2 = rootDefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle2").InnerText;
            string item3 = rootDefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle3").InnerText;
            string item4 = rootDefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyle4").InnerText;
            string item5 = rootDefaultOverlayThemeFillStyleList.SelectSingleNode("FillStyleOther").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultOverlayThemeFillStyleList";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultOverlayThemeFillStyleList";
                }
                else if ((isNumeric(item1, NumberStyles.Integer) == false) && (isNumeric(item2, NumberStyles.Integer) == false)  && (isNumeric(item3, NumberStyles.Integer) == false) && (isNumeric(item4, NumberStyles.Integer) == false) && (isNumeric(item5, NumberStyles.Integer) == false))
                {
                    Result = "DefaultOverlayThemeFillStyleList";
                }
                else
                {
                    MapControl.DefaultOverlayThemeFillStyleList = new MapControl.DefaultOverlayThemeFillStyleListInfo() { FillStyle1 = Convert.ToInt32(item1), FillStyle2 = Convert.ToInt32(item2), FillStyle3 = Convert.ToInt32(item3), FillStyle4 = Convert.ToInt32(item4), FillStyleOther = Convert.ToInt32(item5) };

                }
            }
            return Result;
        }

        /// <summary>
        /// Writes the overlay fill styles as int text (3 becomes "3") and the overlay foreground
        /// colours. Each group is written only when its MapControl object is non-null. The document
        /// is saved afterwards whether or not either group was written.
        /// </summary>
        public string SaveDefaultOverlayThemeFillStyleList(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                if (MapControl.DefaultOverlayThemeFillStyleList != null)
                {
                    foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultOverlayThemeFillStyleList").ChildNodes)
                    {
                        if (rootElement2.Name == "FillStyle1")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeFillStyleList.FillStyle1.ToString();

                        if (rootElement2.Name == "FillStyle2")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeFillStyleList.FillStyle2.ToString();

                        if (rootElement2.Name == "FillStyle3")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeFillStyleList.FillStyle3.ToString();

                        if (rootElement2.Name == "FillStyle4")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeFillStyleList.FillStyle4.ToString();

                        if (rootElement2.Name == "FillStyleOther")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeFillStyleList.FillStyleOther.ToString();

                    }
                }

                // Rewrites the same foreground colour children that
                // SaveDefaultOverlayThemeForegroundColourList handles, so one save of the overlay
                // dialog also keeps the colours in step.
                if (MapControl.DefaultOverlayThemeForegroundColourList != null)
                {
                    foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultOverlayThemeForegroundColourList").ChildNodes)
                    {
                        if (rootElement2.Name == "FillColor1")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor1;

                        if (rootElement2.Name == "FillColor2")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor2;

                        if (rootElement2.Name == "FillColor3")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor3;

                        if (rootElement2.Name == "FillColor4")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColor4;

                        if (rootElement2.Name == "FillColorOther")
                            rootElement2.InnerText = MapControl.DefaultOverlayThemeForegroundColourList.FillColorOther;

                    }
                }
            }
            SaveMapSettingsDocument(doc);
            return Result;
        }

        /// <summary>
        /// Pie chart colours: six numbered fill colours, all required to be non-empty and stored as
        /// text.
        /// </summary>
        private string LoadDefaultPieChartColourList(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultPieChartColourList = root.SelectSingleNode("//DefaultPieChartColourList");

            string item1 = rootDefaultPieChartColourList.SelectSingleNode("FillColor1").InnerText;
            string item2 = rootDefaultPieChartColourList.SelectSingleNode("FillColor2").InnerText;
            string item3 = rootDefaultPieChartColourList.SelectSingleNode("FillColor3").InnerText;
            string item4 = rootDefaultPieChartColourList.SelectSingleNode("FillColor4").InnerText;
            string item5 = rootDefaultPieChartColourList.SelectSingleNode("FillColor5").InnerText;
            string item6 = rootDefaultPieChartColourList.SelectSingleNode("FillColor6").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null || item6 == null)
            {
                Result = "DefaultPieChartColourList";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0 || item6.Length == 0)
                {
                    Result = "DefaultPieChartColourList";
                }
                else
                {
                    MapControl.DefaultPieChartColourList = new MapControl.DefaultPieChartColourListInfo() { FillColor1 = item1, FillColor2 = item2, FillColor3 = item3, FillColor4 = item4, FillColor5 = item5, FillColor6 = item6};

                }
            }

            return Result;
        }

        private string LoadDefaultPieChartSettings(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultPieChartSettings = root.SelectSingleNode("//DefaultPieChartSettings");
            string item1 = rootDefaultPieChartSettings.SelectSingleNode("Diameter").InnerText;
            string item2 = rootDefaultPieChartSettings.SelectSingleNode("Graduated").InnerText;
            string item3 = rootDefaultPieChartSettings.SelectSingleNode("HalfPie").InnerText;
            string item4 = rootDefaultPieChartSettings.SelectSingleNode("ReApplyPieOnZoomChange").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null)
            {
                Result = "DefaultPieChartSettings";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0)
                {
                    Result = "DefaultPieChartSettings";
                }
                else if (Convert.ToBoolean(item2) == false && Convert.ToBoolean(item2) == true)
                {
                    Result = "DefaultPieChartSettings";
                }
                else if (Convert.ToBoolean(item3) == false && Convert.ToBoolean(item3) == true)
                {
                    Result = "DefaultPieChartSettings";
                }
                else if (Convert.ToBoolean(item4) == false && Convert.ToBoolean(item4) == true)
                {
                    Result = "DefaultPieChartSettings";
                }
                else
                {
                    MapControl.DefaultPieChartSettings = new MapControl.DefaultPieChartSettingsInfo() { Diameter = Convert.ToDouble(item1), Graduated = Convert.ToBoolean(item2), HalfPie = Convert.ToBoolean(item3), ReApplyPieOnZoomChange = Convert.ToBoolean(item4) };

                }
            }

            return Result;
        }

        /// <summary>
        /// Writes Diameter with double.ToString and the flags as "True"/"False", forms that Convert
        /// reads back on load under the same culture. Unlike the colour-list saves, this one calls
        /// SaveMapSettingsDocument only when the root has children. Returns null.
        /// </summary>
        public string SaveDefaultPieChartSettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                XmlNode rootElement = root.SelectSingleNode("//DefaultPieChartSettings");

                // rootElement is dereferenced only when settings exist, so a missing
                // DefaultPieChartSettings element throws only in that case. With null settings,
                // the document is still saved unchanged.
                if (MapControl.DefaultPieChartSettings != null)
                {
                    foreach (XmlNode rootElement2 in rootElement.ChildNodes)
                    {

                        if (rootElement2.Name == "Diameter")
                            rootElement2.InnerText = MapControl.DefaultPieChartSettings.Diameter.ToString();

                        if (rootElement2.Name == "Graduated")
                            rootElement2.InnerText = MapControl.DefaultPieChartSettings.Graduated.ToString();

                        if (rootElement2.Name == "HalfPie")
                            rootElement2.InnerText = MapControl.DefaultPieChartSettings.HalfPie.ToString();

                        if (rootElement2.Name == "ReApplyPieOnZoomChange")
                            rootElement2.InnerText = MapControl.DefaultPieChartSettings.ReApplyPieOnZoomChange.ToString();


                    }
                }

                SaveMapSettingsDocument(doc);


            }
            return Result;
        }

        /// <summary>
        /// Dot density: MaxDots is converted to int, and DotSize and DotColor are kept as text. All
        /// three must be non-empty.
        /// </summary>
        private string LoadDefaultDotDensitySettings(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultDotDensitySettings = root.SelectSingleNode("//DefaultDotDensitySettings");

            string item1 = rootDefaultDotDensitySettings.SelectSingleNode("MaxDots").InnerText;
            string item2 = rootDefaultDotDensitySettings.SelectSingleNode("DotSize").InnerText;
            string item3 = rootDefaultDotDensitySettings.SelectSingleNode("DotColor").InnerText;


            if (item1 == null || item2 == null || item3 == null)
            {
                Result = "DefaultDotDensitySettings";
            }
            else
            {
                //assert strings not empty

                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0)
                {
                    Result = "DefaultDotDensitySettings";
                }
                else
                {
                    MapControl.DefaultDotDensitySettings = new MapControl.DefaultDotDensitySettingsInfo() { MaxDots = Convert.ToInt32(item1), DotSize = item2, DotColor = item3 };

                }
            }

            return Result;
        }

        /// <summary>
        /// Same shape as SaveDefaultPieChartSettings: MaxDots is written with int.ToString, the two
        /// text fields are copied as they are, and the save happens only when the root has
        /// children.
        /// </summary>
        public string SaveDefaultDotDensitySettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                XmlNode rootElement = root.SelectSingleNode("//DefaultDotDensitySettings");

                if (MapControl.DefaultDotDensitySettings != null)
                {
                    foreach (XmlNode rootElement2 in rootElement.ChildNodes)
                    {

                        if (rootElement2.Name == "MaxDots")
                            rootElement2.InnerText = MapControl.DefaultDotDensitySettings.MaxDots.ToString();

                        if (rootElement2.Name == "DotSize")
                            rootElement2.InnerText = MapControl.DefaultDotDensitySettings.DotSize;

                        if (rootElement2.Name == "DotColor")
                            rootElement2.InnerText = MapControl.DefaultDotDensitySettings.DotColor;
                    }
                }
                SaveMapSettingsDocument(doc);

            }
            return Result;
        }

        /// <summary>
        /// Serialises doc and stores it as the current user's settings. Decoding as ASCII turns any
        /// byte above 127 into '?', including each byte of a byte-order mark and of any non-ASCII
        /// character. Leading question marks are then trimmed, and the string is passed to
        /// SQLDBManager.SaveUsersSettings. If serialisation fails, the policy handles the exception
        /// without rethrowing it, the string stays empty and nothing is stored.
        /// </summary>
        public void SaveMapSettingsDocument(XmlDocument doc)
        {
            string strHistory = string.Empty;


            using (MemoryStream xmlStream = new MemoryStream())
            {


                try
                {
                    // The writer's encoding follows the document's XML declaration when there is
                    // one; without one, XmlDocument writes UTF-8.
                    doc.Save(xmlStream);


                    // read bytes from memory stream                    
                    Byte[] xmlData = new Byte[xmlStream.Length];
                    // Saving leaves Position at the end of the stream, so it is rewound before the
                    // bytes are read back.
                    xmlStream.Position = 0;
                    xmlStream.Read(xmlData, 0, ((int)(xmlStream.Length)));

                    //get string from memory
                    strHistory = Encoding.ASCII.GetString(xmlData);
                }
                catch (Exception ex)
                {
                    // Handled here and not rethrown, so a Save method that calls this returns
                    // normally even when nothing reached the database.
                    Microsoft.Practices.EnterpriseLibrary.ExceptionHandling.ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
                }
                finally
                {
                    // Release memory
                    if (xmlStream != null)
                    {
                        xmlStream.Flush();
                        xmlStream.Close();
                    }
                }
            }

            // An empty string means serialisation failed above; in that case no database call is
            // made.
            if (string.IsNullOrEmpty(strHistory) == false)
            {
                //remove the leading ? characters from the text
                if (strHistory.StartsWith("?")) 
                {
                    // TrimStart drops every leading '?'. For example, "???<?xml ..." becomes
                    // "<?xml ...".
                    strHistory = strHistory.TrimStart(new char[] {'?'});
                }
                // MapState.CurrentUser.Id is read at save time, so the settings are stored for
                // whichever user is current when a Save method runs.
                SQLDBManager.Instance.SaveUsersSettings(strHistory, LANVARIO.Map.Entities.MapState.CurrentUser.Id, "PTL", string.Empty, 0);
            }

        }

        /// <summary>
        /// Copies the branch location buffer style (line, fill and transparency fields) and the
        /// bank symbol style into their elements, then saves. Both style objects on MapControl must
        /// be non-null, as they are after a successful load; otherwise the first matching child
        /// throws NullReferenceException. Returns null.
        /// </summary>
        public string SaveBranchLocationSettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                // Matching is by exact, case-sensitive Name, so a child spelled differently, such
                // as linecolor, is left untouched.
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultBranchLocationMappingBufferStyle").ChildNodes)
                {

                    if (rootElement2.Name == "LineColor")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.LineColor;

                    if (rootElement2.Name == "LineWidth")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.LineWidth.ToString();

                    if (rootElement2.Name == "LineStyle")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.LineStyle.ToString();

                    if (rootElement2.Name == "FillColor")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.FillColor.ToString();

                    if (rootElement2.Name == "FillStyle")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.FillStyle.ToString();

                    if (rootElement2.Name == "Transparency")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBufferStyle.Transparency.ToString();

                }

                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultBranchLocationMappingBankStyle").ChildNodes)
                {

                    if (rootElement2.Name == "FontName")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBankStyle.FontName;

                    if (rootElement2.Name == "FontCode")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBankStyle.FontCode;

                    if (rootElement2.Name == "FontSize")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBankStyle.FontSize;

                    if (rootElement2.Name == "FontForeColor")
                        rootElement2.InnerText = MapControl.DefaultBranchLocationMappingBankStyle.FontForeColor;

                }
                SaveMapSettingsDocument(doc);
            }
            return Result;
        }

        /// <summary>
        /// Writes the four time-scale symbol font fields and saves.
        /// DefaultTimeScaleMappingSymbolStyle must be non-null, as it is after a load.
        /// </summary>
        public string SaveTimeScaleSettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;


            if (root.HasChildNodes)
            {
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultTimeScaleMappingSymbolStyle").ChildNodes)
                {

                    if (rootElement2.Name == "FontName")
                        rootElement2.InnerText = MapControl.DefaultTimeScaleMappingSymbolStyle.FontName;

                    if (rootElement2.Name == "FontCode")
                        rootElement2.InnerText = MapControl.DefaultTimeScaleMappingSymbolStyle.FontCode;

                    if (rootElement2.Name == "FontSize")
                        rootElement2.InnerText = MapControl.DefaultTimeScaleMappingSymbolStyle.FontSize;

                    if (rootElement2.Name == "FontForeColor")
                        rootElement2.InnerText = MapControl.DefaultTimeScaleMappingSymbolStyle.FontForeColor;

                }
                SaveMapSettingsDocument(doc);

            }
            return Result;
        }

        /// <summary>
        /// Writes the seven grid border style fields, then sets IsGridPanelNumbersVisibile from
        /// ThemeManager's MapControl rather than this instance's, then saves. The grid border style
        /// on this MapControl must be non-null.
        /// </summary>
        public string SaveGridAtlasSettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultGridBorderStyle").ChildNodes)
                {

                    if (rootElement2.Name == "LineColor")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.LineColor;

                    if (rootElement2.Name == "LineWidth")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.LineWidth.ToString();

                    if (rootElement2.Name == "LineStyle")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.LineStyle.ToString();

                    if (rootElement2.Name == "FillColor")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.FillColor.ToString();

                    if (rootElement2.Name == "FillStyle")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.FillStyle.ToString();

                    if (rootElement2.Name == "Transparency")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.Transparency.ToString();

                    if (rootElement2.Name == "LineWidthUnitType")
                        rootElement2.InnerText = MapControl.DefaultGridBorderStyle.LineWidthUnitType.ToString();

                }

                // ChildNodes[0] is the element's text node. If the element is empty there is no
                // child, the indexer returns null and this line throws NullReferenceException.
                // bool.ToString writes "True" or "False".
                root.SelectSingleNode("//IsGridPanelNumbersVisibile").ChildNodes[0].InnerText = ThemeManager.Instance.MapControl.IsGridPanelNumbersVisibile.ToString();
                SaveMapSettingsDocument(doc);
            }
            return Result;
        }

        /// <summary>
        /// Updates only Transparency under DefaultCustCoordSymbolStyle, reading it from
        /// ThemeManager's MapControl. The font fields in the document stay as they were loaded.
        /// </summary>
        public string SaveCustCoordSymbolStyleSettings(XmlDocument doc)
        {
            string Result = null;

            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                foreach (XmlNode rootElement2 in root.SelectSingleNode("//DefaultCustCoordSymbolStyle").ChildNodes)
                {
                    if (rootElement2.Name == "Transparency")
                        rootElement2.InnerText = ThemeManager.Instance.MapControl.DefaultCustCoordSymbolStyle.Transparency.ToString();

                }
                SaveMapSettingsDocument(doc);

            }
            return Result;
        }

        private string LoadDefaultOutlineStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultOutlineStyle = root.SelectSingleNode("//DefaultOutlineStyle");

            string item1 = rootDefaultOutlineStyle.SelectSingleNode("LineWidth").InnerText;
            string item2 = rootDefaultOutlineStyle.SelectSingleNode("LineColor").InnerText;
            string item3 = rootDefaultOutlineStyle.SelectSingleNode("LineStyle").InnerText;
            string item4 = rootDefaultOutlineStyle.SelectSingleNode("FillColor").InnerText;
            string item5 = rootDefaultOutlineStyle.SelectSingleNode("FillStyle").InnerText;
            string item6 = rootDefaultOutlineStyle.SelectSingleNode("Transparency").InnerText;


            if (item1 == null || item2 == null || item3 == null || item5 == null || item6 == null)
            {
                Result = "DefaultOutlineStyle";
            }
            else
            {
                
                if ((isNumeric(item1, NumberStyles.Float) == false) && (isNumeric(item3, NumberStyles.Integer) == false) && (isNumeric(item5, NumberStyles.Integer) == false) && (isNumeric(item6, NumberStyles.Float) == false ))
                {
                    Result = "DefaultOutlineStyle";
                }
                else
                {
                    MapControl.DefaultOutlineStyle = new MapControl.DefaultOutlineStyleInfo() { LineWidth = Convert.ToDouble(item1), LineColor=item2, LineStyle = Convert.ToInt32(item3), FillColor = item4, FillStyle = Convert.ToInt32(item5), Transparency= Convert.ToDouble(item6)};

                }
            }
            return Result;
        }



        /// <summary>
        /// Collects the text of each FillColor child, in document order, into a new ArrayList;
        /// empty entries are skipped. For example, "Red", an empty FillColor, then "Blue" gives the
        /// list Red, Blue, and the method returns the element name because of the empty entry. The
        /// list replaces MapControl's list even when it ends up empty.
        /// </summary>
        private string LoadDefaultBankBranchColourList(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultBankBranchColourList = root.SelectSingleNode("//DefaultBankBranchColourList");

            ArrayList DefaultBankBranchColourList = new ArrayList();

            // ChildNodes also yields text and comment nodes, whose Name is "#text" or "#comment".
            // Those never equal FillColor, so they are skipped along with elements of other names.
            foreach (XmlNode n in rootDefaultBankBranchColourList.ChildNodes)
            {
                if (n.Name == "FillColor")
                {
                    string item1 = n.InnerText;
                    
                    if (item1 == null)
                    {
                        Result = "DefaultBankBranchColourList";
                    }
                    else
                    {
                        //assert strings not empty
                        if (item1.Length == 0)
                        {
                            Result = "DefaultBankBranchColourList";
                        }
                        else
                        {
                          DefaultBankBranchColourList.Add(item1);

                        }
                    }
                }  

            }
            MapControl.DefaultBankBranchColourList = DefaultBankBranchColourList;
            
            return Result;
        }

        /// <summary>
        /// Same collection rule for the LayerName children of the protected layer list: names in
        /// document order, empty ones dropped, and the new list always assigned to MapControl.
        /// </summary>
        private string LoadDefaultRightClickLayerControlProtectedMapLayerList(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultRightClickLayerControlProtectedMapLayerList = root.SelectSingleNode("//DefaultRightClickLayerControlProtectedMapLayerList");

            ArrayList DefaultRightClickLayerControlProtectedMapLayerList = new ArrayList();

            foreach (XmlNode n in rootDefaultRightClickLayerControlProtectedMapLayerList.ChildNodes)
            {
                if (n.Name == "LayerName")
                {
                    string item1 = n.InnerText;

                    if (item1 == null)
                    {
                        Result = "DefaultRightClickLayerControlProtectedMapLayerList";
                    }
                    else
                    {
                        //assert strings not empty
                        if (item1.Length == 0)
                        {
                            Result = "DefaultRightClickLayerControlProtectedMapLayerList";
                        }
                        else
                        {
                            DefaultRightClickLayerControlProtectedMapLayerList.Add(item1);

                        }
                    }
                }

            }
            MapControl.DefaultRightClickLayerControlProtectedMapLayerList = DefaultRightClickLayerControlProtectedMapLayerList;

            return Result;
        }

        /// <summary>
        /// Reads thirteen fields for user-defined features: a line and fill style plus two font
        /// groups. Sizes and LineWidth become doubles; FontCode, LineStyle and FillStyle become
        /// ints; names, styles and colours stay text. No emptiness check is made, and a field
        /// Convert cannot parse throws FormatException when the object is built.
        /// </summary>
        private string LoadDefaultUserDefinedFeaturesStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultUserDefinedFeaturesStyle = root.SelectSingleNode("//DefaultUserDefinedFeaturesStyle");

            string item1 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("LineWidth").InnerText;
            string item2 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("LineColor").InnerText;
            string item3 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("LineStyle").InnerText;
            string item4 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FillColor").InnerText;
            string item5 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FillStyle").InnerText;
            string item6 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("TextFontName").InnerText;
            string item7 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("TextFontStyle").InnerText;
            string item8 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("TextFontSize").InnerText;
            string item9 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("TextFontForeColor").InnerText;
            string item10 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FontName").InnerText;
            string item11 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FontCode").InnerText;
            string item12 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FontSize").InnerText;
            string item13 = rootDefaultUserDefinedFeaturesStyle.SelectSingleNode("FontForeColor").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null || item6 == null || item7 == null || item8 == null || item9 == null || item10 == null || item11 == null || item12 == null || item13 == null)
            {
                Result = "DefaultUserDefinedFeaturesStyle";
            }
            else
            {
                if ((isNumeric(item12, NumberStyles.Float) == false) && (isNumeric(item11, NumberStyles.Integer) == true) && (isNumeric(item8, NumberStyles.Float) == false) && (isNumeric(item1, NumberStyles.Float) == false) && (isNumeric(item3, NumberStyles.Integer) == false) && (isNumeric(item5, NumberStyles.Integer) == false) )
                {
                    Result = "DefaultUserDefinedFeaturesStyle";
                }
                else
                {
                    MapControl.DefaultUserDefinedFeaturesStyle = new MapControl.DefaultUserDefinedFeaturesStyleInfo() { TextFontName = item6, TextFontStyle = item7, TextFontSize = Convert.ToDouble(item8), TextFontForeColor = item9, FontName = item10, FontCode = Convert.ToInt32(item11), FontSize = Convert.ToDouble(item12), FontForeColor = item13,  LineWidth = Convert.ToDouble(item1), LineColor = item2, LineStyle = Convert.ToInt32(item3), FillColor = item4, FillStyle = Convert.ToInt32(item5) };

                }
            }
            return Result;
        }

        /// <summary>
        /// Print layout settings are six text fields, FontSize included, all required to be
        /// non-empty. Nothing is converted, so no format is enforced here.
        /// </summary>
        private string LoadDefaultPrintLayoutSettings(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultPrintLayoutSettings = root.SelectSingleNode("//DefaultPrintLayoutSettings");

            string item1 = rootDefaultPrintLayoutSettings.SelectSingleNode("FontName").InnerText;
            string item2 = rootDefaultPrintLayoutSettings.SelectSingleNode("FontStyle").InnerText;
            string item3 = rootDefaultPrintLayoutSettings.SelectSingleNode("FontSize").InnerText;
            string item4 = rootDefaultPrintLayoutSettings.SelectSingleNode("FontForeColor").InnerText;
            string item5 = rootDefaultPrintLayoutSettings.SelectSingleNode("PrintSetupOrientation").InnerText;
            string item6 = rootDefaultPrintLayoutSettings.SelectSingleNode("PrintSetupPaper").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null || item6 == null)
            {
                Result = "DefaultPrintLayoutSettings";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0 || item6.Length == 0)
                {
                    Result = "DefaultPrintLayoutSettings";
                }
                else
                {
                    MapControl.DefaultPrintLayoutSettings = new MapControl.DefaultPrintLayoutSettingsInfo() { FontName = item1, FontStyle = item2, FontSize = item3, FontForeColor = item4, PrintSetupOrientation = item5, PrintSetupPaper = item6 };

                }
            }


            return Result;
        }

        /// <summary>
        /// Reads fifteen data label fields, all of which must be non-empty. FontSize, Transparency
        /// and BackTransparency become doubles, and the seven flags go through Convert.ToBoolean,
        /// so a flag written as anything but True or False throws FormatException.
        /// </summary>
        private string LoadDefaultDataLabelSettings(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultLocationMappingSettings = root.SelectSingleNode("//DefaultDataLabelSettings");

            string item1 = rootDefaultLocationMappingSettings.SelectSingleNode("FontName").InnerText;
            string item2 = rootDefaultLocationMappingSettings.SelectSingleNode("FontStyle").InnerText;
            string item3 = rootDefaultLocationMappingSettings.SelectSingleNode("FontSize").InnerText;
            string item4 = rootDefaultLocationMappingSettings.SelectSingleNode("FontForeColor").InnerText;
            string item5 = rootDefaultLocationMappingSettings.SelectSingleNode("BackGround").InnerText;
            string item6 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectBold").InnerText;
            string item7 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectUnderline").InnerText;
            string item8 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectShadow").InnerText;
            string item9 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectItalic").InnerText;
            string item10 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectAllCaps").InnerText;
            string item11 = rootDefaultLocationMappingSettings.SelectSingleNode("TextEffectExpand").InnerText;
            string item12 = rootDefaultLocationMappingSettings.SelectSingleNode("Transparency").InnerText;
            string item13 = rootDefaultLocationMappingSettings.SelectSingleNode("DisplayValuesOnly").InnerText;
            string item14 = rootDefaultLocationMappingSettings.SelectSingleNode("BackColor").InnerText;
            string item15 = rootDefaultLocationMappingSettings.SelectSingleNode("BackTransparency").InnerText;


            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null || item6 == null || item7 == null || item8 == null || item9 == null || item10 == null || item11 == null || item12 == null || item13 == null || item14 == null || item15 == null)
            {
                Result = "DefaultDataLabelSettings";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0 || item6.Length == 0 || item7.Length == 0 || item8.Length == 0 || item9.Length == 0 || item10.Length == 0 || item11.Length == 0 || item12.Length == 0 || item13.Length == 0 || item14.Length == 0 || item15.Length == 0)
                {
                    Result = "DefaultDataLabelSettings";
                }
                else
                {
                    MapControl.DefaultDataLabelSettings = new MapControl.DefaultDataLabelSettingsInfo() { FontName = item1, FontStyle = item2, FontSize = Convert.ToDouble(item3), FontForeColor = item4, BackGround = item5, TextEffectBold = Convert.ToBoolean(item6), TextEffectUnderline = Convert.ToBoolean(item7), TextEffectShadow = Convert.ToBoolean(item8), TextEffectItalic = Convert.ToBoolean(item9), TextEffectAllCaps = Convert.ToBoolean(item10), TextEffectExpand = Convert.ToBoolean(item11), Transparency = Convert.ToDouble(item12), DisplayValuesOnly = Convert.ToBoolean(item13), BackColor = item14, BackTransparency = Convert.ToDouble(item15) };

                }
            }
            // Runs even when the settings above were rejected. It copies DisplayValuesOnly from
            // ThemeManager's MapControl into CustomLabelHelper, so the helper follows whatever
            // value that control holds at this point.
            LANVARIO.Map.Controls.CustomLabelHelper.Instance.IsDisplayValueVisible = ThemeManager.Instance.MapControl.DefaultDataLabelSettings.DisplayValuesOnly;
            return Result;
        }

        /// <summary>
        /// Writes all fifteen data label fields back: numbers via ToString under the current
        /// culture, and flags as "True" or "False". The fields are skipped when MapControl has no
        /// data label settings. SaveMapSettingsDocument runs in every case, even when nothing was
        /// written.
        /// </summary>
        public void SaveDefaultDataLabelSettings(XmlDocument doc)
        {
            XmlElement root = doc.DocumentElement;

            if (root.HasChildNodes)
            {
                XmlNode rootElement = root.SelectSingleNode("//DefaultDataLabelSettings");

                if (MapControl.DefaultDataLabelSettings != null)
                {
                    foreach (XmlNode rootElement2 in rootElement.ChildNodes)
                    {
                        if (rootElement2.Name == "FontName")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.FontName.ToString();

                        if (rootElement2.Name == "FontStyle")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.FontStyle;

                        if (rootElement2.Name == "FontSize")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.FontSize.ToString();

                        if (rootElement2.Name == "FontForeColor")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.FontForeColor;

                        if (rootElement2.Name == "BackGround")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.BackGround;

                        if (rootElement2.Name == "TextEffectBold")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectBold.ToString();

                        if (rootElement2.Name == "TextEffectUnderline")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectUnderline.ToString();

                        if (rootElement2.Name == "TextEffectShadow")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectShadow.ToString();

                        if (rootElement2.Name == "TextEffectItalic")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectItalic.ToString();

                        if (rootElement2.Name == "TextEffectAllCaps")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectAllCaps.ToString();

                        if (rootElement2.Name == "TextEffectExpand")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.TextEffectExpand.ToString();

                        if (rootElement2.Name == "Transparency")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.Transparency.ToString();

                        if (rootElement2.Name == "DisplayValuesOnly")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.DisplayValuesOnly.ToString();

                        if (rootElement2.Name == "BackColor")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.BackColor;

                        if (rootElement2.Name == "BackTransparency")
                            rootElement2.InnerText = MapControl.DefaultDataLabelSettings.BackTransparency.ToString();

                    }
                }
            }
            SaveMapSettingsDocument(doc);

        }


        /// <summary>
        /// Buffer style for branch location mapping, parsed with the same conversions as
        /// DefaultOutlineStyle. SaveBranchLocationSettings writes these six fields back.
        /// </summary>
        private string LoadDefaultBranchLocationMappingBufferStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultBranchLocationMappingBufferStyle = root.SelectSingleNode("//DefaultBranchLocationMappingBufferStyle");

            string item1 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("LineWidth").InnerText;
            string item2 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("LineColor").InnerText;
            string item3 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("LineStyle").InnerText;
            string item4 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("FillColor").InnerText;
            string item5 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("FillStyle").InnerText;
            string item6 = rootDefaultBranchLocationMappingBufferStyle.SelectSingleNode("Transparency").InnerText;


            if (item1 == null || item2 == null || item3 == null || item5 == null || item6 == null)
            {
                Result = "DefaultBranchLocationMappingBufferStyle";
            }
            else
            {

                if ((isNumeric(item1, NumberStyles.Float) == false) && (isNumeric(item3, NumberStyles.Integer) == false) && (isNumeric(item5, NumberStyles.Integer) == false) && (isNumeric(item6, NumberStyles.Float) == false))
                {
                    Result = "DefaultBranchLocationMappingBufferStyle";
                }
                else
                {
                    MapControl.DefaultBranchLocationMappingBufferStyle = new MapControl.DefaultBranchLocationMappingBufferStyleInfo() { LineWidth = Convert.ToDouble(item1), LineColor = item2, LineStyle = Convert.ToInt32(item3), FillColor = item4, FillStyle = Convert.ToInt32(item5), Transparency = Convert.ToDouble(item6) };

                }
            }
            return Result;
        }

        /// <summary>
        /// Bank symbol style: four text fields, with FontCode and FontSize kept as strings, all
        /// required to be non-empty.
        /// </summary>
        private string LoadDefaultBranchLocationMappingBankStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultBranchLocationMappingBankStyle = root.SelectSingleNode("//DefaultBranchLocationMappingBankStyle");

            string item1 = rootDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontName").InnerText;
            string item2 = rootDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontCode").InnerText;
            string item3 = rootDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontSize").InnerText;
            string item4 = rootDefaultBranchLocationMappingBankStyle.SelectSingleNode("FontForeColor").InnerText;

            if (item1 == null || item2 == null || item3 == null || item4 == null)
            {
                Result = "DefaultBranchLocationMappingBankStyle";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0)
                {
                    Result = "DefaultBranchLocationMappingBankStyle";
                }
                else
                {
                    MapControl.DefaultBranchLocationMappingBankStyle = new MapControl.DefaultBranchLocationMappingBankStyleInfo() { FontName = item1, FontCode = item2, FontSize = item3, FontForeColor = item4 };

                }
            }

            return Result;
        }

        /// <summary>
        /// Grid border style: the outline fields plus LineWidthUnitType. LineWidthUnitType is
        /// converted with Convert.ToInt32 but is not among the null or numeric checks, so empty or
        /// non-integer text there throws FormatException.
        /// </summary>
        private string LoadDefaultGridBorderStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultGridBorderStyle = root.SelectSingleNode("//DefaultGridBorderStyle");

            string item1 = rootDefaultGridBorderStyle.SelectSingleNode("LineWidth").InnerText;
            string item2 = rootDefaultGridBorderStyle.SelectSingleNode("LineColor").InnerText;
            string item3 = rootDefaultGridBorderStyle.SelectSingleNode("LineStyle").InnerText;
            string item4 = rootDefaultGridBorderStyle.SelectSingleNode("FillColor").InnerText;
            string item5 = rootDefaultGridBorderStyle.SelectSingleNode("FillStyle").InnerText;
            string item6 = rootDefaultGridBorderStyle.SelectSingleNode("Transparency").InnerText;
            string item7 = rootDefaultGridBorderStyle.SelectSingleNode("LineWidthUnitType").InnerText;


            if (item1 == null || item2 == null || item3 == null || item5 == null || item6 == null)            
            {
                Result = "DefaultGridBorderStyle";
            }
            else
            {
                           
                if ((isNumeric(item1, NumberStyles.Float) == false) && (isNumeric(item3, NumberStyles.Integer) == false) && (isNumeric(item5, NumberStyles.Integer) == false) && (isNumeric(item6, NumberStyles.Float) == false))
                {
                    Result = "DefaultGridBorderStyle";
                }
                else
                {
                    MapControl.DefaultGridBorderStyle = new MapControl.DefaultGridBorderStyleInfo() { LineWidth = Convert.ToDouble(item1), LineColor = item2, LineStyle = Convert.ToInt32(item3), FillColor = item4, FillStyle = Convert.ToInt32(item5), Transparency = Convert.ToDouble(item6), LineWidthUnitType = Convert.ToInt32(item7) };

                }
            }
            return Result;
        }
        /// <summary>
        /// Time-scale symbol style: four text fields, all required to be non-empty.
        /// SaveTimeScaleSettings writes them back.
        /// </summary>
        private string LoadDefaultTimeScaleMappingSymbolStyle(XmlElement root)
        {
            string Result = null;
            
            XmlNode rootDefaultTimeScaleMappingSymbolStyle = root.SelectSingleNode("//DefaultTimeScaleMappingSymbolStyle");

            string item1 = rootDefaultTimeScaleMappingSymbolStyle.SelectSingleNode("FontName").InnerText;
            string item2 = rootDefaultTimeScaleMappingSymbolStyle.SelectSingleNode("FontCode").InnerText;
            string item3 = rootDefaultTimeScaleMappingSymbolStyle.SelectSingleNode("FontSize").InnerText;
            string item4 = rootDefaultTimeScaleMappingSymbolStyle.SelectSingleNode("FontForeColor").InnerText;

            if (item1 == null || item2 == null || item3 == null || item4 == null)
            {
                Result = "DefaultTimeScaleMappingSymbolStyle";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0)
                {
                    Result = "DefaultTimeScaleMappingSymbolStyle";
                }
                else
                {
                    MapControl.DefaultTimeScaleMappingSymbolStyle = new MapControl.DefaultTimeScaleMappingSymbolStyleInfo() { FontName = item1, FontCode = item2, FontSize = item3, FontForeColor = item4 };

                }
            }

            return Result;
        }

        /// <summary>
        /// Customer-coordinate symbol style: four font fields as text and Transparency as a double,
        /// with all five required to be non-empty. SaveCustCoordSymbolStyleSettings writes back
        /// only Transparency.
        /// </summary>
        private string LoadDefaultCustCoordSymbolStyle(XmlElement root)
        {
            string Result = null;

            XmlNode rootDefaultCustCoordSymbolStyle = root.SelectSingleNode("//DefaultCustCoordSymbolStyle");

            string item1 = rootDefaultCustCoordSymbolStyle.SelectSingleNode("FontName").InnerText;
            string item2 = rootDefaultCustCoordSymbolStyle.SelectSingleNode("FontCode").InnerText;
            string item3 = rootDefaultCustCoordSymbolStyle.SelectSingleNode("FontSize").InnerText;
            string item4 = rootDefaultCustCoordSymbolStyle.SelectSingleNode("FontForeColor").InnerText;
            string item5 = rootDefaultCustCoordSymbolStyle.SelectSingleNode("Transparency").InnerText;

            if (item1 == null || item2 == null || item3 == null || item4 == null || item5 == null)
            {
                Result = "DefaultCustCoordSymbolStyle";
            }
            else
            {
                //assert strings not empty
                if (item1.Length == 0 || item2.Length == 0 || item3.Length == 0 || item4.Length == 0 || item5.Length == 0)
                {
                    Result = "DefaultCustCoordSymbolStyle";
                }
                else
                {
                    MapControl.DefaultCustCoordSymbolStyle = new MapControl.DefaultCustCoordSymbolStyleInfo() { FontName = item1, FontCode = item2, FontSize = item3, FontForeColor = item4, Transparency = Convert.ToDouble(item5) };

                }
            }

            return Result;
        }


        #endregion


        #region IDisposable Members

        /// <summary>
        /// Sets the disposed flag and suppresses finalization. The class keeps no stream or
        /// connection of its own; the MemoryStream in SaveMapSettingsDocument is disposed by its
        /// using block.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private bool disposed;
        /// <summary>
        /// Only records that disposal happened; calling it again changes nothing further.
        /// </summary>
        private void Dispose(bool disposing)
        {
            this.disposed = true;
        } 
        #endregion

    }
}
