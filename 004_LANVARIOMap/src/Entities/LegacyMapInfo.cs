/*
 * Gathers a saved map's settings: map identity, zoom and center, window and legend sizes, the raw
 * area, filter and manual label strings, the map level, flags for which optional sections exist,
 * and the parsed section objects. Three helpers turn stored values into objects the rest of the
 * program uses: GetAreaType maps MapLevel to AreaType, GetAssessmentAreaList builds
 * UserDefinedSettings from the filter paths, and GetCustomAreaList splits AreaValue into codes and
 * resolves each through SQLDBManager. DebugSettings prints the scalar values and then each nested
 * section that is not null.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using LANVARIO.Map.Manager;
using System.IO;

namespace LANVARIO.Map.Entities
{
    public class LegacyMapInfo : IDisposable
    {
        public string SettingsName { get; set; }
        public string MapName { get; set; }
        public string MapID { get; set; }
        public string OutLineDosName { get; set; }
        public string ClipDosName { get; set; }
        public double Zoom { get; set; }
        public double CenterLat { get; set; }
        public double CenterLon { get; set; }
        /// <summary>
        /// GetAreaType reads MapLevel, not this property.
        /// </summary>
        public LegacyAreaType AreaType { get; set; }
        public bool HideSideLegend { get; set; }
        public int SideLegendWidth { get; set; }
        public int ParentWindowWidth { get; set; }
        public int ParentWindowHeight { get; set; }
        public int AreaYear { get; set; }
        public string UserDataDosNameBase { get; set; }
        public bool Preview { get; set; }
        public string AreaValue { get; set; }
        public string WizFilterValue { get; set; }
        /// <summary>
        /// Raw text form; the parsed form sits in ManualLabelValueSettings, and nothing here
        /// converts one into the other.
        /// </summary>
        public string ManualLabelValue { get; set; }
        public LegacyMapLevel MapLevel { get; set; }
        /// <summary>
        /// These flags are stored alongside the section fields below; this class does not check
        /// them against which fields are null.
        /// </summary>
        public bool ThemeExist { get; set; }
        public bool CustLabelExist { get; set; }
        public bool CosmeticExist { get; set; }
        public bool BranchExist { get; set; }
        public bool LayoutExist { get; set; }
        public bool PrintLayoutExist { get; set; }

        /// <summary>
        /// Section objects are public fields and may be null; DebugSettings checks each before use.
        /// </summary>
        public LegacyLayerInfo LayerInfoSettings;
        public LegacyThemeInfo ThemeInfoSettings;
        public LegacyCustLabel CustLabelSettings;
        public LegacyCosmeticInfo CosmeticInfoSettings;
        public LegacyBranchInfo BranchInfoSettings;
        public LegacyLayoutInfo LayoutInfoSettings;
        public LegacyWizFilterValue WizFilterValueSettings;
        public LegacyManualLabelValue ManualLabelValueSettings;

        #region [Public Method]

        /// <summary>
        /// Maps MapLevel to the matching AreaType; any level other than Tract, County, MSA or State
        /// falls back to Tract, the starting value.
        /// </summary>
        public AreaType GetAreaType()
        {
            AreaType areaType = LANVARIO.Map.Entities.AreaType.Tract;
            switch (MapLevel)
            {
                case LegacyMapLevel.Tract:
                    areaType = LANVARIO.Map.Entities.AreaType.Tract;
                    break;
                case LegacyMapLevel.County:
                    areaType = LANVARIO.Map.Entities.AreaType.County;
                    break;
                case LegacyMapLevel.MSA:
                    areaType = LANVARIO.Map.Entities.AreaType.MSA;
                    break;
                case LegacyMapLevel.State:
                    areaType = LANVARIO.Map.Entities.AreaType.State;
                    break;
                default:
                    break;
            }
            return areaType;
        }

        /// <summary>
        /// Builds one UserDefinedSettings per filter state whose Path yields a file name, e.g. a
        /// path ending in Area1.tab gives Name, NodeData and ParentPath Area1; returns an empty
        /// list when there are no filter settings or states.
        /// </summary>
        public List<UserDefinedSettings> GetAssessmentAreaList()
        {
            List<UserDefinedSettings> assessmentAreaList = new List<UserDefinedSettings>();

            if (this.WizFilterValueSettings != null && this.WizFilterValueSettings.FilterStates != null)
            {
                foreach (LegacyFilterState tempFilterState in this.WizFilterValueSettings.FilterStates)
                {
                    // GetFileNameWithoutExtension returns null for a null path and empty text for
                    // a path ending in a separator; both are skipped by the check below.
                    string areaName = Path.GetFileNameWithoutExtension(tempFilterState.Path);
                    if (!string.IsNullOrEmpty(areaName))
                    {
                        UserDefinedSettings tempSettings = new UserDefinedSettings();
                        // Every entry gets the same fixed values apart from the three name fields;
                        // CensusYear and NodeID stay empty.
                        tempSettings.CensusYear = "";
                        tempSettings.HasChild = "false";
                        tempSettings.ItemType = "3";
                        tempSettings.Name = areaName;
                        tempSettings.NodeData = areaName;
                        tempSettings.NodeID = "";
                        tempSettings.ParentPath = areaName;
                        assessmentAreaList.Add(tempSettings);
                    }
                }
            }

            return assessmentAreaList;
        }

        /// <summary>
        /// Splits AreaValue and turns each trimmed piece into a CustomArea by its length: 2 for a
        /// state, 7 for state plus MSA, 10 for state, MSA and county; returns an empty list when
        /// AreaValue is null or empty.
        /// </summary>
        public List<CustomArea> GetCustomAreaList()
        {
            List<CustomArea> customAreaList = new List<CustomArea>();
            if (!string.IsNullOrEmpty(this.AreaValue))
            {
                // The pieces of AreaValue are separated by the character with code 1.
                char delimiter = (char)1;

                // That control character has no special meaning in a regular expression, so this
                // splits exactly on it; adjacent or trailing delimiters yield empty pieces.
                string[] customAreaValueList = Regex.Split(this.AreaValue, delimiter.ToString());
                string tempString = string.Empty;
                foreach (string customAreaValue in customAreaValueList)
                {
                    CustomArea tempArea = null;
                    tempString = customAreaValue.Trim();
                    // Length is measured after Trim, so surrounding spaces do not change which
                    // case applies.
                    if (tempString.Length == 2)
                    {
                        // State
                        tempArea = SQLDBManager.Instance.GetCustomAreaState(tempString);
                        // When the database returns nothing or an area without StateCode, a
                        // CustomArea is built from the code alone so the entry still carries its
                        // state.
                        if (tempArea == null || string.IsNullOrEmpty(tempArea.StateCode))
                        {
                            tempArea = new CustomArea();
                            tempArea.Type = LANVARIO.Map.Entities.AreaType.State;
                            tempArea.StateCode = tempString;
                        }
                    }
                    else if (tempString.Length == 7)
                    {
                        // MSA
                        tempArea = SQLDBManager.Instance.GetCustomAreaMSA(tempString.Substring(0, 2), tempString.Substring(2));
                        // A 7-character code splits 2 + 5, e.g. a code of the form SSMMMMM gives
                        // StateCode SS and MSACode MMMMM, for both the lookup and the fallback.
                        if (tempArea == null || string.IsNullOrEmpty(tempArea.StateCode))
                        {
                            tempArea = new CustomArea();
                            tempArea.Type = LANVARIO.Map.Entities.AreaType.MSA;
                            tempArea.StateCode = tempString.Substring(0, 2);
                            tempArea.MSACode = tempString.Substring(2);
                        }
                    }
                    else if (tempString.Length == 10)
                    {
                        // County
                        tempArea = SQLDBManager.Instance.GetCustomAreaCounty(tempString.Substring(0, 2), tempString.Substring(2, 5), tempString.Substring(7));
                        // A 10-character code splits 2 + 5 + 3: StateCode from characters 0-1,
                        // MSACode from 2-6 and CountyCode from 7-9, for both the lookup and the
                        // fallback.
                        if (tempArea == null || string.IsNullOrEmpty(tempArea.StateCode))
                        {
                            tempArea = new CustomArea();
                            tempArea.Type = LANVARIO.Map.Entities.AreaType.County;
                            tempArea.StateCode = tempString.Substring(0, 2);
                            tempArea.MSACode = tempString.Substring(2, 5);
                            tempArea.CountyCode = tempString.Substring(7);
                        }
                    }

                    // Pieces of any other length, including empty ones, leave tempArea null and it
                    // is still added, so the list holds one entry per piece and callers must
                    // expect null entries.
                    customAreaList.Add(tempArea);
                }
            }

            return customAreaList;
        }

        #endregion

        /// <summary>
        /// Prints nothing unless SettingsName is set; the filter and manual label sections print
        /// right after their raw strings, and the rest print after the flags in the order theme,
        /// layers, custom labels, cosmetics, branches, layout.
        /// </summary>
        public void DebugSettings()
        {
            if (string.IsNullOrEmpty(SettingsName))
            {
                return;
            }

            Console.WriteLine("");
            Console.WriteLine(">>>>> MapInfo Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("MapName=" + MapName);
            Console.WriteLine("MapId=" + MapID);
            Console.WriteLine("OutLineDosName=" + OutLineDosName);
            Console.WriteLine("ClipDosName=" + ClipDosName);
            Console.WriteLine("Zoom=" + Zoom.ToString());
            Console.WriteLine("CenterLat=" + CenterLat.ToString());
            Console.WriteLine("CenterLon=" + CenterLon.ToString());
            Console.WriteLine("AreaType=" + AreaType.ToString());
            Console.WriteLine("HideSideLegend=" + HideSideLegend.ToString());
            Console.WriteLine("SideLegendWidth=" + SideLegendWidth.ToString());
            Console.WriteLine("ParentWindowWidth=" + ParentWindowWidth.ToString());
            Console.WriteLine("ParentWindowHeight=" + ParentWindowHeight.ToString());
            Console.WriteLine("AreaYear=" + AreaYear.ToString());
            Console.WriteLine("UserDataDosNameBase=" + UserDataDosNameBase);
            Console.WriteLine("Preview=" + Preview.ToString());
            Console.WriteLine("AreaValue=" + AreaValue);
            Console.WriteLine("WizFilterValue=" + WizFilterValue);
            if (WizFilterValueSettings != null)
            {
                WizFilterValueSettings.DebugSettings();
            }
            Console.WriteLine("ManualLabelValue=" + ManualLabelValue);
            if (ManualLabelValueSettings != null)
            {
                ManualLabelValueSettings.DebugSettings();
            }
            Console.WriteLine("MapLevel=" + MapLevel.ToString());
            Console.WriteLine("ThemeExist=" + ThemeExist.ToString());
            Console.WriteLine("CustLabelExist=" + CustLabelExist.ToString());
            Console.WriteLine("CosmeticExist=" + CosmeticExist.ToString());
            Console.WriteLine("BranchExist=" + BranchExist.ToString());
            Console.WriteLine("LayoutExist=" + LayoutExist.ToString());
            Console.WriteLine("PrintLayoutExist=" + PrintLayoutExist.ToString());
            if (ThemeInfoSettings != null)
            {
                ThemeInfoSettings.DebugSettings();
            }
            if (LayerInfoSettings != null)
            {
                LayerInfoSettings.DebugSettings();
            }
            if (CustLabelSettings != null)
            {
                CustLabelSettings.DebugSettings();
            }
            if (CosmeticInfoSettings != null)
            {
                CosmeticInfoSettings.DebugSettings();
            }
            if (BranchInfoSettings != null)
            {
                BranchInfoSettings.DebugSettings();
            }
            if (LayoutInfoSettings != null)
            {
                LayoutInfoSettings.DebugSettings();
            }
        }

        private bool disposed = false;

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only sets the flag and does not touch the nested section objects.
        /// </summary>
        private void Dispose(bool disposing)
        {
            this.disposed = true;
        }
    }
}
