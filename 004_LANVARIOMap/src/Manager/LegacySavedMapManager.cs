/*
 * Converts a legacy saved-map text into a tree of Legacy* entity objects rooted at
 * MapInfoSettings. The text is made of bracketed section headers and name=value lines separated by
 * CRLF. IsLegacyMapSettings checks the first line; ParseMapSettings then walks the lines and hands
 * each top-level header to a section parser, which can hand sub-headers on to further parsers. The
 * parsers share one line array and one index passed by ref. When a parser meets a header it stops
 * on, it steps the index back one line so the caller's increment lands on that header.
 * Unrecognised entries are printed to the console and skipped; bad numbers become zero or an enum
 * default.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Xml;

using MapInfo.Mapping;
using MapInfo.Data;
using MapInfo.Styles;
using MapInfo.Geometry;
using MapInfo.Text;
using MapInfo.Mapping.Thematics;

using LANVARIO.Map.Entities;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// This implements logic to recognize and parse legacy saved mapping setting. This will take care
	/// of the interim solution to convert saved maps to newer version.
    /// </summary>
    public class LegacySavedMapManager : IDisposable
    {
        #region members
        /// <summary>
        /// Root of the parsed result. It is null until ParseMapSettings runs, and each call
        /// replaces it with a new LegacyMapInfo. Every private section parser writes into this
        /// object, so none of them can run before ParseMapSettings has created it.
        /// </summary>
        public LegacyMapInfo MapInfoSettings;
        private bool disposed;
        #endregion

        #region constructors
        /// <summary>
        /// Prepares no state. MapInfoSettings stays null until ParseMapSettings is called.
        /// </summary>
        public LegacySavedMapManager()
        {
        }
        #endregion

        #region public methods
        /// <summary>
        /// Returns true when the first CRLF-separated line, trimmed, equals "[MAPINFO]" in any
        /// letter case. An empty string splits into one empty line and gives false. A text using
        /// bare LF separators stays one long "line", so it is rejected unless it holds nothing but
        /// that header.
        /// </summary>
        public bool IsLegacyMapSettings(string mapSettings)
        {
            Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
               System.Reflection.MethodBase.GetCurrentMethod()));

			//  Get the first line in the string and see if it contains the words
			// "[MAPINFO]", and if soe then it sounds like we have legacy settings.

			string[] mapSettingsArray = Regex.Split(mapSettings, "\r\n");
			// Only element 0 is looked at. Surrounding spaces or tabs on the header line are
			// removed, so "  [MapInfo]  " still counts as legacy settings.
			string firstline = mapSettingsArray[0].Trim();
			return 0 == string.Compare(firstline, "[MAPINFO]", true);
        }

        /// <summary>
        /// Entry point for the conversion. It rebuilds MapInfoSettings from scratch, then scans the
        /// lines for top-level section headers and dispatches each one. A section parser receives
        /// the loop counter by ref and leaves it one line before the next header it cannot handle.
        /// The for loop's own i++ then moves onto that header, and the switch dispatches it on the
        /// next pass. Lines outside any recognised section fall through the switch and are ignored.
        /// </summary>
        public void ParseMapSettings(string mapSettings)
        {
			// This is the 1st function that is called to parse the settings string.

			Logger.Write(string.Format("{0}.{1}", System.Reflection.MethodBase.GetCurrentMethod().ReflectedType,
				System.Reflection.MethodBase.GetCurrentMethod()));

            // Replacing the object means a second call discards everything from the first, rather
            // than merging into it.
            this.MapInfoSettings = new LegacyMapInfo();
            // The pattern holds a literal CR LF pair, so the text must use Windows line endings
            // for the sections to be found.
            string[] mapSettingsArray = Regex.Split(mapSettings, "\r\n");
			var iLength = mapSettingsArray.Length;
			string line1 = string.Empty;
			// iLength is taken once; the section parsers read the same array and can push i close
			// to its end. When a parser returns with i at the last line (or past it), the
			// increment ends the loop.
			for (int i = 0; i < iLength; i++)
            {
                line1 = mapSettingsArray[i].Trim();
				// Top-level headers are matched after trimming and upper-casing, so "[ThemeInfo]"
				// and "[THEMEINFO]" dispatch alike.
				switch (line1.ToUpper())
				{
					case "[MAPINFO]":
						ParseMapInfoSection(mapSettingsArray, ref i); 
						break;
					case "[THEMEINFO]":
						ParseThemeInfoSection(mapSettingsArray, ref i); 
						break;
					case "[LAYERINFO]":
						ParseLayerInfoSection(mapSettingsArray, ref i);
						break;
					case "[CUSTLABEL]":
						ParseCustLabelSection(mapSettingsArray, ref i);
						break;
					case "[COSMETICINFO]":
						ParseCosmeticInfoSection(mapSettingsArray, ref i);
						break;
					case "[BRANCHINFO]":
						ParseBranchInfoSection(mapSettingsArray, ref i);
						break;
					default:
						// Layout sections are recognised by prefix only, so any header starting
						// with "[LAYOUTINFO" (for example one carrying a suffix before the closing
						// bracket) goes to ParseLayoutInfoSection.
						if (line1.ToUpper().StartsWith("[LAYOUTINFO"))
						{
							ParseLayoutInfoSection(mapSettingsArray, ref i);
						}
						break;
				}
			}
        }
        #endregion

        #region private methods
        /// <summary>
        /// Reads the [MAPINFO] block into the scalar fields of MapInfoSettings. It runs until
        /// another top-level header or the end of the array. Two keys, WIZFILTERVALUE and
        /// MANUALLABELVALUE, also trigger nested parsing of their values.
        /// </summary>
        private void ParseMapInfoSection(string[] lines, ref int index)
        {
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

			index = iFirstLine;
			while (index < lines.Length)
			{
				line = lines[index].Trim();
				string linetoupper = line.ToUpper();
				switch (linetoupper)
				{
					// After the header is recorded the switch breaks instead of continuing. The
					// header has no '=', so the name/value step below finds nothing and the line
					// is consumed harmlessly.
					case "[MAPINFO]":
						this.MapInfoSettings.SettingsName = line;
						break;
					case "[THEMEINFO]":
						// Stepping back one line is the hand-off rule used throughout:
						// ParseMapSettings increments i and so arrives on this [THEMEINFO] header.
						// Without the decrement, the caller would skip the header and the whole
						// section would be lost.
						index--;
						return;
					case "[LAYERINFO]":
						index--;
						return;
					case "[CUSTLABEL]":
						index--;
						return;
					case "[COSMETICINFO]":
						index--;
						return;
					case "[BRANCHINFO]":
						index--;
						return;
					default:
						if (line.ToUpper().StartsWith("[LAYOUTINFO"))
						{
							index--;
							return;
						}
						break;
				}

				//  This reads the equal sign to separate the name value pair.
				iEquals = line.IndexOf('=');
				if (iEquals >= 0)
				{
					name = line.Substring(0, iEquals);
					value = line.Substring(iEquals + 1);
					// Keys are compared case-insensitively, but the name is not trimmed. "Zoom =
					// 3" yields name "Zoom " and value " 3"; the name misses the ZOOM case and the
					// line is reported as skipped.
					switch (name.ToUpper())
					{
						case "MAPNAME":
							this.MapInfoSettings.MapName = value;
							break;
						case "MAPID":
							this.MapInfoSettings.MapID = value;
							break;
						case "OUTLINEDOSNAME":
							this.MapInfoSettings.OutLineDosName = value;
							break;
						case "CLIPDOSNAME":
							this.MapInfoSettings.ClipDosName = value;
							break;
						// ValidDouble turns unparsable text into 0.0, so a malformed zoom or
						// centre coordinate silently becomes zero.
						case "ZOOM":
							this.MapInfoSettings.Zoom = ValidDouble(value);
							break;
						case "CENTERLAT":
							this.MapInfoSettings.CenterLat = ValidDouble(value);
							break;
						case "CENTERLON":
							this.MapInfoSettings.CenterLon = ValidDouble(value);
							break;
						case "AREATYPE":
							this.MapInfoSettings.AreaType = ParseAreaType(value);
							break;
						case "HIDESIDELEGEND":
							this.MapInfoSettings.HideSideLegend = ValidBool(value);
							break;
						case "SIDELEGENDWIDTH":
							this.MapInfoSettings.SideLegendWidth = ValidInt(value);
							break;
						case "PARENTWINDOWWIDTH":
							this.MapInfoSettings.ParentWindowWidth = ValidInt(value);
							break;
						case "PARENTWINDOWHEIGHT":
							this.MapInfoSettings.ParentWindowHeight = ValidInt(value);
							break;
						case "AREAYEAR":
							this.MapInfoSettings.AreaYear = ValidInt(value);
							break;
						case "USERDATADOSNAMEBASE":
							this.MapInfoSettings.UserDataDosNameBase = value;
							break;
						case "PREVIEW":
							this.MapInfoSettings.Preview = ValidBool(value);
							break;
						// AREAVALUE may be a "PROP:<id>#<key>" reference, which
						// ParseMapPropertyValue swaps for the value read from the database; other
						// text is kept as is.
						case "AREAVALUE":
							this.MapInfoSettings.AreaValue = ParseMapPropertyValue(value);
							break;
						case "WIZFILTERVALUE":
							// The raw text is kept in WizFilterValue before parsing, so the
							// original string survives even when ParseWizFilterValue rejects it
							// for having the wrong field count.
							this.MapInfoSettings.WizFilterValue = value;
							ParseWizFilterValue(this.MapInfoSettings.WizFilterValue);
							break;
						case "MANUALLABELVALUE":
							// As with the filter value, the raw string is stored first.
							// ParseManualLabelValue then builds ManualLabelValueSettings from the
							// resolved text.
							this.MapInfoSettings.ManualLabelValue = value;
							ParseManualLabelValue(this.MapInfoSettings.ManualLabelValue);
							break;
						case "MAPLEVEL":
							this.MapInfoSettings.MapLevel = ParseMapLevel(value);
							break;
						case "THEMEEXIST":
							this.MapInfoSettings.ThemeExist = ValidBool(value);
							break;
						case "CUSTLABELEXIST":
							this.MapInfoSettings.CustLabelExist = ValidBool(value);
							break;
						case "COSMETICEXIST":
							this.MapInfoSettings.CosmeticExist = ValidBool(value);
							break;
						case "BRANCHEXIST":
							this.MapInfoSettings.BranchExist = ValidBool(value);
							break;
						case "LAYOUTEXIST":
							this.MapInfoSettings.LayoutExist = ValidBool(value);
							break;
						case "PRINTLAYOUTEXIST":
							this.MapInfoSettings.PrintLayoutExist = ValidBool(value);
							break;
						default:
							// Unrecognised keys go to standard output, not through the Logger used
							// for the method trace, so they appear only when a console is
							// attached.
							Console.WriteLine("***** Line was skipped: " + line);
							break;
					}
				}

				// Runs for every line that did not end the section, including the header itself
				// and lines without '='.
				index++;
			}
        }

		/// <summary>
		/// Builds ManualLabelValueSettings from the MANUALLABELVALUE text. Nothing is created when
		/// the text is null or empty, or when a property reference resolves to empty. That leaves
		/// ManualLabelValueSettings unset, which callers must allow for. The resolved text is
		/// itself a small settings document: a [GENERAL] block with TOTALLAYER, then one [LAYER...]
		/// block per layer of labels.
		/// </summary>
		private void ParseManualLabelValue(string mapPropValue)
		{
            if (string.IsNullOrEmpty(mapPropValue))
                return;

			// The value is first passed through ParseMapPropertyValue, so a "PROP:<id>#<key>"
			// reference is replaced by the database text before it is split.
			string manualLabelSettings = ParseMapPropertyValue(mapPropValue);
            if (string.IsNullOrEmpty(manualLabelSettings))
                return;

			this.MapInfoSettings.ManualLabelValueSettings = new LegacyManualLabelValue();
			// The embedded document uses the same CRLF separator as the outer one.
			string[] mapSettingsArray = Regex.Split(manualLabelSettings, "\r\n");
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

			for (int i = 0; i < mapSettingsArray.Length; i++)
			{
                line = mapSettingsArray[i].Trim();
                // The header match ignores case; the line is stored as written, brackets included.
                if (line.ToUpper() == "[GENERAL]")
                {
                    this.MapInfoSettings.ManualLabelValueSettings.SettingsName = line;
                }
                else if (line.ToUpper().StartsWith("[LAYER"))
                {
                    ParseManualLabelLayerSection(mapSettingsArray, ref i);
                }
                else
                {
					//  This reads the equal sign to separate the name value pair.
					iEquals = line.IndexOf('=');
					if (iEquals >= 0)
					{
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        // TOTALLAYER is only recorded here. Layers are added as their blocks are
                        // met, so the count and the number of parsed layers can differ.
                        if (name.ToUpper() == "TOTALLAYER")
                        {
                            this.MapInfoSettings.ManualLabelValueSettings.TotalLayer = ValidInt(value);
                        }
                        else
                        {
							Console.WriteLine("***** Line was skipped: " + line);
                        }
                    }
                }
            }
		}

        /// <summary>
        /// Parses one [LAYER...] block of the manual-label document into a LegacyManualLabelLayer.
        /// The block ends at the next line starting "[LAYER" (any case) or at the end of the array.
        /// Keys beginning with L other than LAYERNAME are individual label records; TOTALLABELS and
        /// LAYERNAME fill the layer's own fields.
        /// </summary>
        private void ParseManualLabelLayerSection(string[] lines, ref int index)
        {
            string sectionName = lines[index].Trim();

            //  Create the manual label layer settings and add to list
            LegacyManualLabelLayer manualLabelLayerSetting = new LegacyManualLabelLayer();
            manualLabelLayerSetting.SettingsName = sectionName;
            // The layer is attached to the list before its contents are read, so a block with no
            // valid lines still yields an empty layer entry.
            this.MapInfoSettings.ManualLabelValueSettings.Layers.Add(manualLabelLayerSetting);

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                // The block's own header is recognised by comparing the bracket-trimmed line
                // case-insensitively with the trimmed section name. That check comes first, so the
                // "[LAYER" test below never ends a block on its own header.
                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    if (line.ToUpper().StartsWith("[LAYER"))
                    {
                        // Step back so ParseManualLabelValue's loop increment reaches the next
                        // layer header and starts a new layer from it.
                        index--;
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        // A name is a label record when it starts with L in any case and is not
                        // LAYERNAME. "L1=..." and "l12=..." are records; "LayerName=Roads" sets
                        // the layer name; "TotalLabels=4" goes to the switch below.
                        if (name.ToUpper().StartsWith("L") && 0 != string.Compare(name, "LAYERNAME", true))
                        {
                            ParseManualLabelSettings(manualLabelLayerSetting, name, value);
                        }
                        else
                        {
                            switch (name.ToUpper())
                            {
                                case "TOTALLABELS":
                                    manualLabelLayerSetting.TotalLabels = ValidInt(value);
                                    break;
                                case "LAYERNAME":
                                    manualLabelLayerSetting.LayerName = value;
                                    break;
                                default:
                                    Console.WriteLine("***** Line was skipped: " + line);
                                    break;
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Turns one label record into a LegacyManualLabel and appends it to the layer. The value
        /// must hold exactly ten semicolon-separated fields, in order: feature key, anchor X,
        /// anchor Y, callout line type, angle, multi-segment flag, offset, position, selected flag
        /// and caption. Example: "L1=12345;100.5;200.25;1;45;0;3;2;0;North@Lf!Side" gives
        /// FeatureKey "12345", AnchorX 100.5, AnchorY 200.25, LineType SmartLine, Angle 45,
        /// MultiSegment false, Offset 3, Position cast from 2, Selected false, and the two-line
        /// caption "North" / "Side".
        /// </summary>
        private void ParseManualLabelSettings(LegacyManualLabelLayer layerSettings, string name, string value)
        {
            //  Create the manual label settings and add to list
            LegacyManualLabel manualLabel = new LegacyManualLabel();
            // The record name is wrapped in brackets, so "L1" becomes "[L1]".
            manualLabel.SettingsName = "[" + name + "]";
            string[] items = Regex.Split(value, ";");

			// A caption holding a raw ';' would raise the count above ten and lose the whole
			// label. Captions must carry "^!?" in its place, which is restored below.
			if (items.Length == 10)
			{
				manualLabel.FeatureKey = items[0];
				manualLabel.AnchorX = ValidDouble(items[1]);
				manualLabel.AnchorY = ValidDouble(items[2]);
				manualLabel.LineType = ParseCalloutLineType(items[3]);
				manualLabel.Angle = ValidInt(items[4]);
				manualLabel.MultiSegment = ValidBool(items[5]);
				manualLabel.Offset = ValidInt(items[6]);
				manualLabel.Position = ParseAlignment(items[7]);
				manualLabel.Selected = ValidBool(items[8]);
				string caption = items[9];
				// Character code 10 is the line feed, used as the caption's line break.
				string lineSeparator = Convert.ToString(Convert.ToChar(10));
                //  Replace known characters with special characters
				caption = caption.Replace("@Lf!", lineSeparator);
				caption = caption.Replace("^!?", ";");
				manualLabel.Caption = caption;
				layerSettings.Labels.Add(manualLabel);
				return;
			}
            // Any other field count drops the record and prints the raw value; nothing is added to
            // the layer.
            Console.WriteLine("***** Manual Label Setting skipped: Expect 10 semi-colon delimited values: " + value);
		}

		/// <summary>
		/// Converts a numeric string to Alignment. Non-numeric text gives the enum's zero value.
		/// Numeric text goes through Enum.Parse, which accepts any integer, so a number that names
		/// no member is still cast and returned.
		/// </summary>
		private Alignment ParseAlignment(string value)
		{
			var retVal = default(Alignment);
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
				retVal = (Alignment)Enum.Parse(typeof(Alignment), value);
            }
			return retVal;
		}

		/// <summary>
		/// Maps 0 to Straight and 1 to SmartLine. Any other number, and any non-numeric text, also
		/// gives Straight.
		/// </summary>
		private CalloutLineType ParseCalloutLineType(string value)
		{
			var retVal = CalloutLineType.Straight;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                switch (iValue)
                {
                    case 0:
						retVal = CalloutLineType.Straight;
                        break;
                    case 1:
						retVal = CalloutLineType.SmartLine;
                        break;
                    default:
                        break;
                }
            }
			return retVal;
		}

        /// <summary>
        /// Splits the wizard filter value into a LegacyWizFilterValue. The last field holds an XML
        /// document whose z:row elements become FilterStates. Nothing is created when the value is
        /// empty, resolves to empty, or does not split into exactly six parts. In those cases
        /// WizFilterValueSettings keeps whatever it held before, which after a fresh
        /// ParseMapSettings is its initial value.
        /// </summary>
        private void ParseWizFilterValue(string mapPropValue)
        {
            if (string.IsNullOrEmpty(mapPropValue))
                return;

            string filterSettings = ParseMapPropertyValue(mapPropValue);
            if (string.IsNullOrEmpty(filterSettings))
                return;

            // Fields are separated by the control character with code 1. The string passed to
            // Regex.Split holds just that character, which has no regex meaning, so it splits
            // literally.
            Char splitChar = Convert.ToChar(1);
            string[] items = Regex.Split(filterSettings, splitChar.ToString());
            // Field order: loan filter, SAA filter, SAA-included flag, geo filter, institution
            // filter, filter-state XML.
            if (items.Length == 6)
            {
                MapInfoSettings.WizFilterValueSettings = new LegacyWizFilterValue();
                this.MapInfoSettings.WizFilterValueSettings.SettingsName = "[WizFilterValue]";
                this.MapInfoSettings.WizFilterValueSettings.LoanFilter = items[0];
                this.MapInfoSettings.WizFilterValueSettings.SAAFilter = items[1];
                this.MapInfoSettings.WizFilterValueSettings.SAAIncluded = ValidBool(items[2]);
                this.MapInfoSettings.WizFilterValueSettings.GeoFilter = items[3];
                this.MapInfoSettings.WizFilterValueSettings.InstitutionFilter = items[4];
                // In the stored XML, character code 5 stands in for double quotes. It is turned
                // back into '"' before loading, since attribute values are quoted with it.
                // RestoreSingleQuotes uses the same code for apostrophes elsewhere.
                Char doubleQuote = Convert.ToChar(5);
                this.MapInfoSettings.WizFilterValueSettings.FilterState = items[5].Replace(doubleQuote, '"');

                //  This could contain filter state information in the XML string. This should be read and saved
                //  into the filter state list.
                if (!string.IsNullOrEmpty(this.MapInfoSettings.WizFilterValueSettings.FilterState))
                {
                    var xmlDoc = new XmlDocument();
                    // LoadXml throws XmlException on malformed text. Nothing here catches it, so
                    // the exception leaves ParseMapSettings and MapInfoSettings stays partly
                    // filled.
                    xmlDoc.LoadXml(this.MapInfoSettings.WizFilterValueSettings.FilterState);
                    if ((xmlDoc != null) && (xmlDoc.DocumentElement != null))
                    {
                        XmlElement root = xmlDoc.DocumentElement;
                        if (root.HasChildNodes)
                        {
                            // Walks root -> rs:data -> rs:insert -> z:row. Element names are
                            // compared with their prefixes, ignoring case, so a document using
                            // other prefixes for the same namespaces yields no rows.
                            foreach (XmlNode node in root.ChildNodes)
                            {
                                if (string.Compare(node.Name, "rs:data", true) == 0)
                                {
                                    foreach (XmlNode itemInsert in node.ChildNodes)
                                    {
                                        if (string.Compare(itemInsert.Name, "rs:insert", true) == 0)
                                        {
                                            // The counter advances only for accepted rows, so the
                                            // states are named [FilterState1], [FilterState2], and
                                            // so on without gaps, whatever other nodes lie between
                                            // them.
                                            int index = 1;
                                            foreach (XmlNode itemRow in itemInsert.ChildNodes)
                                            {
                                                // Rows without attributes are passed over. A row is
                                                // accepted if it has any attributes at all, even
                                                // when none of the four read below is present; the
                                                // missing ones are then left unset.
                                                if ((string.Compare(itemRow.Name, "z:row", true) == 0) &&
                                                    (itemRow.Attributes != null) && (itemRow.Attributes.Count > 0))
                                                {
                                                    //  Process this filter state
                                                    LegacyFilterState filterState = new LegacyFilterState();
                                                    filterState.SettingsName = "[FilterState" + index.ToString() + "]";
                                                    index++;
                                                    XmlNode attrib = itemRow.Attributes.GetNamedItem("FilterName");
                                                    if (attrib != null)
                                                        filterState.FilterName = attrib.Value;
                                                    attrib = itemRow.Attributes.GetNamedItem("Path");
                                                    if (attrib != null)
                                                        filterState.Path = attrib.Value;
                                                    attrib = itemRow.Attributes.GetNamedItem("LARType");
                                                    if (attrib != null)
                                                        filterState.LARType = attrib.Value;
                                                    attrib = itemRow.Attributes.GetNamedItem("ModuleName");
                                                    if (attrib != null)
                                                        filterState.ModuleName = attrib.Value;

                                                    this.MapInfoSettings.WizFilterValueSettings.FilterStates.Add(filterState);
                                                }
                                            }
                                            // Only the first rs:insert inside the first rs:data is
                                            // read; the two breaks end the search once that
                                            // element has been processed.
                                            break;
                                        }
                                    }
                                    break;
                                }
                            }
                        }
                    }
                }
            }
        }

		/// <summary>
		/// Numeric text goes through Enum.Parse, which accepts any integer, including numbers
		/// naming no member. Non-numeric text gives Product.
		/// </summary>
		private LegacyAreaType ParseAreaType(string value)
		{
			var retVal = LegacyAreaType.Product;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                retVal = (LegacyAreaType)Enum.Parse(typeof(LegacyAreaType), value);
            }
			return retVal;
		}

		/// <summary>
		/// Same pattern as ParseAreaType, with Tract as the fallback for non-numeric text.
		/// </summary>
		private LegacyMapLevel ParseMapLevel(string value)
		{
			var retVal = LegacyMapLevel.Tract;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                retVal = (LegacyMapLevel)Enum.Parse(typeof(LegacyMapLevel), value);
            }
			return retVal;
		}

        /// <summary>
        /// Reads the [THEMEINFO] block: a TOTALTHEMES count plus one [Theme...] sub-block per
        /// theme. Each sub-block is handed to ParseThemeSection. The section ends at the next
        /// top-level header that the switch lists, or at the end of the array.
        /// </summary>
        private void ParseThemeInfoSection(string[] lines, ref int index)
        {
            // A new LegacyThemeInfo is created per [THEMEINFO] header, so a second such section
            // replaces the first.
            this.MapInfoSettings.ThemeInfoSettings = new LegacyThemeInfo();
            this.MapInfoSettings.ThemeInfoSettings.TotalThemes = 0;
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    // Index moves on and the rest of the pass is skipped. This matters when the
                    // header is written "[ThemeInfo]": it would otherwise pass the case-sensitive
                    // "[Theme" test below and be parsed as a theme.
                    case "[THEMEINFO]":
                        this.MapInfoSettings.ThemeInfoSettings.SettingsName = line;
                        index++;
                        continue;
                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // The prefix test is case-sensitive; "[THEME1]" is not taken as a theme header,
                // and since it has no '=' it is ignored.
                if (line.StartsWith("[Theme"))
                {
                    // ParseThemeSection consumes the whole theme, including its _Legend and
                    // _ThemeSetting sub-blocks. It returns one line before the next header it does
                    // not own, and the index++ below moves onto it.
                    ParseThemeSection(lines, ref index);
                }
                else
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        if (name.ToUpper() == "TOTALTHEMES")
                        {
                            this.MapInfoSettings.ThemeInfoSettings.TotalThemes = ValidInt(value);
                        }
                        else
                        {
                            Console.WriteLine("***** Line was skipped: " + line);
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Parses one [ThemeN] block into a LegacyTheme that is appended to
        /// ThemeInfoSettings.Themes. Its own name/value lines set the theme fields. A
        /// "[ThemeN_Legend]" or "[ThemeN_ThemeSetting]" header starts a nested parser. A further
        /// "[Theme" header, or a top-level header, ends the theme.
        /// </summary>
        private void ParseThemeSection(string[] lines, ref int index)
        {
            string sectionName = lines[index].Trim();

            //  Create the theme settings and add to themes list
            LegacyTheme themeSetting = new LegacyTheme();
            themeSetting.SettingsName = sectionName;
            // Appended first, so a theme whose block is empty or cut short is still listed.
            this.MapInfoSettings.ThemeInfoSettings.Themes.Add(themeSetting);

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // For sectionName "Theme1", the header "[Theme1]" matches here and is skipped.
                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    // The sub-block checks must come before the "[Theme" test below.
                    // "[Theme1_Legend]" also starts with "[Theme" and would otherwise end the
                    // theme. The suffix match is case-sensitive and tied to this theme's own name.
                    if (line.StartsWith("[" + sectionName + "_Legend]"))
                    {
                        themeSetting.LegendSettings = new LegacyThemeLegend();
                        ParseThemeLegendSection(lines, ref index, themeSetting.LegendSettings);
                    }
                    else if (line.StartsWith("[" + sectionName + "_ThemeSetting]"))
                    {
                        themeSetting.ThemeSettings = new LegacyThemeSetting();
                        ParseThemeThemeSettingSection(lines, ref index, themeSetting.ThemeSettings);
                    }
                    else
                    {
                        // Reached for the next theme's header, such as "[Theme2]", or for a
                        // sub-block of another theme. Stepping back lets ParseThemeInfoSection's
                        // increment arrive on it. The same path runs when a nested parser rewinds
                        // onto a "[Theme" line: this loop's index++ lands on that line, and this
                        // check returns it upward.
                        if (line.StartsWith("[Theme"))
                        {
                            index--;   // rewind
                            return;
                        }

                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            // Names beginning with "MapVar" (case-sensitive) carry per-variable
                            // values, such as "MapVar2_VarName". MAPVARSEXIST shares the prefix
                            // and is excluded so it reaches the switch.
                            if (name.StartsWith("MapVar") && 0 != string.Compare(name, "MAPVARSEXIST", true))
                            {
                                ParseMapVarSettings(themeSetting.MapVars, name, value);
                            }
                            else
                            {
                                switch (name.ToUpper())
                                {
                                    case "TOTALMAPVARS":
                                        themeSetting.TotalMapVars = ValidInt(value);
                                        // Creates MapVar1..MapVarN placeholders that later
                                        // "MapVarK_..." lines fill in. A MapVar line that comes
                                        // before TOTALMAPVARS finds no placeholder and is dropped
                                        // without any message. The list is not cleared, so a
                                        // repeated TOTALMAPVARS appends a second set, and lookups
                                        // keep filling the first match.
                                        CreateThemeMapVars(themeSetting.TotalMapVars, themeSetting.MapVars);
                                        break;
                                    case "MAPVARSEXIST":
                                        themeSetting.MapVarsExist = ValidBool(value);
                                        break;
                                    case "THEMENAME":
                                        themeSetting.ThemeName = value;
                                        break;
                                    case "THEMETYPE":
                                        themeSetting.ThemeType = ParseThemeType(value);
                                        break;
                                    case "VISIBLE":
                                        themeSetting.Visible = ValidBool(value);
                                        break;
                                    case "LEGENDOVERRIDE":
                                        themeSetting.LegendOverride = ValidBool(value);
                                        break;
                                    case "CUSTOMTHEMESETTING":
                                        themeSetting.CustomThemeSetting = ValidBool(value);
                                        break;
                                    default:
                                        Console.WriteLine("***** Line was skipped: " + line);
                                        break;
                                }
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Non-numeric text gives RangeSolid. Numeric text is cast through Enum.Parse even when the
        /// number names no member. Also used for layout item subtypes.
        /// </summary>
        private LegacyThemeType ParseThemeType(string value)
        {
            LegacyThemeType themeType = LegacyThemeType.RangeSolid;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                themeType = (LegacyThemeType)Enum.Parse(typeof(LegacyThemeType), value);
            }
            return themeType;
        }

        /// <summary>
        /// Appends totalMapVars placeholders named "MapVar1" up to "MapVar&lt;n&gt;". A count of
        /// zero or below adds nothing, so every later MapVar line is dropped.
        /// </summary>
        private void CreateThemeMapVars(int totalMapVars, List<LegacyMapVar> mapVars)
        {
            for (int i = 1; i <= totalMapVars; i++)
            {
                LegacyMapVar mapVar = new LegacyMapVar();
                mapVar.SettingsName = "MapVar" + i.ToString();
                mapVars.Add(mapVar);
            }
        }

        /// <summary>
        /// Splits the name at its first '_' into a placeholder key and a property.
        /// "MapVar2_VarValue=x" gives key "MapVar2" and property "VARVALUE". A name without '_', or
        /// whose key has no placeholder, is ignored without a message. Only unknown properties of
        /// an existing placeholder are printed.
        /// </summary>
        private void ParseMapVarSettings(List<LegacyMapVar> mapVars, string name, string value)
        {
            int i = name.IndexOf('_');
            if (i >= 0)
            {
                string key = name.Substring(0, i);
                // The key is compared case-sensitively with the generated "MapVar<n>" names, so
                // "MAPVAR2_VarName" would not match, although it could never get here past the
                // caller's prefix test anyway.
                LegacyMapVar mapVar = mapVars.Find(mv => mv.SettingsName == key);
                if (mapVar != null)
                {
                    switch (name.Substring(i + 1).ToUpper())
                    {
                        case "VARNAME":
                            mapVar.VarName = value;
                            break;
                        case "VARVALUE":
                            // Character code 5 in the stored value is turned back into an
                            // apostrophe.
                            mapVar.VarValue = RestoreSingleQuotes(value);
                            break;
                        case "VARSOURCE":
                            mapVar.VarSource = value;
                            break;
                        case "VARTYPE":
                            mapVar.VarType = ParseVariableType(value);
                            break;
                        case "FIELDALIAS":
                            mapVar.FieldAlias = value;
                            break;
                        case "VARVALUEEXTRA":
                            mapVar.VarValueExtra = value;
                            break;
                        default:
                            Console.WriteLine("***** MapVar name/value pair was skipped: " + name + " = " + value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Non-numeric text gives Count; numeric text is cast through Enum.Parse whether or not it
        /// names a member.
        /// </summary>
        private LegacyVariableType ParseVariableType(string value)
        {
            LegacyVariableType varType = LegacyVariableType.Count;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                varType = (LegacyVariableType)Enum.Parse(typeof(LegacyVariableType), value);
            }
            return varType;
        }

        /// <summary>
        /// Parses a "[ThemeN_ThemeSetting]" block into the given LegacyThemeSetting. Its keys feed
        /// four groups: item styles, ranged settings, dot-density settings and pie settings. The
        /// ranged, dot-density and pie objects are created the first time one of their keys
        /// appears, and each is named after this block. The block ends at a top-level header or at
        /// any line starting "[Theme".
        /// </summary>
        private void ParseThemeThemeSettingSection(string[] lines, ref int index, LegacyThemeSetting themeSettings)
        {
            string sectionName = lines[index].Trim();
            themeSettings.SettingsName = sectionName;
            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    // Any "[Theme" line, such as the theme's "_Legend" header or the next theme,
                    // ends this block. Stepping back lets ParseThemeSection's increment reach it
                    // and dispatch it there.
                    if (line.StartsWith("[Theme"))
                    {   // This should not have happened!
                        index--;   // rewind
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        // Item-style lines look like "THEMEITEMSTYLE2_COLOR" in any case.
                        // Placeholders come from TOTALTHEMEITEMSTYLES, so that key must appear
                        // first.
                        if (name.ToUpper().StartsWith("THEMEITEMSTYLE"))
                        {
                            ParseThemeItemStyleSettings(themeSettings, name, value);
                        }
                        else if (name.StartsWith("CustomRangeItem"))
                        {
                            // Custom range lines are dropped when no ranged key has come before
                            // them. That is because placeholders only exist after
                            // TOTALCUSTOMITEMS, which also creates RangedSettings.
                            if (themeSettings.RangedSettings != null)
                            {
                                ParseCustomRangeSettings(themeSettings.RangedSettings, name, value);
                            }
                        }
                        else
                        {
                            switch (name.ToUpper())
                            {
                                case "TOTALTHEMEITEMSTYLES":
                                    themeSettings.TotalThemeItemStyles = ValidInt(value);
                                    CreateThemeItemStyles(themeSettings);
                                    break;
                                case "RANGEDISTMETHOD":
                                    // The first ranged key met creates RangedSettings. The name is
                                    // built from the trimmed block name, so
                                    // "[Theme1_ThemeSetting]" yields
                                    // "[Theme1_ThemeSetting_Ranged]". The same null check repeats
                                    // in each ranged case, so the keys can come in any order.
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.RangeDistMethod = ParseRangeDistMethod(value);
                                    break;
                                case "ROUNDBY":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.RoundBy = ValidDouble(value);
                                    // ValidDouble also gives 0.0 for unparsable text, so both
                                    // blank and invalid ROUNDBY values end up as 1.0.
                                    if (themeSettings.RangedSettings.RoundBy == 0.0)
                                    {   // This may be a bad thing to do but CMF is saving blank as 0.0
                                        themeSettings.RangedSettings.RoundBy = 1.0;
                                    }
                                    break;
                                case "TOTALRANGES":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.TotalRanges = ValidInt(value);
                                    break;
                                case "SPREADBYCOLOR":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.SpreadByColor = ValidBool(value);
                                    break;
                                case "HIGHCOLOR":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.HighColor = ValidInt(value);
                                    break;
                                case "LOWCOLOR":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.LowColor = ValidInt(value);
                                    break;
                                case "ALLOWEMPTYRANGE":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.AllowEmptyRange = ValidBool(value);
                                    break;
                                case "OTHERSTYLEOVERRIDE":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.OtherStyleOverride = ValidBool(value);
                                    // OtherStyleSettings exists only when OTHERSTYLEOVERRIDE is
                                    // true, and the OTHERSTYLE_* lines below are applied only when
                                    // it exists. They must therefore come after an override line
                                    // that reads true; otherwise they are quietly ignored.
                                    if (themeSettings.RangedSettings.OtherStyleOverride)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings = new LegacyStyleRegion();
                                    }
                                    break;
                                case "OTHERSTYLE_BORDERSTYLE":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionBorderStyle = ValidInt(value);
                                        // Border style 1 is stored as 2. ParseStyleLine and
                                        // ParseStyleRegion apply the same rule.
                                        if (themeSettings.RangedSettings.OtherStyleSettings.RegionBorderStyle == 1)
                                        {   // Not allowed, change to 2
                                            themeSettings.RangedSettings.OtherStyleSettings.RegionBorderStyle = 2;
                                        }
                                    }
                                    break;
                                case "OTHERSTYLE_BORDERWIDTH":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionBorderWidth = ValidInt(value);
                                    }
                                    break;
                                case "OTHERSTYLE_COLOR":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionColor = ValidInt(value);
                                    }
                                    break;
                                case "OTHERSTYLE_BORDERCOLOR":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionBorderColor = ValidInt(value);
                                    }
                                    break;
                                case "OTHERSTYLE_BORDERWIDTHUNIT":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionBorderWidthUnit = ValidInt(value);
                                    }
                                    break;
                                case "OTHERSTYLE_PATTERN":
                                    if (themeSettings.RangedSettings.OtherStyleSettings != null)
                                    {
                                        themeSettings.RangedSettings.OtherStyleSettings.RegionPattern = ValidInt(value);
                                    }
                                    break;
                                case "TOTALCUSTOMITEMS":
                                    if (themeSettings.RangedSettings == null)
                                    {
                                        themeSettings.RangedSettings = new LegacyThemeSettingRanged();
                                        themeSettings.RangedSettings.SettingsName = "[" + sectionName + "_Ranged]";
                                    }
                                    themeSettings.RangedSettings.TotalCustomItems = ValidInt(value);
                                    // Creates CustomRangeItem1..N placeholders that later
                                    // "CustomRangeItemK_Min/Max" lines fill in. The list is not
                                    // cleared, so a repeated count appends another set.
                                    CreateThemeCustomRanges(themeSettings.RangedSettings);
                                    break;

                                //  Dot density settings
                                case "DOTSIZE":
                                    // Dot-density settings follow the same lazy pattern as the
                                    // ranged ones, named "[<block>_DotDensity]".
                                    if (themeSettings.DotDensitySettings == null)
                                    {
                                        themeSettings.DotDensitySettings = new LegacyThemeSettingDotDensity();
                                        themeSettings.DotDensitySettings.SettingsName = "[" + sectionName + "_DotDensity]";
                                    }
                                    themeSettings.DotDensitySettings.DotSize = ParseDotDensitySize(value);
                                    break;
                                case "MAXDOTS":
                                    if (themeSettings.DotDensitySettings == null)
                                    {
                                        themeSettings.DotDensitySettings = new LegacyThemeSettingDotDensity();
                                        themeSettings.DotDensitySettings.SettingsName = "[" + sectionName + "_DotDensity]";
                                    }
                                    // MAXDOTS is the one value here read as decimal; unparsable
                                    // text becomes zero.
                                    themeSettings.DotDensitySettings.MaxDots = ValidDecimal(value);
                                    break;
                                case "DOTCOLOR":
                                    if (themeSettings.DotDensitySettings == null)
                                    {
                                        themeSettings.DotDensitySettings = new LegacyThemeSettingDotDensity();
                                        themeSettings.DotDensitySettings.SettingsName = "[" + sectionName + "_DotDensity]";
                                    }
                                    themeSettings.DotDensitySettings.DotColor = ValidInt(value);
                                    break;
                                case "VALUEPERDOT":
                                    if (themeSettings.DotDensitySettings == null)
                                    {
                                        themeSettings.DotDensitySettings = new LegacyThemeSettingDotDensity();
                                        themeSettings.DotDensitySettings.SettingsName = "[" + sectionName + "_DotDensity]";
                                    }
                                    themeSettings.DotDensitySettings.ValuePerDot = ValidDouble(value);
                                    break;

                                //  Pie chart settings
                                case "PIESIZE":
                                    // Pie settings are created lazily as well, named
                                    // "[<block>_Pie]".
                                    if (themeSettings.PieSettings == null)
                                    {
                                        themeSettings.PieSettings = new LegacyThemeSettingPie();
                                        themeSettings.PieSettings.SettingsName = "[" + sectionName + "_Pie]";
                                    }
                                    themeSettings.PieSettings.PieSize = ValidDouble(value);
                                    break;
                                case "VALUEPERPIESIZE":
                                    if (themeSettings.PieSettings == null)
                                    {
                                        themeSettings.PieSettings = new LegacyThemeSettingPie();
                                        themeSettings.PieSettings.SettingsName = "[" + sectionName + "_Pie]";
                                    }
                                    themeSettings.PieSettings.ValuePerPieSize = ValidInt(value);
                                    break;
                                case "PIEGRADUATED":
                                    if (themeSettings.PieSettings == null)
                                    {
                                        themeSettings.PieSettings = new LegacyThemeSettingPie();
                                        themeSettings.PieSettings.SettingsName = "[" + sectionName + "_Pie]";
                                    }
                                    themeSettings.PieSettings.PieGraduated = ValidBool(value);
                                    break;
                                case "HALFPIE":
                                    if (themeSettings.PieSettings == null)
                                    {
                                        themeSettings.PieSettings = new LegacyThemeSettingPie();
                                        themeSettings.PieSettings.SettingsName = "[" + sectionName + "_Pie]";
                                    }
                                    themeSettings.PieSettings.HalfPie = ValidBool(value);
                                    break;

                                default:
                                    Console.WriteLine("***** Line was skipped: " + line);
                                    break;
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Appends "CustomRangeItem1" up to "CustomRangeItem&lt;n&gt;" placeholders to the ranged
        /// settings; a count of zero or below adds none.
        /// </summary>
        private void CreateThemeCustomRanges(LegacyThemeSettingRanged rangeSettings)
        {
            for (int i = 1; i <= rangeSettings.TotalCustomItems; i++)
            {
                LegacyCustomRange customRange = new LegacyCustomRange();
                customRange.SettingsName = "CustomRangeItem" + i.ToString();
                rangeSettings.CustomRangeItems.Add(customRange);
            }
        }

        /// <summary>
        /// Splits the name at the first '_'. "CustomRangeItem3_Min=10.5" sets Min 10.5 on the third
        /// placeholder. Names without '_', or whose key matches no placeholder (a case-sensitive
        /// match), are ignored without a message.
        /// </summary>
        private void ParseCustomRangeSettings(LegacyThemeSettingRanged rangeSettings, string name, string value)
        {
            int i = name.IndexOf('_');
            if (i >= 0)
            {
                string key = name.Substring(0, i);
                LegacyCustomRange customRange = rangeSettings.CustomRangeItems.Find(cr => cr.SettingsName == key);
                if (customRange != null)
                {
                    switch (name.Substring(i + 1).ToUpper())
                    {
                        case "MIN":
                            customRange.Min = ValidDouble(value);
                            break;
                        case "MAX":
                            customRange.Max = ValidDouble(value);
                            break;
                        default:
                            Console.WriteLine("***** CustomRange name/value pair was skipped: " + name + " = " + value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Unlike the other placeholder builders, this one clears the list first. A repeated
        /// TOTALTHEMEITEMSTYLES therefore replaces the styles and discards values already read.
        /// </summary>
        private void CreateThemeItemStyles(LegacyThemeSetting themeSettings)
        {
            themeSettings.ThemeItemStyles.Clear();
            for (int i = 1; i <= themeSettings.TotalThemeItemStyles; i++)
            {
                LegacyStyleRegion style = new LegacyStyleRegion();
                style.SettingsName = "THEMEITEMSTYLE" + i.ToString();
                themeSettings.ThemeItemStyles.Add(style);
            }
        }

        /// <summary>
        /// Finds the style number after the "THEMEITEMSTYLE" label and applies the rest of the name
        /// as a property. The outer length check guarantees at least one character follows the
        /// label, so the first Substring(0, 1) is safe.
        /// </summary>
        private void ParseThemeItemStyleSettings(LegacyThemeSetting themeSettings, string name, string value)
        {
            int iLabel = "THEMEITEMSTYLE".Length;
            string styleKey = string.Empty;
            if ((name.ToUpper().StartsWith("THEMEITEMSTYLE")) && (name.Length > iLabel))
            {
                //  This name should be something like this...THEMEITEMSTYLE1_COLOR.
                // Step #1 : We need to find the index, which we start after the label, and then
                // scan for a number - max of two numbers can be used.
                //  Step #2 : We then need to parse the rest of the name, i.e. the name has the style.
                string index = name.Substring(iLabel);
                int iIndex;
                // Each leading digit moves iLabel one place further. For "THEMEITEMSTYLE12_COLOR",
                // iLabel starts at 14, becomes 15 after '1' and 16 after '2', and stops at '_'.
                // The key is "THEMEITEMSTYLE12" and the suffix "_COLOR". The scan continues over
                // every leading digit. It breaks when one character is left, so "THEMEITEMSTYLE5"
                // ends with iLabel 15 and an empty suffix.
                while (Int32.TryParse(index.Substring(0, 1), out iIndex))
                {
                    iLabel++;
                    if (index.Length <= 1) break;
                    index = index.Substring(1);
                }
                // The key is taken from the upper-cased name, which matches the upper-case
                // placeholder names whatever case the saved name used. A name with no digits gives
                // the bare label, which matches no placeholder.
                styleKey = name.ToUpper().Substring(0, iLabel);
            }
            if (!string.IsNullOrEmpty(styleKey))
            {
                LegacyStyleRegion style = themeSettings.ThemeItemStyles.Find(i => i.SettingsName == styleKey);
                if (style != null)
                {
                    // The suffix after the number is matched as written. COLOR and PATTERN are
                    // expected with a leading underscore, and the border properties without one,
                    // as in "THEMEITEMSTYLE1BORDERCOLOR".
                    if (name.Length > iLabel)
                    {
                        switch (name.Substring(iLabel).ToUpper())
                        {
                            case "_COLOR":
                                style.RegionColor = ValidInt(value);
                                break;
                            case "_PATTERN":
                                style.RegionPattern = ValidInt(value);
                                break;
                            case "BORDERCOLOR":
                                style.RegionBorderColor = ValidInt(value);
                                break;
                            case "BORDERSTYLE":
                                style.RegionBorderStyle = ValidInt(value);
                                break;
                            case "BORDERWIDTHUNIT":
                                style.RegionBorderWidthUnit = ValidInt(value);
                                break;
                            case "BORDERWIDTH":
                                style.RegionBorderWidth = ValidInt(value);
                                break;
                            default:
                                Console.WriteLine("***** Theme Item Style name/value pair was skipped (unknown setting name): " + name + " = " + value);
                                break;
                        }
                    }
                    else
                    {
                        // Reached for a name that is only label and number, such as
                        // "THEMEITEMSTYLE5=...".
                        Console.WriteLine("***** Theme Item Style name/value pair was skipped (no setting name): " + name + " = " + value);
                    }
                }
            }
        }

        /// <summary>
        /// Non-numeric text gives Default; numeric text is cast through Enum.Parse even if it names
        /// no member.
        /// </summary>
        private LegacyRangeDistMethod ParseRangeDistMethod(string value)
        {
            LegacyRangeDistMethod distMethod = LegacyRangeDistMethod.Default;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                distMethod = (LegacyRangeDistMethod)Enum.Parse(typeof(LegacyRangeDistMethod), value);
            }
            return distMethod;
        }

        /// <summary>
        /// 0 gives Small and 1 gives Large. Any other number, and non-numeric text, also give
        /// Small.
        /// </summary>
        private DotDensitySize ParseDotDensitySize(string value)
        {
            DotDensitySize dotSize = DotDensitySize.Small;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                if (iValue == 0)
                {   // 0 is small Font Dot, 1 is Wire Dot
                    dotSize = DotDensitySize.Small;
                }
                else if (iValue == 1)
                {
                    dotSize = DotDensitySize.Large;
                }
            }
            return dotSize;
        }

        /// <summary>
        /// Parses a "[ThemeN_Legend]" block into the given LegacyThemeLegend. Plain keys set
        /// titles, flags and the item count. Sub-headers ending in the title, subtitle or body-text
        /// "..._Style]" forms are read as text styles, and those without "_Style" as style-override
        /// flags. The block ends at a top-level header or a "[Theme" line that is none of these.
        /// </summary>
        private void ParseThemeLegendSection(string[] lines, ref int index, LegacyThemeLegend legendSettings)
        {
            string sectionName = lines[index].Trim();
            legendSettings.SettingsName = sectionName;

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    // The style name passed on is the block name plus a suffix. "Theme1_Legend"
                    // becomes "Theme1_Legend_TitleStyle_Style", which equals this sub-header
                    // without brackets, so ParseStyleText skips its own header. The sub-header
                    // checks come before the "[Theme" rewind below, because these headers also
                    // start with "[Theme".
                    if (line.EndsWith("_Legend_TitleStyle_Style]"))
                    {
                        legendSettings.TitleStyleSettings = new LegacyStyleText();
                        ParseStyleText(lines, ref index, legendSettings.TitleStyleSettings, sectionName + "_TitleStyle_Style");
                    }
                    else if (line.EndsWith("_Legend_SubTitleStyle_Style]"))
                    {
                        legendSettings.SubTitleStyleSettings = new LegacyStyleText();
                        ParseStyleText(lines, ref index, legendSettings.SubTitleStyleSettings, sectionName + "_SubTitleStyle_Style");
                    }
                    else if (line.EndsWith("_Legend_BodyTextStyle_Style]"))
                    {
                        legendSettings.BodyStyleSettings = new LegacyStyleText();
                        ParseStyleText(lines, ref index, legendSettings.BodyStyleSettings, sectionName + "_BodyTextStyle_Style");
                    }
                    else if (line.EndsWith("_Legend_TitleStyle]"))
                    {
                        // The override sub-blocks hold a single StyleOverride line. The helper
                        // reads just that line, and the styleType argument decides which of the
                        // three flags it sets.
                        ParseThemeLegendStyleOverrideSection(lines, ref index, legendSettings, "Title");
                    }
                    else if (line.EndsWith("_Legend_SubTitleStyle]"))
                    {
                        ParseThemeLegendStyleOverrideSection(lines, ref index, legendSettings, "SubTitle");
                    }
                    else if (line.EndsWith("_Legend_BodyTextStyle]"))
                    {
                        ParseThemeLegendStyleOverrideSection(lines, ref index, legendSettings, "BodyText");
                    }
                    else
                    {
                        // Reached for the next theme's header or a sibling sub-block, such as
                        // "[Theme1_ThemeSetting]". The rewind hands that line back to
                        // ParseThemeSection.
                        if (line.StartsWith("[Theme"))
                        {   // This should not have happened!
                            index--;   // rewind
                            return;
                        }

                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            // "LegendItem" names (case-sensitive prefix) fill placeholders created
                            // by TOTALLEGENDITEMS, which must come first.
                            if (name.StartsWith("LegendItem"))
                            {
                                ParseLegendItemSettings(legendSettings, name, value);
                            }
                            else
                            {
                                switch (name.ToUpper())
                                {
                                    case "TOTALLEGENDITEMS":
                                        legendSettings.TotalLegendItems = ValidInt(value);
                                        CreateThemeLegendItems(legendSettings);
                                        break;
                                    case "SUBTITLE":
                                        // Legend texts store apostrophes as character code 5;
                                        // RestoreSingleQuotes turns them back.
                                        legendSettings.SubTitle = RestoreSingleQuotes(value);
                                        break;
                                    case "OTHERTEXT":
                                        legendSettings.OtherText = RestoreSingleQuotes(value);
                                        break;
                                    case "TITLE":
                                        legendSettings.Title = RestoreSingleQuotes(value);
                                        break;
                                    case "SHOWALLOTHER":
                                        legendSettings.ShowAllOther = ValidBool(value);
                                        break;
                                    case "SHOWEMPTYRANGES":
                                        legendSettings.ShowEmptyRanges = ValidBool(value);
                                        break;
                                    case "SHOWRANGECOUNT":
                                        legendSettings.ShowRangeCount = ValidBool(value);
                                        break;
                                    case "TITLESTYLE":
                                        legendSettings.TitleStyle = ValidBool(value);
                                        break;
                                    case "SUBTITLESTYLE":
                                        legendSettings.SubTitleStyle = ValidBool(value);
                                        break;
                                    case "BODYTEXTSTYLE":
                                        legendSettings.BodyTextStyle = ValidBool(value);
                                        break;
                                    default:
                                        Console.WriteLine("***** Line was skipped: " + line);
                                        break;
                                }
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Appends "LegendItem1" up to "LegendItem&lt;n&gt;" placeholders without clearing the
        /// list, so a repeated count adds a second set.
        /// </summary>
        private void CreateThemeLegendItems(LegacyThemeLegend legendSettings)
        {
            for (int i = 1; i <= legendSettings.TotalLegendItems; i++)
            {
                LegacyThemeLegendItem legendItem = new LegacyThemeLegendItem();
                legendItem.SettingsName = "LegendItem" + i.ToString();
                legendSettings.Items.Add(legendItem);
            }
        }

        /// <summary>
        /// "LegendItem4_ItemText=Over 100" gives key "LegendItem4" and property ITEMTEXT. Names
        /// without '_', or with no matching placeholder, are ignored without a message.
        /// </summary>
        private void ParseLegendItemSettings(LegacyThemeLegend legendSettings, string name, string value)
        {
            int i = name.IndexOf('_');
            if (i >= 0)
            {
                string key = name.Substring(0, i);
                LegacyThemeLegendItem item = legendSettings.Items.Find(it => it.SettingsName == key);
                if (item != null)
                {
                    switch (name.Substring(i + 1).ToUpper())
                    {
                        case "VISIBLE":
                            item.Visible = ValidBool(value);
                            break;
                        case "ITEMTEXT":
                            item.ItemText = RestoreSingleQuotes(value);
                            break;
                        default:
                            Console.WriteLine("***** Legend Item name/value pair was skipped: " + name + " = " + value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Reads a legend style-override sub-block, which is expected to be a header followed by
        /// one StyleOverride line. A StyleOverride value sets one of three flags on the legend,
        /// chosen by styleType; an unknown styleType sets none.
        /// </summary>
        private void ParseThemeLegendStyleOverrideSection(string[] lines, ref int index, LegacyThemeLegend legendSettings, string styleType)
        {
            string sectionName = lines[index].Trim();

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            int iNextLine = index + 2;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while ((index < iNextLine) && (index < lines.Length))
            {
                line = lines[index].Trim();
                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        // Any other name/value pair in the window is printed as unexpected; lines
                        // without '=' are ignored.
                        if (name.ToUpper() == "STYLEOVERRIDE")
                        {
                            switch (styleType.ToUpper())
                            {
                                case "TITLE":
                                    legendSettings.TitleStyleOverride = ValidBool(value);
                                    break;
                                case "SUBTITLE":
                                    legendSettings.SubTitleStyleOverride = ValidBool(value);
                                    break;
                                case "BODYTEXT":
                                    legendSettings.BodyTextStyleOverride = ValidBool(value);
                                    break;
                                default:
                                    break;
                            }
                        }
                        else
                        {
                            Console.WriteLine("***** Unexpected name/value pair in theme legend style section: " + line);
                        }
                    }
                }

                index++;
            }

            //  Since we found a [xx_Legend_Style_XData] section within the Xthemename_Legend section,
            //  we need to rewind back to that correct section.
            index--;   // rewind
        }

        /// <summary>
        /// Reads the [LAYERINFO] block: a TOTALLAYERS count and one "[Layer..." sub-block per
        /// layer, each turned into a LegacyLayer by ParseLayerSection. The block ends at the
        /// top-level headers the switch lists or at the end of the array.
        /// </summary>
        private void ParseLayerInfoSection(string[] lines, ref int index)
        {
            this.MapInfoSettings.LayerInfoSettings = new LegacyLayerInfo();
            this.MapInfoSettings.LayerInfoSettings.TotalLayers = 0;
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    // As in the theme section, continuing here keeps "[LayerInfo]", which begins
                    // with the case-sensitive "[Layer" prefix, from being parsed as a layer.
                    case "[LAYERINFO]":
                        this.MapInfoSettings.LayerInfoSettings.SettingsName = line;
                        index++;
                        continue;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // Case-sensitive prefix, so "[Layer1]" and "[Layer1_Style]" qualify but "[LAYER1]"
                // does not.
                if (line.StartsWith("[Layer"))
                {
                    // The returned layer is added whatever it contains. ParseLayerSection leaves
                    // the index one line before the next header it does not own, and the index++
                    // below moves onto it.
                    this.MapInfoSettings.LayerInfoSettings.Layers.Add(ParseLayerSection(lines, ref index));
                }
                else
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        if (name.ToUpper() == "TOTALLAYERS")
                        {
                            this.MapInfoSettings.LayerInfoSettings.TotalLayers = ValidInt(value);
                        }
                        else
                        {
                            Console.WriteLine("***** Line was skipped: " + line);
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Builds and returns one LegacyLayer from a "[LayerN]" block, including its optional
        /// "[LayerN_Style]" sub-block. It is also used for the [BRANCHINFO_LAYERINFO] block. That
        /// is why it stops on [BRANCHINFO_BRANCHDATA] and accepts the fixed
        /// "[BRANCHINFO_LAYERINFO_STYLE]" style header.
        /// </summary>
        private LegacyLayer ParseLayerSection(string[] lines, ref int index)
        {
            string sectionName = lines[index].Trim();
            LegacyLayer layerSetting = new LegacyLayer();
            layerSetting.SettingsName = sectionName;
            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return layerSetting;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return layerSetting;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return layerSetting;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return layerSetting;

                    // The branch data block follows the branch layer block inside [BRANCHINFO].
                    // Stopping here returns control to ParseBranchInfoSection, which dispatches
                    // that header.
                    case "[BRANCHINFO_BRANCHDATA]":
                        index--;   // rewind
                        return layerSetting;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return layerSetting;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    // The style test comes before the "[Layer" rewind, because "[Layer1_Style]"
                    // also starts with "[Layer". The branch style header is compared upper-cased,
                    // so its case is free; the ordinary form must match the layer name exactly.
                    if (line.StartsWith("[" + sectionName + "_Style]") ||
                        line.ToUpper() == "[BRANCHINFO_LAYERINFO_STYLE]")
                    {   // Special for BranchInfo_LayerInfo_Style
                        layerSetting.StyleSettings = new LegacyStyle();
                        // The style parser picks symbol, line, region or text by FeatureType.
                        // FEATURETYPE must therefore appear before the style header. If it has
                        // not, FeatureType is still at its default. For Unknown no style part is
                        // created and the index is not moved, so the style's keys are then read
                        // here as layer keys and printed as skipped.
                        ParseStyleSection(lines, ref index, layerSetting.StyleSettings, layerSetting.FeatureType);
                    }
                    else
                    {
                        if (line.StartsWith("[Layer"))
                        {
                            // A new "[Layer" header ends this layer; the caller's increment lands
                            // on it.
                            index--;   // rewind
                            return layerSetting;
                        }

                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            switch (name.ToUpper())
                            {
                                case "MAPNAME":
                                    layerSetting.MapName = value;
                                    break;
                                case "LAYERNAME":
                                    layerSetting.LayerName = value;
                                    break;
                                case "ZOOMLAYER":
                                    layerSetting.ZoomLayer = ValidBool(value);
                                    break;
                                case "ZOOMMAX":
                                    layerSetting.ZoomMax = ValidDouble(value);
                                    break;
                                case "ZOOMMIN":
                                    layerSetting.ZoomMin = ValidDouble(value);
                                    break;
                                case "TAG":
                                    layerSetting.Tag = ParseTagType(value);
                                    break;
                                case "FEATURETYPE":
                                    layerSetting.FeatureType = ParseFeatureType(value);
                                    break;
                                case "AUTOLABEL":
                                    layerSetting.AutoLabel = ValidBool(value);
                                    break;
                                case "EDITABLE":
                                    layerSetting.Editable = ValidBool(value);
                                    break;
                                case "SELECTABLE":
                                    layerSetting.Selectable = ValidBool(value);
                                    break;
                                case "VISIBLE":
                                    layerSetting.Visible = ValidBool(value);
                                    break;
                                case "STYLEOVERRIDE":
                                    layerSetting.StyleOverride = ValidBool(value);
                                    break;
                                default:
                                    Console.WriteLine("***** Line was skipped: " + line);
                                    break;
                            }
                        }
                    }
                }

                index++;
            }

            return layerSetting;
        }

        /// <summary>
        /// Non-numeric text gives Normal; numeric text is cast through Enum.Parse even if it names
        /// no member.
        /// </summary>
        private LegacyTagType ParseTagType(string value)
        {
            LegacyTagType tagType = LegacyTagType.Normal;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                tagType = (LegacyTagType)Enum.Parse(typeof(LegacyTagType), value);
            }
            return tagType;
        }

        /// <summary>
        /// Non-numeric text gives Unknown. That value makes ParseStyleSection create no style part.
        /// </summary>
        private LegacyFeatureType ParseFeatureType(string value)
        {
            LegacyFeatureType featureType = LegacyFeatureType.Unknown;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                featureType = (LegacyFeatureType)Enum.Parse(typeof(LegacyFeatureType), value);
            }
            return featureType;
        }

        /// <summary>
        /// Reads the [CUSTLABEL] block: flags, MapVar placeholders and values, and an optional
        /// [CUSTLABEL_STYLE] sub-block, always parsed as a text style. MapVar handling is shared
        /// with themes through CreateThemeMapVars and ParseMapVarSettings.
        /// </summary>
        private void ParseCustLabelSection(string[] lines, ref int index)
        {
            this.MapInfoSettings.CustLabelSettings = new LegacyCustLabel();
            this.MapInfoSettings.CustLabelSettings.TotalMapVars = 0;
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[CUSTLABEL]":
                        // The header breaks out of the switch; it has no '=', so the name/value
                        // step below does nothing with it.
                        this.MapInfoSettings.CustLabelSettings.SettingsName = line;
                        break;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // The sub-block is matched upper-cased, so any case works. The feature type is
                // fixed to Text, whatever FEATURETYPE lines may hold. ParseStyleText reads until a
                // top-level header and then rewinds, and the switch above ends this section on it.
                if (line.ToUpper() == "[CUSTLABEL_STYLE]")
                {
                    this.MapInfoSettings.CustLabelSettings.StyleSettings = new LegacyStyle();
                    ParseStyleSection(lines, ref index, this.MapInfoSettings.CustLabelSettings.StyleSettings, LegacyFeatureType.Text);
                }
                else
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        // Same MapVar rules as in ParseThemeSection: a case-sensitive "MapVar"
                        // prefix, MAPVARSEXIST excluded, and placeholders that must exist first.
                        if (name.StartsWith("MapVar") && 0 != string.Compare(name, "MAPVARSEXIST", true))
                        {
                            ParseMapVarSettings(this.MapInfoSettings.CustLabelSettings.MapVars, name, value);
                        }
                        else
                        {
                            switch (name.ToUpper())
                            {
                                case "TOTALMAPVARS":
                                    this.MapInfoSettings.CustLabelSettings.TotalMapVars = ValidInt(value);
                                    CreateThemeMapVars(this.MapInfoSettings.CustLabelSettings.TotalMapVars, this.MapInfoSettings.CustLabelSettings.MapVars);
                                    break;
                                case "MAPVARSEXIST":
                                    this.MapInfoSettings.CustLabelSettings.MapVarsExist = ValidBool(value);
                                    break;
                                case "VISIBLE":
                                    this.MapInfoSettings.CustLabelSettings.Visible = ValidBool(value);
                                    break;
                                case "VALUEONLY":
                                    this.MapInfoSettings.CustLabelSettings.ValueOnly = ValidBool(value);
                                    break;
                                case "STYLEOVERRIDE":
                                    this.MapInfoSettings.CustLabelSettings.StyleOverride = ValidBool(value);
                                    break;
                                default:
                                    Console.WriteLine("***** Line was skipped: " + line);
                                    break;
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Reads the [COSMETICINFO] block: a TOTALFEATURES count and one "[CosmeticFeature..."
        /// sub-block per drawn feature, each parsed by ParseCosmeticFeatureSection. It ends at the
        /// listed top-level headers or the end of the array.
        /// </summary>
        private void ParseCosmeticInfoSection(string[] lines, ref int index)
        {
            this.MapInfoSettings.CosmeticInfoSettings = new LegacyCosmeticInfo();
            this.MapInfoSettings.CosmeticInfoSettings.TotalFeatures = 0;
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[COSMETICINFO]":
                        this.MapInfoSettings.CosmeticInfoSettings.SettingsName = line;
                        break;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // Case-sensitive prefix. The feature parser appends its feature itself and rewinds
                // before the next feature header.
                if (line.StartsWith("[CosmeticFeature"))
                {
                    ParseCosmeticFeatureSection(lines, ref index);
                }
                else
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        if (name.ToUpper() == "TOTALFEATURES")
                        {
                            this.MapInfoSettings.CosmeticInfoSettings.TotalFeatures = ValidInt(value);
                        }
                        else
                        {
                            Console.WriteLine("***** Line was skipped: " + line);
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Parses one "[CosmeticFeatureN]" block into a LegacyCosmeticFeature appended to
        /// CosmeticInfoSettings.Features. The block covers text, type, line length, point
        /// coordinates and an optional "[CosmeticFeatureN_Style]" sub-block. It ends at another
        /// "[CosmeticFeature" header or a top-level header.
        /// </summary>
        private void ParseCosmeticFeatureSection(string[] lines, ref int index)
        {
            string sectionName = lines[index].Trim();

            LegacyCosmeticFeature featureSetting = new LegacyCosmeticFeature();
            featureSetting.SettingsName = sectionName;
            // Appended before reading, so an empty block still yields a feature entry.
            this.MapInfoSettings.CosmeticInfoSettings.Features.Add(featureSetting);

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    // Checked before the "[CosmeticFeature" rewind, since the style header shares
                    // that prefix. As with layers, FEATURETYPE must come earlier, or no style part
                    // is built.
                    if (line.StartsWith("[" + sectionName + "_Style]"))
                    {
                        featureSetting.StyleSettings = new LegacyStyle();
                        ParseStyleSection(lines, ref index, featureSetting.StyleSettings, featureSetting.FeatureType);
                    }
                    else
                    {
                        if (line.StartsWith("[CosmeticFeature"))
                        {
                            index--;   // rewind
                            return;
                        }

                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            // "Point" names (case-sensitive prefix) such as "Point3_X" fill
                            // placeholders made by TOTALPOINTS, which must come first.
                            if (name.StartsWith("Point"))
                            {
                                ParsePointCoordinate(featureSetting, name, value);
                            }
                            else
                            {
                                switch (name.ToUpper())
                                {
                                    case "TEXT":
                                        // Feature text may be a "PROP:<id>#<key>" database
                                        // reference; anything else is kept as written.
                                        featureSetting.Text = ParseMapPropertyValue(value);
                                        break;
                                    case "FEATURETYPE":
                                        featureSetting.FeatureType = ParseFeatureType(value);
                                        break;
                                    case "LINELENGTH":
                                        featureSetting.LineLength = ValidDouble(value);
                                        break;
                                    case "STYLEOVERRIDE":
                                        featureSetting.StyleOverride = ValidBool(value);
                                        break;
                                    case "TOTALPOINTS":
                                        featureSetting.TotalPoints = ValidInt(value);
                                        CreateFeaturePoints(featureSetting);
                                        break;
                                    default:
                                        Console.WriteLine("***** Line was skipped: " + line);
                                        break;
                                }
                            }
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Appends "Point1" up to "Point&lt;n&gt;" placeholders without clearing, so a repeated
        /// TOTALPOINTS adds a second set.
        /// </summary>
        private void CreateFeaturePoints(LegacyCosmeticFeature ftrSettings)
        {
            for (int i = 1; i <= ftrSettings.TotalPoints; i++)
            {
                LegacyPoint point = new LegacyPoint();
                point.SettingsName = "Point" + i.ToString();
                ftrSettings.Points.Add(point);
            }
        }

        /// <summary>
        /// "Point3_Y=41.25" gives key "Point3" and property Y, so the third placeholder gets Y
        /// 41.25. Names without '_' or without a placeholder are ignored without a message.
        /// </summary>
        private void ParsePointCoordinate(LegacyCosmeticFeature ftrSettings, string name, string value)
        {
            int i = name.IndexOf('_');
            if (i >= 0)
            {
                string key = name.Substring(0, i);
                LegacyPoint point = ftrSettings.Points.Find(pt => pt.SettingsName == key);
                if (point != null)
                {
                    switch (name.Substring(i + 1).ToUpper())
                    {
                        case "X":
                            point.X = ValidDouble(value);
                            break;
                        case "Y":
                            point.Y = ValidDouble(value);
                            break;
                        default:
                            Console.WriteLine("***** Point name/value pair was skipped: " + name + " = " + value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Reads the [BRANCHINFO] block. Two fixed sub-headers are handed to their own parsers:
        /// [BRANCHINFO_LAYERINFO] to the layer parser and [BRANCHINFO_BRANCHDATA] to the branch
        /// data parser. Other lines supply range colours, institution and holding-company entries,
        /// and scalar options. Unlike the other section loops, the name/value step sits inside the
        /// switch's default case, so header lines never reach it.
        /// </summary>
        private void ParseBranchInfoSection(string[] lines, ref int index)
        {
            this.MapInfoSettings.BranchInfoSettings = new LegacyBranchInfo();
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[BRANCHINFO]":
                        this.MapInfoSettings.BranchInfoSettings.SettingsName = line;
                        break;

                    case "[BRANCHINFO_LAYERINFO]":
                        // Reuses the layer parser. It returns one line before
                        // [BRANCHINFO_BRANCHDATA] or a top-level header, and the index++ below
                        // moves onto that line for the next pass.
                        this.MapInfoSettings.BranchInfoSettings.LayerInfo = ParseLayerSection(lines, ref index);
                        break;

                    case "[BRANCHINFO_BRANCHDATA]":
                        this.MapInfoSettings.BranchInfoSettings.BranchData = ParseBranchDataSection(lines, ref index);
                        break;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            // Every name starting with RANGE and ending with COLOR appends one
                            // colour, in file order. "Range1Color=255" then "Range2Color=65280"
                            // give the list [255, 65280]; the number in the name is not used.
                            if (name.ToUpper().StartsWith("RANGE") && name.ToUpper().EndsWith("COLOR"))
                            {
                                this.MapInfoSettings.BranchInfoSettings.RangeColors.Add(ValidInt(value));
                            }
                            else if (name.ToUpper().StartsWith("INST"))
                            {
                                // "Inst" and "Hc" names fill placeholders created by TOTALINST and
                                // TOTALHC, so those counts must appear first. Because these prefix
                                // tests run before the switch, they claim any name starting INST
                                // or HC.
                                ParseBranchInstitutionSettings(this.MapInfoSettings.BranchInfoSettings, name, value);
                            }
                            else if (name.ToUpper().StartsWith("HC"))
                            {
                                ParseBranchHoldingCompanySettings(this.MapInfoSettings.BranchInfoSettings, name, value);
                            }
                            else 
                            {
                                switch (name.ToUpper())
                                {
                                    case "GRADUATED":
                                        this.MapInfoSettings.BranchInfoSettings.Graduated = ValidBool(value);
                                        break;

                                    case "SHOWRESTASONECOLOR":
                                        this.MapInfoSettings.BranchInfoSettings.ShowRestAsOneColor = ValidBool(value);
                                        break;

                                    case "ONECOLORTYPE":
                                        this.MapInfoSettings.BranchInfoSettings.OneColorType = ParseOneColorType(value);
                                        break;

                                    case "COLORMETHOD":
                                        this.MapInfoSettings.BranchInfoSettings.ColorMethod = ValidInt(value);
                                        break;

                                    case "COLORBY":
                                        this.MapInfoSettings.BranchInfoSettings.ColorBy = ValidInt(value);
                                        break;

                                    case "LABELBY":
                                        this.MapInfoSettings.BranchInfoSettings.LabelBy = ValidInt(value);
                                        break;

                                    case "RESTCOLOR":
                                        this.MapInfoSettings.BranchInfoSettings.RestColor = ValidInt(value);
                                        break;

                                    case "MAXNOOFCOLOR":
                                        this.MapInfoSettings.BranchInfoSettings.MaxNoOfColor = ValidShort(value);
                                        break;

                                    case "BRANCHDATASOURCE":
                                        this.MapInfoSettings.BranchInfoSettings.BranchDataSource = value;
                                        break;

                                    case "FILTERIDTYPE":
                                        this.MapInfoSettings.BranchInfoSettings.FilterIdType = ParseFilterType(value);
                                        break;

                                    case "FILTERIDS":
                                        this.MapInfoSettings.BranchInfoSettings.FilterIds = value;
                                        break;

                                    case "CUSTOMBRANCHLAYERINFO":
                                        this.MapInfoSettings.BranchInfoSettings.CustomBranchLayerInfo = ValidBool(value);
                                        break;

                                    case "CUSTOMBRANCHDATAINFO":
                                        this.MapInfoSettings.BranchInfoSettings.CustomBranchDataInfo = ValidBool(value);
                                        break;

                                    case "TOTALHC":
                                        this.MapInfoSettings.BranchInfoSettings.TotalHc = ValidInt(value);
                                        //  added for new count
                                        CreateBranchHoldingCompanies(this.MapInfoSettings.BranchInfoSettings);
                                        break;

                                    case "TOTALINST":
                                        this.MapInfoSettings.BranchInfoSettings.TotalInst = ValidInt(value);
                                        //  added for new count
                                        CreateBranchInstitutions(this.MapInfoSettings.BranchInfoSettings);
                                        break;

                                    default:
                                        Console.WriteLine("***** Line was skipped: " + line);
                                        break;
                                }
                            }
                        }
                        break;
                }

                index++;
            }
        }
        /// <summary>
        /// Non-numeric text gives Institution; numeric text is cast through Enum.Parse even if it
        /// names no member.
        /// </summary>
        private LegacyFilterType ParseFilterType(string value)
        {
            LegacyFilterType filterType = LegacyFilterType.Institution;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                filterType = (LegacyFilterType)Enum.Parse(typeof(LegacyFilterType), value);
            }
            return filterType;
        }

        /// <summary>
        /// Non-numeric text gives AllBranches; numeric text is cast through Enum.Parse even if it
        /// names no member.
        /// </summary>
        private LegacyOneColorType ParseOneColorType(string value)
        {
            LegacyOneColorType oneColorType = LegacyOneColorType.AllBranches;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                oneColorType = (LegacyOneColorType)Enum.Parse(typeof(LegacyOneColorType), value);
            }
            return oneColorType;
        }

        /// <summary>
        /// Names the placeholders "Inst1" up to "Inst&lt;n&gt;". ParseBranchInstitutionSettings
        /// matches full line names against them exactly.
        /// </summary>
        private void CreateBranchInstitutions(LegacyBranchInfo branchSettings)
        {
            for (int i = 1; i <= branchSettings.TotalInst; i++)
            {
                LegacyBranchID id = new LegacyBranchID();
                id.SettingsName = "Inst" + i.ToString();
                branchSettings.Institutions.Add(id);
            }
        }

        /// <summary>
        /// The whole name must equal a placeholder, case-sensitively, e.g. "Inst2". The value is
        /// fixed-width: the first 10 characters are the ID and the rest, trimmed, is the name.
        /// "0000012345 Sample Name" gives ID "0000012345" and name "Sample Name". Values of 10
        /// characters or fewer are ignored.
        /// </summary>
        private void ParseBranchInstitutionSettings(LegacyBranchInfo branchSettings, string name, string value)
        {
            LegacyBranchID id = branchSettings.Institutions.Find(ips => ips.SettingsName == name);
            if (id != null && value.Length > 10)
            {
                id.BranchID = value.Substring(0, 10);
                id.BranchName = value.Substring(10).Trim();
            }
        }

        /// <summary>
        /// Names the placeholders "Hc1" up to "Hc&lt;n&gt;"; ParseBranchHoldingCompanySettings
        /// matches full line names against them exactly.
        /// </summary>
        private void CreateBranchHoldingCompanies(LegacyBranchInfo branchSettings)
        {
            for (int i = 1; i <= branchSettings.TotalHc; i++)
            {
                LegacyBranchID id = new LegacyBranchID();
                id.SettingsName = "Hc" + i.ToString();
                branchSettings.HoldingCompanies.Add(id);
            }
        }

        /// <summary>
        /// Same fixed-width rule as for institutions: a 10-character ID, then the trimmed name, and
        /// values no longer than 10 characters are ignored.
        /// </summary>
        private void ParseBranchHoldingCompanySettings(LegacyBranchInfo branchSettings, string name, string value)
        {
            LegacyBranchID id = branchSettings.HoldingCompanies.Find(ips => ips.SettingsName == name);
            if (id != null && value.Length > 10)
            {
                id.BranchID = value.Substring(0, 10);
                id.BranchName = value.Substring(10).Trim();
            }
        }

        /// <summary>
        /// Builds and returns a LegacyBranchData from the [BRANCHINFO_BRANCHDATA] block: geography,
        /// size and name/ID strings, plus category numbers. It stops before the top-level headers
        /// the switch lists or at the end of the array, and leaves the index one line back for the
        /// caller.
        /// </summary>
        private LegacyBranchData ParseBranchDataSection(string[] lines, ref int index)
        {
            string sectionName = lines[index].Trim();

            LegacyBranchData dataSetting = new LegacyBranchData();
            dataSetting.SettingsName = sectionName;

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                // Its stop headers are [LAYERINFO], [THEMEINFO], [CUSTLABEL], [COSMETICINFO] and
                // any "[LAYOUTINFO" header. Other bracketed lines have no '=' and are simply
                // passed over.
                switch (line.ToUpper())
                {
                    case "[LAYERINFO]":
                        index--;   // rewind
                        return dataSetting;

                    case "[THEMEINFO]":
                        index--;   // rewind
                        return dataSetting;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return dataSetting;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return dataSetting;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return dataSetting;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), sectionName, true) != 0)
                {
                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        switch (name.ToUpper())
                        {
                            case "GEOSTRING":
                                dataSetting.GeoString = value;
                                break;

                            case "GEOTYPE":
                                dataSetting.GeoType = ParseGeoType(value);
                                break;

                            case "SIZEMETHOD":
                                dataSetting.SizeMethod = ParseSizeMethod(value);
                                break;

                            case "SIZE1":
                                dataSetting.Size1 = ValidDouble(value);
                                break;

                            case "SIZE2":
                                dataSetting.Size2 = ValidDouble(value);
                                break;

                            case "NAMESTRING":
                                dataSetting.NameString = value;
                                break;

                            case "NAMECATEGORY":
                                dataSetting.NameCategory = ValidInt(value);
                                break;

                            case "IDSTRING":
                                dataSetting.IdString = value;
                                break;

                            case "IDCATEGORY":
                                dataSetting.IdCategory = ValidInt(value);
                                break;

                            case "AGENCYSTRING":
                                dataSetting.AgencyString = value;
                                break;

                            case "BANKTYPESTRING":
                                dataSetting.BankTypeString = value;
                                break;

                            default:
                                Console.WriteLine("***** Line was skipped: " + line);
                                break;
                        }
                    }
                }

                index++;
            }

            return dataSetting;
        }

        /// <summary>
        /// Non-numeric text gives All; numeric text is cast through Enum.Parse even if it names no
        /// member.
        /// </summary>
        private LegacyGeoType ParseGeoType(string value)
        {
            LegacyGeoType geoType = LegacyGeoType.All;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                geoType = (LegacyGeoType)Enum.Parse(typeof(LegacyGeoType), value);
            }
            return geoType;
        }

        /// <summary>
        /// Non-numeric text gives All; numeric text is cast through Enum.Parse even if it names no
        /// member.
        /// </summary>
        private LegacySizeMethod ParseSizeMethod(string value)
        {
            LegacySizeMethod methodType = LegacySizeMethod.All;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                methodType = (LegacySizeMethod)Enum.Parse(typeof(LegacySizeMethod), value);
            }
            return methodType;
        }

        /// <summary>
        /// Reads a "[LAYOUTINFO..." block: title, printer orientation, the title font and
        /// LayoutItem placeholders and values. It ends at the listed top-level headers or at the
        /// end of the array.
        /// </summary>
        private void ParseLayoutInfoSection(string[] lines, ref int index)
        {
            this.MapInfoSettings.LayoutInfoSettings = new LegacyLayoutInfo();
            this.MapInfoSettings.LayoutInfoSettings.TotalItems = 0;
            // The title style object is created up front because the FONT* keys write into it
            // directly, with no lazy check.
            this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings = new LegacyStyleText();
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    default:
                        // Another "[LAYOUTINFO" header does not end the section. It only
                        // overwrites SettingsName, so several layout headers in a row merge into
                        // one LegacyLayoutInfo.
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            this.MapInfoSettings.LayoutInfoSettings.SettingsName = line;
                            this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.SettingsName = "[Title Style]";
                            break;
                        }
                        //  This reads the equal sign to separate the name value pair.
                        iEquals = line.IndexOf('=');
                        if (iEquals >= 0)
                        {
                            name = line.Substring(0, iEquals);
                            value = line.Substring(iEquals + 1);
                            // "LayoutItem" names (case-sensitive prefix) fill placeholders created
                            // by TOTALITEMS, which must come first.
                            if (name.StartsWith("LayoutItem"))
                            {
                                ParseLayoutItemSettings(this.MapInfoSettings.LayoutInfoSettings, name, value);
                            }
                            else
                            {
                                switch (name.ToUpper())
                                {
                                    case "TOTALITEMS":
                                        this.MapInfoSettings.LayoutInfoSettings.TotalItems = ValidInt(value);
                                        CreateLayoutItems(this.MapInfoSettings.LayoutInfoSettings);
                                        break;
                                    case "TITLE":
                                        this.MapInfoSettings.LayoutInfoSettings.Title = RestoreSingleQuotes(value);
                                        break;
                                    case "PRINTERORIENTATION":
                                        this.MapInfoSettings.LayoutInfoSettings.PrinterOrientation = ParsePrinterOrientation(value);
                                        break;
                                    // The FONT* keys of the layout block become the title style's
                                    // TextFont_* and colour fields.
                                    case "FONTBOLD":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Bold = ValidBool(value);
                                        break;
                                    case "FONTCHARSET":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Charset = ValidInt(value);
                                        break;
                                    case "FONTITALIC":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Italic = ValidBool(value);
                                        break;
                                    case "FONTNAME":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Name = value;
                                        break;
                                    case "FONTSIZE":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Size = ValidDouble(value);
                                        break;
                                    case "FONTSTRIKETHROUGH":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Strikethrough = ValidBool(value);
                                        break;
                                    case "FONTUNDERLINE":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Underline = ValidBool(value);
                                        break;
                                    case "FONTWEIGHT":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFont_Weight = ValidInt(value);
                                        break;
                                    case "FONTCOLOR":
                                        this.MapInfoSettings.LayoutInfoSettings.TitleStyleSettings.TextFontColor = ValidInt(value);
                                        break;
                                    default:
                                        Console.WriteLine("***** Line was skipped: " + line);
                                        break;
                                }
                            }
                        }
                        break;
                }

                index++;
            }
        }

        /// <summary>
        /// Non-numeric text gives Landscape; numeric text is cast through Enum.Parse even if it
        /// names no member.
        /// </summary>
        private LegacyLayoutPrinterOrientation ParsePrinterOrientation(string value)
        {
            LegacyLayoutPrinterOrientation orientationType = LegacyLayoutPrinterOrientation.Landscape;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                orientationType = (LegacyLayoutPrinterOrientation)Enum.Parse(typeof(LegacyLayoutPrinterOrientation), value);
            }
            return orientationType;
        }

        /// <summary>
        /// Appends "LayoutItem1" up to "LayoutItem&lt;n&gt;" placeholders without clearing the
        /// list.
        /// </summary>
        private void CreateLayoutItems(LegacyLayoutInfo layoutSettings)
        {
            for (int i = 1; i <= layoutSettings.TotalItems; i++)
            {
                LegacyLayoutItem layoutItem = new LegacyLayoutItem();
                layoutItem.SettingsName = "LayoutItem" + i.ToString();
                layoutSettings.LayoutItems.Add(layoutItem);
            }
        }

        /// <summary>
        /// "LayoutItem2_Width=300" gives key "LayoutItem2" and property WIDTH. Names without '_',
        /// or whose key matches no placeholder (case-sensitive), are ignored without a message.
        /// </summary>
        private void ParseLayoutItemSettings(LegacyLayoutInfo layoutSettings, string name, string value)
        {
            int i = name.IndexOf('_');
            if (i >= 0)
            {
                string key = name.Substring(0, i);
                LegacyLayoutItem layoutItem = layoutSettings.LayoutItems.Find(li => li.SettingsName == key);
                if (layoutItem != null)
                {
                    switch (name.Substring(i + 1).ToUpper())
                    {
                        case "KEY":
                            layoutItem.Key = value;
                            break;
                        case "VISIBLE":
                            layoutItem.Visible = ValidBool(value);
                            break;
                        case "TYPE":
                            layoutItem.LayoutType = ParseLayoutType(value);
                            break;
                        case "SUBTYPE":
                            // The item subtype is read with the theme type parser, so it falls
                            // back to RangeSolid for non-numeric text.
                            layoutItem.ThemeType = ParseThemeType(value);
                            break;
                        case "LEFT":
                            layoutItem.Left = ValidInt(value);
                            break;
                        case "TOP":
                            layoutItem.Top = ValidInt(value);
                            break;
                        case "WIDTH":
                            layoutItem.Width = ValidInt(value);
                            break;
                        case "HEIGHT":
                            layoutItem.Height = ValidInt(value);
                            break;
                        default:
                            Console.WriteLine("***** LayoutItem name/value pair was skipped: " + name + " = " + value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Non-numeric text gives LayerLegend; numeric text is cast through Enum.Parse even if it
        /// names no member.
        /// </summary>
        private LegacyLayoutType ParseLayoutType(string value)
        {
            LegacyLayoutType layoutType = LegacyLayoutType.LayerLegend;
            int iValue = 0;
            if (Int32.TryParse(value, out iValue))
            {
                layoutType = (LegacyLayoutType)Enum.Parse(typeof(LegacyLayoutType), value);
            }
            return layoutType;
        }

        /// <summary>
        /// Records the style header, then creates the one style part that matches the feature type
        /// and hands the same index on to its parser. The index moves on only through those
        /// parsers.
        /// </summary>
        private void ParseStyleSection(string[] lines, ref int index, LegacyStyle styleSettings, LegacyFeatureType ftrType)
        {
            string sectionName = lines[index].Trim();
            styleSettings.SettingsName = sectionName;

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            // A feature type outside the four cases, such as Unknown, creates no part and leaves
            // the index on the header.
            switch (ftrType)
            {
                case LegacyFeatureType.Symbol:
                    styleSettings.SymbolSettings = new LegacyStyleSymbol();
                    ParseStyleSymbol(lines, ref index, styleSettings.SymbolSettings, sectionName);
                    break;

                case LegacyFeatureType.Line:
                    styleSettings.LineSettings = new LegacyStyleLine();
                    ParseStyleLine(lines, ref index, styleSettings.LineSettings, sectionName);
                    break;

                case LegacyFeatureType.Region:
                    styleSettings.RegionSettings = new LegacyStyleRegion();
                    ParseStyleRegion(lines, ref index, styleSettings.RegionSettings, sectionName);
                    break;

                case LegacyFeatureType.Text:
                    styleSettings.TextSettings = new LegacyStyleText();
                    ParseStyleText(lines, ref index, styleSettings.TextSettings, sectionName);
                    break;
            }
        }

        /// <summary>
        /// Fills a symbol style from the lines after its header. It stops before a top-level
        /// header, [BRANCHINFO_BRANCHDATA], or any line starting "[Layer" or "[CosmeticFeature".
        /// That leaves the index one line back, so the layer or cosmetic loop that called it gets
        /// the next header.
        /// </summary>
        private void ParseStyleSymbol(string[] lines, ref int index, LegacyStyleSymbol styleSettings, string style)
        {
            char[] charsToTrim = { '[', ']' };
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO_BRANCHDATA]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                // The style's own header is skipped by comparing its bracket-trimmed text,
                // ignoring case, with the name passed in.
                if (string.Compare(line.Trim(charsToTrim), style, true) != 0)
                {
                    if (line.StartsWith("[Layer") || line.StartsWith("[CosmeticFeature"))
                    {
                        index--;   // rewind
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        switch (name.ToUpper())
                        {
                            case "SYMBOLTYPE":
                                // The style part's SettingsName is set only when SYMBOLTYPE is
                                // read. A block lacking that key keeps whatever name the part
                                // started with.
                                styleSettings.SettingsName = "[" + style + "]";
                                styleSettings.SymbolType = ParseSymbolType(value);
                                break;
                            case "SYMBOLBITMAPCOLOR":
                                styleSettings.SymbolBitmapColor = ValidInt(value);
                                break;
                            case "SYMBOLBITMAPNAME":
                                styleSettings.SymbolBitmapName = value;
                                break;
                            case "SYMBOLBITMAPOVERRIDECOLOR":
                                styleSettings.SymbolBitmapOverrideColor = ValidBool(value);
                                break;
                            case "SYMBOLBITMAPSIZE":
                                styleSettings.SymbolBitmapSize = ValidInt(value);
                                break;
                            case "SYMBOLBITMAPTRANSPARENT":
                                styleSettings.SymbolBitmapTransparent = ValidBool(value);
                                break;
                            case "SYMBOLCHARACTER":
                                styleSettings.SymbolCharacter = ValidInt(value);
                                break;
                            case "SYMBOLFONT_BOLD":
                                styleSettings.SymbolFont_Bold = ValidBool(value);
                                break;
                            case "SYMBOLFONT_ITALIC":
                                styleSettings.SymbolFont_Italic = ValidBool(value);
                                break;
                            case "SYMBOLFONT_STRIKETHROUGH":
                                styleSettings.SymbolFont_Strikethrough = ValidBool(value);
                                break;
                            case "SYMBOLFONT_UNDERLINE":
                                styleSettings.SymbolFont_Underline = ValidBool(value);
                                break;
                            case "SYMBOLFONT_CHARSET":
                                styleSettings.SymbolFont_Charset = ValidInt(value);
                                break;
                            case "SYMBOLFONT_NAME":
                                styleSettings.SymbolFont_Name = value;
                                break;
                            case "SYMBOLFONT_SIZE":
                                styleSettings.SymbolFont_Size = ValidDouble(value);
                                break;
                            case "SYMBOLFONT_WEIGHT":
                                styleSettings.SymbolFont_Weight = ValidInt(value);
                                break;
                            case "SYMBOLFONTBACKCOLOR":
                                styleSettings.SymbolFontBackColor = ValidInt(value);
                                break;
                            case "SYMBOLFONTCOLOR":
                                styleSettings.SymbolFontColor = ValidInt(value);
                                break;
                            case "SYMBOLFONTHALO":
                                styleSettings.SymbolFontHalo = ValidBool(value);
                                break;
                            case "SYMBOLFONTOPAQUE":
                                styleSettings.SymbolFontOpaque = ValidBool(value);
                                break;
                            case "SYMBOLFONTROTATION":
                                styleSettings.SymbolFontRotation = ValidInt(value);
                                break;
                            case "SYMBOLFONTSHADOW":
                                styleSettings.SymbolFontShadow = ValidBool(value);
                                break;
                            case "SYMBOLVECTORCOLOR":
                                styleSettings.SymbolVectorColor = ValidInt(value);
                                break;
                            case "SYMBOLVECTORSIZE":
                                styleSettings.SymbolVectorSize = ValidInt(value);
                                break;
                            default:
                                Console.WriteLine("***** Line was skipped: " + line);
                                break;
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Reads symbol settings starting at the given line. The index is a copy, so the caller's
        /// position does not change. Unlike ParseStyleSymbol it does not stop at section headers;
        /// it runs to the end of the array or to a line starting exactly "[Layer]".
        /// </summary>
        internal LegacyStyleSymbol ParseCoordinateStyleSymbol(string[] lines, int index)
        {
            LegacyStyleSymbol style = new LegacyStyleSymbol();
            string sectionName = lines[index].Trim();

            char[] charsToTrim = { '[', ']' };
            sectionName = sectionName.Trim(charsToTrim);
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();
                // Only the literal "[Layer]" prefix stops the scan. Numbered headers like
                // "[Layer1]" do not, and their name/value lines are read against the symbol keys
                // and printed as skipped.
                if (line.StartsWith("[Layer]"))
                {   // We cannot go beyond the first layer!
                    index--;   // rewind
                    break;
                }

                //  This reads the equal sign to separate the name value pair.
                iEquals = line.IndexOf('=');
                if (iEquals >= 0)
                {
                    name = line.Substring(0, iEquals);
                    value = line.Substring(iEquals + 1);
                    switch (name.ToUpper())
                    {
                        case "SYMBOLTYPE":
                            style.SettingsName = "[" + sectionName + "]";
                            style.SymbolType = ParseSymbolType(value);
                            break;
                        case "SYMBOLBITMAPCOLOR":
                            style.SymbolBitmapColor = ValidInt(value);
                            break;
                        case "SYMBOLBITMAPNAME":
                            style.SymbolBitmapName = value;
                            break;
                        case "SYMBOLBITMAPOVERRIDECOLOR":
                            style.SymbolBitmapOverrideColor = ValidBool(value);
                            break;
                        case "SYMBOLBITMAPSIZE":
                            style.SymbolBitmapSize = ValidInt(value);
                            break;
                        case "SYMBOLBITMAPTRANSPARENT":
                            style.SymbolBitmapTransparent = ValidBool(value);
                            break;
                        case "SYMBOLCHARACTER":
                            style.SymbolCharacter = ValidInt(value);
                            break;
                        case "SYMBOLFONT_BOLD":
                            style.SymbolFont_Bold = ValidBool(value);
                            break;
                        case "SYMBOLFONT_ITALIC":
                            style.SymbolFont_Italic = ValidBool(value);
                            break;
                        case "SYMBOLFONT_STRIKETHROUGH":
                            style.SymbolFont_Strikethrough = ValidBool(value);
                            break;
                        case "SYMBOLFONT_UNDERLINE":
                            style.SymbolFont_Underline = ValidBool(value);
                            break;
                        case "SYMBOLFONT_CHARSET":
                            style.SymbolFont_Charset = ValidInt(value);
                            break;
                        case "SYMBOLFONT_NAME":
                            style.SymbolFont_Name = value;
                            break;
                        case "SYMBOLFONT_SIZE":
                            style.SymbolFont_Size = ValidDouble(value);
                            break;
                        case "SYMBOLFONT_WEIGHT":
                            style.SymbolFont_Weight = ValidInt(value);
                            break;
                        case "SYMBOLFONTBACKCOLOR":
                            style.SymbolFontBackColor = ValidInt(value);
                            break;
                        case "SYMBOLFONTCOLOR":
                            style.SymbolFontColor = ValidInt(value);
                            break;
                        case "SYMBOLFONTHALO":
                            style.SymbolFontHalo = ValidBool(value);
                            break;
                        case "SYMBOLFONTOPAQUE":
                            style.SymbolFontOpaque = ValidBool(value);
                            break;
                        case "SYMBOLFONTROTATION":
                            style.SymbolFontRotation = ValidInt(value);
                            break;
                        case "SYMBOLFONTSHADOW":
                            style.SymbolFontShadow = ValidBool(value);
                            break;
                        case "SYMBOLVECTORCOLOR":
                            style.SymbolVectorColor = ValidInt(value);
                            break;
                        case "SYMBOLVECTORSIZE":
                            style.SymbolVectorSize = ValidInt(value);
                            break;
                        default:
                            Console.WriteLine("***** Line was skipped: " + line);
                            break;
                    }
                }

                index++;
            }

            return style;
        }

        /// <summary>
        /// Non-numeric text gives Font; numeric text is cast through Enum.Parse even if it names no
        /// member.
        /// </summary>
        private LegacySymbolType ParseSymbolType(string value)
        {
            LegacySymbolType symbolType = LegacySymbolType.Font;
            int iValue = 0;
            if (int.TryParse(value, out iValue))
            {
                symbolType = (LegacySymbolType)Enum.Parse(typeof(LegacySymbolType), value);
            }
            return symbolType;
        }

        /// <summary>
        /// Fills a line style, with the same stop rules as ParseStyleSymbol. SettingsName is set
        /// only when LINECOLOR is read.
        /// </summary>
        private void ParseStyleLine(string[] lines, ref int index, LegacyStyleLine styleSettings, string style)
        {
            char[] charsToTrim = { '[', ']' };
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO_BRANCHDATA]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), style, true) != 0)
                {
                    if (line.StartsWith("[Layer") || line.StartsWith("[CosmeticFeature"))
                    {
                        index--;   // rewind
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        switch (name.ToUpper())
                        {
                            case "LINECOLOR":
                                styleSettings.SettingsName = "[" + style + "]";
                                styleSettings.LineColor = ValidInt(value);
                                break;
                            case "LINESTYLE":
                                styleSettings.LineStyle = ValidInt(value);
                                // Line style 1 is stored as 2, the same substitution applied to
                                // region border styles.
                                if (styleSettings.LineStyle == 1)
                                {   // Not allowed, change to 2
                                    styleSettings.LineStyle = 2;
                                }
                                break;
                            case "LINEWIDTH":
                                styleSettings.LineWidth = ValidInt(value);
                                break;
                            default:
                                Console.WriteLine("***** Line was skipped: " + line);
                                break;
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Fills a region style, with the same stop rules as ParseStyleSymbol. SettingsName is set
        /// only when REGIONBACKCOLOR is read.
        /// </summary>
        private void ParseStyleRegion(string[] lines, ref int index, LegacyStyleRegion styleSettings, string style)
        {
            char[] charsToTrim = { '[', ']' };
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO_BRANCHDATA]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), style, true) != 0)
                {
                    if (line.StartsWith("[Layer") || line.StartsWith("[CosmeticFeature"))
                    {
                        index--;   // rewind
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        switch (name.ToUpper())
                        {
                            case "REGIONBACKCOLOR":
                                styleSettings.SettingsName = "[" + style + "]";
                                styleSettings.RegionBackColor = ValidInt(value);
                                break;
                            case "REGIONBORDERSTYLE":
                                styleSettings.RegionBorderStyle = ValidInt(value);
                                // Border style 1 is replaced by 2, as in the
                                // OTHERSTYLE_BORDERSTYLE case of the theme settings.
                                if (styleSettings.RegionBorderStyle == 1)
                                {   // Not allowed, change to 2
                                    styleSettings.RegionBorderStyle = 2;
                                }
                                break;
                            case "REGIONBORDERWIDTH":
                                styleSettings.RegionBorderWidth = ValidInt(value);
                                break;
                            case "REGIONCOLOR":
                                styleSettings.RegionColor = ValidInt(value);
                                break;
                            case "REGIONBORDERCOLOR":
                                styleSettings.RegionBorderColor = ValidInt(value);
                                break;
                            case "REGIONBORDERWIDTHUNIT":
                                styleSettings.RegionBorderWidthUnit = ValidInt(value);
                                break;
                            case "REGIONPATTERN":
                                styleSettings.RegionPattern = ValidInt(value);
                                break;
                            case "REGIONTRANSPARENT":
                                styleSettings.RegionTransparent = ValidBool(value);
                                break;
                            default:
                                Console.WriteLine("***** Line was skipped: " + line);
                                break;
                        }
                    }
                }

                index++;
            }
        }

        /// <summary>
        /// Fills a text style from the lines after its header. It serves layer, cosmetic, custom
        /// label and legend styles. SettingsName is set only when TEXTFONT_BOLD is read.
        /// </summary>
        private void ParseStyleText(string[] lines, ref int index, LegacyStyleText styleSettings, string style)
        {
            char[] charsToTrim = { '[', ']' };
            int iFirstLine = index;
            string line = string.Empty;
            int iEquals = -1;
            string name = string.Empty;
            string value = string.Empty;

            index = iFirstLine;
            while (index < lines.Length)
            {
                line = lines[index].Trim();

                switch (line.ToUpper())
                {
                    case "[THEMEINFO]":
                        index--;   // rewind
                        return;

                    case "[LAYERINFO]":
                        index--;   // rewind
                        return;

                    case "[CUSTLABEL]":
                        index--;   // rewind
                        return;

                    case "[COSMETICINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO]":
                        index--;   // rewind
                        return;

                    case "[BRANCHINFO_BRANCHDATA]":
                        index--;   // rewind
                        return;

                    default:
                        if (line.ToUpper().StartsWith("[LAYOUTINFO"))
                        {
                            index--;   // rewind
                            return;
                        }
                        break;
                }

                if (string.Compare(line.Trim(charsToTrim), style, true) != 0)
                {
                    // Besides layer and cosmetic headers, a "[Theme" line ends the style. This is
                    // what returns control to ParseThemeLegendSection when a legend's title style
                    // is followed by "[Theme1_Legend_SubTitleStyle]"; the rewind lets that loop
                    // handle the header.
                    if (line.StartsWith("[Layer") || line.StartsWith("[CosmeticFeature") || line.StartsWith("[Theme"))
                    {   // This should not have happened!
                        index--;   // rewind
                        return;
                    }

                    //  This reads the equal sign to separate the name value pair.
                    iEquals = line.IndexOf('=');
                    if (iEquals >= 0)
                    {
                        name = line.Substring(0, iEquals);
                        value = line.Substring(iEquals + 1);
                        switch (name.ToUpper())
                        {
                            case "TEXTFONT_BOLD":
                                styleSettings.SettingsName = "[" + style + "]";
                                styleSettings.TextFont_Bold = ValidBool(value);
                                break;
                            case "TEXTFONT_CHARSET":
                                styleSettings.TextFont_Charset = ValidInt(value);
                                break;
                            case "TEXTFONT_ITALIC":
                                styleSettings.TextFont_Italic = ValidBool(value);
                                break;
                            case "TEXTFONT_NAME":
                                styleSettings.TextFont_Name = value;
                                break;
                            case "TEXTFONT_SIZE":
                                styleSettings.TextFont_Size = ValidDouble(value);
                                break;
                            case "TEXTFONT_STRIKETHROUGH":
                                styleSettings.TextFont_Strikethrough = ValidBool(value);
                                break;
                            case "TEXTFONT_UNDERLINE":
                                styleSettings.TextFont_Underline = ValidBool(value);
                                break;
                            case "TEXTFONT_WEIGHT":
                                styleSettings.TextFont_Weight = ValidInt(value);
                                break;
                            case "TEXTFONTBACKCOLOR":
                                styleSettings.TextFontBackColor = ValidInt(value);
                                break;
                            case "TEXTFONTCOLOR":
                                styleSettings.TextFontColor = ValidInt(value);
                                break;
                            case "TEXTFONTROTATION":
                                styleSettings.TextFontRotation = ValidInt(value);
                                break;
                            case "TEXTFONTALLCAPS":
                                styleSettings.TextFontAllCaps = ValidBool(value);
                                break;
                            case "TEXTFONTDBLSPACE":
                                styleSettings.TextFontDblSpace = ValidBool(value);
                                break;
                            case "TEXTFONTHALO":
                                styleSettings.TextFontHalo = ValidBool(value);
                                break;
                            case "TEXTFONTOPAQUE":
                                styleSettings.TextFontOpaque = ValidBool(value);
                                break;
                            case "TEXTFONTSHADOW":
                                styleSettings.TextFontShadow = ValidBool(value);
                                break;
                            default:
                                Console.WriteLine("***** Line was skipped: " + line);
                                break;
                        }
                    }
                }

                index++;
            }
        }

        //  This exists to take care of values that are derived from property values
        private string ParseMapPropertyValue(string value)
        {
            // Values in the form "PROP:<id>#<key>" (the prefix in any case) are replaced by the
            // text GetMapPropsValueFromDB returns for that key and id. Anything else is returned
            // unchanged. The input must not be null, since ToUpper is called on it; the callers
            // pass substrings or check for empty first.
            string mapPropValue = value;

            // "PROP:42#Legend" gives tmpStr "42#Legend", '#' at 2, id 42 and key "Legend".
            // "PROP:#Legend" fails the integer parse, and "PROP:42#" has no key, so both come back
            // unchanged.
            if (mapPropValue.ToUpper().StartsWith("PROP:") && mapPropValue.Length > 5)
            {
                string tmpStr = mapPropValue.Substring(5);
                int iIndex = tmpStr.IndexOf('#');
                if (iIndex >= 0)
                {
                    int id = -1;
                    if (Int32.TryParse(tmpStr.Substring(0, iIndex), out id))
                    {
                        if (tmpStr.Length > iIndex + 1)
                        {
                            string key = tmpStr.Substring(iIndex + 1);
                            if (!string.IsNullOrEmpty(key))
                            {   //  Now we're ready to read value from the database.
                                // The database lookup runs once per reference, during parsing. An
                                // empty or null result keeps the original "PROP:..." text, so
                                // callers can receive the reference string itself.
                                string value2 = SQLDBManager.Instance.GetMapPropsValueFromDB(key, id);
                                if (!string.IsNullOrEmpty(value2))
                                {
                                    mapPropValue = value2;
                                }
                            }
                        }
                    }
                }
            }

            return mapPropValue;
        }

        /// <summary>
        /// Character code 5 marks apostrophes in stored texts; each one becomes a single quote.
        /// </summary>
        private string RestoreSingleQuotes(string value)
        {
            Char actualQuote = Convert.ToChar(5);
            return value.Replace(actualQuote, '\'');
        }

        /// <summary>
        /// Parses with the current culture. Unparsable or out-of-range text gives zero.
        /// </summary>
        private decimal ValidDecimal(string value)
        {
            decimal newValue = new decimal();
            if (decimal.TryParse(value, out newValue))
            {
                return newValue;
            }
            return decimal.Zero;
        }

        /// <summary>
        /// Parses with the current culture, so "1,5" reads differently under different regional
        /// settings. On failure TryParse has already set newValue to 0.0, so both returns give 0.0
        /// for bad text.
        /// </summary>
        private double ValidDouble(string value)
        {
            double newValue = 0.0;
            if (Double.TryParse(value, out newValue))
            {
                return newValue;
            }
            return newValue;
        }

        /// <summary>
        /// Text outside the short range fails the parse. "40000" therefore becomes 0, not a clipped
        /// value.
        /// </summary>
        private short ValidShort(string value)
        {
            short newValue = 0;
            if (short.TryParse(value, out newValue))
            {
                return newValue;
            }
            return newValue;
        }

        /// <summary>
        /// Failed or overflowing text, such as "abc" or "3000000000", gives 0. Leading and trailing
        /// spaces are accepted by TryParse.
        /// </summary>
        private int ValidInt(string value)
        {
            int newValue = 0;
            if (Int32.TryParse(value, out newValue))
            {
                return newValue;
            }
            return newValue;
        }

        /// <summary>
        /// Only "1" and "true" (any case) give true. "0", "false", empty, null and anything else
        /// give false. Values are not trimmed, so a line written "Visible= 1" passes " 1" and reads
        /// as false; "-1" and "yes" are false too.
        /// </summary>
        private bool ValidBool(string value)
        {
            if (string.IsNullOrEmpty(value)) return false;
            if (0 == string.Compare(value, "0", true))
                return false;
            if (0 == string.Compare(value, "1", true))
                return true;
            if (0 == string.Compare(value, "false", true))
                return false;
            if (0 == string.Compare(value, "true", true))
                return true;
            return false;
        }
		#endregion

		#region IDisposable Members

		/// <summary>
		/// Dispose only marks the instance as disposed; no other state is released.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Sets the flag whether called with true or false; the argument is not inspected.
		/// </summary>
		private void Dispose(bool disposing)
		{
			this.disposed = true;
		}

		#endregion
	}
}
