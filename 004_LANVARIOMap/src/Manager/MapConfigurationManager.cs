using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.View;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;

namespace LANVARIO.Map.Manager
{
    /// <summary>
    /// What the map settings form has selected: the areas (user defined assessment areas or
    /// custom areas of states, MSAs and counties), the data layers of each theme and label, and
    /// the trees they are chosen in. The area data of a selection is read through SQLDBManager.
    /// </summary>
    public class MapConfigurationManager
    {
        #region Fields

        private const string AssessmentAreaSettingKey = "ASSESSMENTAREA";

        private Thread _customAreaThread;

        private List<UserDefinedSettings> _lastSelectedAssessmentArea = new List<UserDefinedSettings>();

        private List<CustomArea> _lastSelectedCustomArea = new List<CustomArea>();

        #endregion

        #region Properties

        public MapConfigurationManager()
        {
            CurrentAssessmentAreas = string.Empty;
            CurrentCustomAreas = string.Empty;
            CustomAreaStateTreeView = new List<TriStateTreeNode>();
            CustomAreaMSATreeView = new List<TriStateTreeNode>();
            CustomAreaTreeView = new List<TriStateTreeNode>();
        }

        public int CensusYear { get; set; }

        /// <summary>
        /// Names of the selected assessment areas, separated by commas.
        /// </summary>
        public string CurrentAssessmentAreas { get; set; }

        /// <summary>
        /// "Custom" while custom areas are selected, else empty.
        /// </summary>
        public string CurrentCustomAreas { get; set; }

        public List<UserDefinedSettings> LastSelectedAssessmentArea
        {
            get { return _lastSelectedAssessmentArea; }
            set { _lastSelectedAssessmentArea = value ?? new List<UserDefinedSettings>(); }
        }

        public List<CustomArea> LastSelectedCustomArea
        {
            get { return _lastSelectedCustomArea; }
            set { _lastSelectedCustomArea = value ?? new List<CustomArea>(); }
        }

        public int CountSelectedAssesmentAreas
        {
            get { return LastSelectedAssessmentArea.Count; }
        }

        public int CountSelectedCustomAreas
        {
            get { return LastSelectedCustomArea.Count; }
        }

        public AreaType LastSelectedGeoBreakdown { get; set; }

        /// <summary>
        /// The tree of the user defined assessment areas.
        /// </summary>
        public TriStateTreeView AssessmentTreeview { get; set; }

        /// <summary>
        /// The custom area trees: states only; states with their MSAs; states, MSAs and counties.
        /// The state level is filled by the settings form, the rest by the custom area worker.
        /// </summary>
        public List<TriStateTreeNode> CustomAreaStateTreeView { get; private set; }

        public List<TriStateTreeNode> CustomAreaMSATreeView { get; private set; }

        public List<TriStateTreeNode> CustomAreaTreeView { get; private set; }

        /// <summary>
        /// True once the custom area worker has filled the trees.
        /// </summary>
        public bool IsInitialized { get; set; }

        public bool IsActivityYearChange { get; set; }

        /// <summary>
        /// The data layer of the thematic shading.
        /// </summary>
        public DemogVars LastSelectedThematicShading { get; set; }

        /// <summary>
        /// The data layer last chosen for a data label.
        /// </summary>
        public DemogVars SelectedDataLabel { get; set; }

        /// <summary>
        /// 1 while the layer of that theme or label comes from the current file, else 0.
        /// </summary>
        public int IsCurrentFileThematicShading { get; set; }

        public int IsCurrentFileThematicOverlay { get; set; }

        public int IsCurrentFileDotDensity { get; set; }

        public int IsCurrentFileThematicDataLabel1 { get; set; }

        public int IsCurrentFileThematicDataLabel2 { get; set; }

        public int IsCurrentFileThematicDataLabel3 { get; set; }

        /// <summary>
        /// Texts of the "select a layer" labels of the three data labels.
        /// </summary>
        public string LblSelectALayerLabel1TextForCustomLabel { get; set; }

        public string LblSelectALayerLabel2TextForCustomLabel { get; set; }

        public string LblSelectALayerLabel3TextForCustomLabel { get; set; }

        /// <summary>
        /// The current file node that was right-clicked, to modify or delete.
        /// </summary>
        public TriStateTreeNode TreeNodeToDelete { get; set; }

        /// <summary>
        /// The current file filter being edited; null for a new one.
        /// </summary>
        public ShowCurrentFileFilterDialogEventArgs CurrentSelectedLoanFilterEvent { get; set; }

        #endregion

        #region Custom areas

        /// <summary>
        /// The custom areas of one level as tree nodes (Tag: the CustomArea): all states, the MSAs
        /// of a state, or the counties of an MSA.
        /// </summary>
        public List<TriStateTreeNode> GetCustomAreasList(AreaType areaType, string stateCode, string msaCode)
        {
            List<CustomArea> areas;
            switch (areaType)
            {
                case AreaType.State:
                    areas = SQLDBManager.Instance.GetCustomAreasStateList();
                    break;
                case AreaType.MSA:
                    areas = SQLDBManager.Instance.GetCustomAreasMSAList(stateCode);
                    break;
                default:
                    areas = SQLDBManager.Instance.GetCustomAreasCountyList(stateCode, msaCode);
                    break;
            }
            return areas.Select(area => new TriStateTreeNode(area.DisplayName) { Tag = area, ToolTipText = area.DisplayName }).ToList();
        }

        /// <summary>
        /// Starts the worker that puts the MSAs under the states and the counties under the MSAs.
        /// </summary>
        public void CustomAreaWorkerThreadStart()
        {
            IsInitialized = false;
            _customAreaThread = new Thread(FillCustomAreaTrees);
            _customAreaThread.IsBackground = true;
            _customAreaThread.Start();
        }

        private void FillCustomAreaTrees()
        {
            try
            {
                foreach (TriStateTreeNode state in CustomAreaMSATreeView)
                {
                    state.Nodes.AddRange(GetCustomAreasList(AreaType.MSA, (state.Tag as CustomArea).StateCode, string.Empty).ToArray());
                }
                foreach (TriStateTreeNode state in CustomAreaTreeView)
                {
                    foreach (TriStateTreeNode msa in GetCustomAreasList(AreaType.MSA, (state.Tag as CustomArea).StateCode, string.Empty))
                    {
                        CustomArea msaArea = msa.Tag as CustomArea;
                        if (msaArea.HasChild != "0")
                        {
                            msa.Nodes.AddRange(GetCustomAreasList(AreaType.County, msaArea.StateCode, msaArea.MSACode).ToArray());
                        }
                        state.Nodes.Add(msa);
                    }
                }
                IsInitialized = true;
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Waits for a running custom area worker. True when it had already ended (or never ran),
        /// false when it was still filling the trees.
        /// </summary>
        public bool WaitForCustomAreaThreadExit()
        {
            if (_customAreaThread == null || !_customAreaThread.IsAlive)
            {
                return true;
            }
            _customAreaThread.Join();
            return false;
        }

        /// <summary>
        /// Shows the custom area tree of the geographic level (County and Tract share the tree of
        /// counties) with the last selected areas checked.
        /// </summary>
        public void SelectCustomAreasTree(TriStateTreeView tree, AreaType areaType)
        {
            List<TriStateTreeNode> nodes = areaType == AreaType.State ? CustomAreaStateTreeView
                : areaType == AreaType.MSA ? CustomAreaMSATreeView : CustomAreaTreeView;
            LastSelectedGeoBreakdown = areaType;
            tree.BeginUpdate();
            tree.Nodes.Clear();
            tree.Nodes.AddRange(nodes.ToArray());
            foreach (TriStateTreeNode node in nodes)
            {
                CheckSelectedCustomAreas(node);
            }
            tree.EndUpdate();
        }

        private void CheckSelectedCustomAreas(TriStateTreeNode node)
        {
            CustomArea area = node.Tag as CustomArea;
            if (area != null && LastSelectedCustomArea.Any(selected => IsSameArea(selected, area)))
            {
                node.Checked = true;
                return;
            }
            foreach (TriStateTreeNode child in node.Nodes.OfType<TriStateTreeNode>())
            {
                CheckSelectedCustomAreas(child);
            }
        }

        private static bool IsSameArea(CustomArea first, CustomArea second)
        {
            return first.Type == second.Type && first.StateCode == second.StateCode
                && (first.Type == AreaType.State || first.MSACode == second.MSACode)
                && (first.Type != AreaType.County || first.CountyCode == second.CountyCode);
        }

        /// <summary>
        /// The checked areas of the tree become the selection: a checked node stands for its whole
        /// area, a partly checked one for its checked parts.
        /// </summary>
        public void SelectedCustomAreaNames(TriStateTreeView tree, TriStateTreeNode[] selectedNodes)
        {
            LastSelectedCustomArea.Clear();
            foreach (TriStateTreeNode node in selectedNodes)
            {
                AddSelectedCustomAreas(node);
            }
        }

        private void AddSelectedCustomAreas(TriStateTreeNode node)
        {
            if (node.CheckState == CheckState.Checked && node.Tag is CustomArea)
            {
                LastSelectedCustomArea.Add(node.Tag as CustomArea);
                return;
            }
            if (node.CheckState == CheckState.Indeterminate)
            {
                foreach (TriStateTreeNode child in node.Nodes.OfType<TriStateTreeNode>())
                {
                    AddSelectedCustomAreas(child);
                }
            }
        }

        public void ClearCustomArea()
        {
            LastSelectedCustomArea.Clear();
            CurrentCustomAreas = string.Empty;
        }

        #endregion

        #region User defined assessment areas

        /// <summary>
        /// The assessment areas and folders under the parent path as tree nodes (Tag: the
        /// UserDefinedSettings).
        /// </summary>
        public List<TriStateTreeNode> GetUserDefinedAssessmentAreasRootTree(string parentPath)
        {
            return SQLDBManager.Instance.GetUserDefinedAssessmentAreasList(parentPath)
                .Select(area => new TriStateTreeNode(area.Name) { Tag = area, ToolTipText = area.Name, IsContainer = area.ItemType == "2" })
                .ToList();
        }

        /// <summary>
        /// Puts under every node its folders and the areas of the census year, down to the last
        /// level.
        /// </summary>
        public void AddAllAssessmentAreas(TreeNodeCollection nodes)
        {
            foreach (TriStateTreeNode node in nodes.OfType<TriStateTreeNode>())
            {
                UserDefinedSettings area = node.Tag as UserDefinedSettings;
                if (area == null || area.HasChild == "0" || node.Nodes.Count > 0)
                {
                    continue;
                }
                string path = string.IsNullOrEmpty(area.ParentPath) ? area.Name : area.ParentPath + "\\" + area.Name;
                foreach (TriStateTreeNode child in GetUserDefinedAssessmentAreasRootTree(path))
                {
                    UserDefinedSettings childArea = child.Tag as UserDefinedSettings;
                    if (childArea.ItemType == "2" || Convert.ToInt32(childArea.CensusYear) == CensusYear)
                    {
                        node.Nodes.Add(child);
                    }
                }
                AddAllAssessmentAreas(node.Nodes);
            }
        }

        /// <summary>
        /// The checked areas (not folders) under the selected nodes become the selection; their
        /// names are added to the list, each followed by ", ".
        /// </summary>
        public void SelectedAssessmentAreaNames(TriStateTreeView tree, TriStateTreeNode[] selectedNodes, StringBuilder selectedList)
        {
            foreach (TriStateTreeNode node in selectedNodes)
            {
                AddSelectedAssessmentAreas(node, selectedList);
            }
        }

        private void AddSelectedAssessmentAreas(TriStateTreeNode node, StringBuilder selectedList)
        {
            UserDefinedSettings area = node.Tag as UserDefinedSettings;
            if (node.Checked && area != null && area.ItemType != "2")
            {
                LastSelectedAssessmentArea.Add(area);
                selectedList.Append(area.Name.Trim() + ", ");
            }
            foreach (TriStateTreeNode child in node.Nodes.OfType<TriStateTreeNode>())
            {
                AddSelectedAssessmentAreas(child, selectedList);
            }
        }

        /// <summary>
        /// Checks the nodes of the last selected assessment areas.
        /// </summary>
        public void SelectAssessmentAreas(TriStateTreeView tree)
        {
            CheckSelectedAssessmentAreas(tree.Nodes);
        }

        private void CheckSelectedAssessmentAreas(TreeNodeCollection nodes)
        {
            foreach (TriStateTreeNode node in nodes.OfType<TriStateTreeNode>())
            {
                UserDefinedSettings area = node.Tag as UserDefinedSettings;
                if (area != null && area.ItemType != "2" && LastSelectedAssessmentArea.Any(selected => IsSameArea(selected, area)))
                {
                    node.Checked = true;
                }
                CheckSelectedAssessmentAreas(node.Nodes);
            }
        }

        /// <summary>
        /// Areas are the same by node id, or by name where either has no id (legacy maps).
        /// </summary>
        private static bool IsSameArea(UserDefinedSettings first, UserDefinedSettings second)
        {
            if (!string.IsNullOrEmpty(first.NodeID) && !string.IsNullOrEmpty(second.NodeID))
            {
                return first.NodeID == second.NodeID;
            }
            return string.Equals((first.Name ?? string.Empty).Trim(), (second.Name ?? string.Empty).Trim(), StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Forgets the selected assessment areas and unchecks them in the tree.
        /// </summary>
        public void ClearAssessmentArea()
        {
            ClearAssessmentFilter();
            if (AssessmentTreeview != null)
            {
                foreach (TreeNode node in AssessmentTreeview.Nodes)
                {
                    node.Checked = false;
                }
            }
        }

        /// <summary>
        /// Forgets the selected assessment areas.
        /// </summary>
        public void ClearAssessmentFilter()
        {
            LastSelectedAssessmentArea.Clear();
            CurrentAssessmentAreas = string.Empty;
        }

        /// <summary>
        /// Keeps the selected assessment areas in the user's settings, for the census year.
        /// </summary>
        public void SaveAssessmentArea()
        {
            SQLDBManager.Instance.SaveUsersSettings(Serialize(LastSelectedAssessmentArea), MapState.CurrentUser.Id, AssessmentAreaSettingKey, CensusYear.ToString(), 0);
        }

        /// <summary>
        /// Selects the assessment areas the user last applied for the census year.
        /// </summary>
        public void GetAssessmentArea(int censusYear)
        {
            DataTable settings = SQLDBManager.Instance.GetUserSettings(MapState.CurrentUser.Id, AssessmentAreaSettingKey);
            DataRow row = settings == null ? null : settings.Rows.OfType<DataRow>().FirstOrDefault(setting => setting[1].ToString() == censusYear.ToString());
            if (row == null)
            {
                return;
            }
            LastSelectedAssessmentArea = Deserialize<List<UserDefinedSettings>>(row[0].ToString());
            CurrentAssessmentAreas = string.Join(", ", LastSelectedAssessmentArea.Select(area => area.Name.Trim()).ToArray());
            if (AssessmentTreeview != null)
            {
                SelectAssessmentAreas(AssessmentTreeview);
            }
        }

        #endregion

        #region Area data

        /// <summary>
        /// The data of the layers for every area of the current file at the geographic level,
        /// under the current LAR filters.
        /// </summary>
        public DataTable GetCurrentFileAreasInformation(AreaType areaType, List<DemogVars> demogVars, ThemeType themeType, string currentFileOption)
        {
            string whereClause = LARMapInfo.Filters == null ? string.Empty
                : string.Join(" and ", LARMapInfo.Filters.Where(filter => !string.IsNullOrEmpty(filter.WHEREClause)).Select(filter => "(" + filter.WHEREClause + ")").ToArray());
            return SQLDBManager.Instance.GetCurrentFileAreasInformation(areaType, Filter(demogVars), TableName(demogVars), whereClause,
                                                                        themeType, demogVars[0].FieldName, currentFileOption, "1");
        }

        /// <summary>
        /// The data of the layers for the areas at the geographic level that lie in the selected
        /// custom areas.
        /// </summary>
        public DataTable GetCustomAreasFilesInformation(AreaType areaType, List<DemogVars> demogVars, ThemeType themeType, string currentFileOption)
        {
            string searchWhere = string.Join(" or ", LastSelectedCustomArea.Select(area =>
                "(State = '" + area.StateCode + "'"
                + (area.Type == AreaType.State ? string.Empty : " and MSA = '" + area.MSACode + "'")
                + (area.Type == AreaType.County ? " and County = '" + area.CountyCode + "'" : string.Empty) + ")").ToArray());
            // Non-MSA areas count only when a whole state is selected.
            string nonMSA = LastSelectedCustomArea.Any(area => area.Type == AreaType.State) ? "1" : "0";
            return SQLDBManager.Instance.GetCustomAreasFilesInformation(searchWhere, areaType, Filter(demogVars), TableName(demogVars),
                                                                        themeType, demogVars[0].FieldName, currentFileOption, nonMSA);
        }

        /// <summary>
        /// The data of the layers for the areas at the geographic level in the selected assessment
        /// areas, one table for them all.
        /// </summary>
        public DataTable GetAssessmentAreasFilesInformation(AreaType areaType, List<DemogVars> demogVars, ThemeType themeType, string currentFileOption)
        {
            DataTable result = null;
            foreach (UserDefinedSettings area in LastSelectedAssessmentArea)
            {
                DataTable table = SQLDBManager.Instance.GetAssessmentAreasFilesInformation(area.ParentPath ?? string.Empty, area.Name ?? string.Empty, areaType, Filter(demogVars),
                                                                                           TableName(demogVars), themeType, demogVars[0].FieldName, currentFileOption);
                if (result == null)
                {
                    result = table;
                }
                else if (table != null)
                {
                    result.Merge(table);
                }
            }
            return result;
        }

        /// <summary>
        /// The data of the layers for every tract of the assessment areas.
        /// </summary>
        public DataTable GetAllTractAssessmentAreasFilesInformation(AreaType areaType, List<DemogVars> demogVars, ThemeType themeType)
        {
            return SQLDBManager.Instance.GetAllTractAssessmentAreasFilesInformation(areaType, Filter(demogVars), TableName(demogVars), themeType);
        }

        /// <summary>
        /// The expressions of the layers; a pie has one a slice, separated by ";".
        /// </summary>
        private static string Filter(List<DemogVars> demogVars)
        {
            return string.Join(";", demogVars.Select(demogVar => demogVar.AggregateExpr).ToArray());
        }

        private static string TableName(List<DemogVars> demogVars)
        {
            return string.Join(";", demogVars.Select(demogVar => demogVar.Tables).Distinct().ToArray());
        }

        #endregion

        #region Current file

        /// <summary>
        /// Readies the current file popup for a new filter (null) or for editing one.
        /// </summary>
        public void SimpleCurrentFileFilter(TreeViewPopup popup, ShowCurrentFileFilterDialogEventArgs filterEvent)
        {
            CurrentSelectedLoanFilterEvent = filterEvent;
            Control name = popup.Controls["txtColumnValues"];
            if (name != null)
            {
                name.Text = filterEvent == null ? string.Empty : filterEvent.CurrentFileName;
            }
        }

        /// <summary>
        /// The WHERE clause of the checked loan values: the values of one variable are joined by
        /// "or", the variables by "and"; empty when nothing is checked.
        /// </summary>
        public string SelectedLoanVars(TriStateTreeView tree)
        {
            List<LoanVars> checkedVars = new List<LoanVars>();
            AddCheckedLoanVars(tree.Nodes, checkedVars);
            return string.Join(" and ", checkedVars.GroupBy(loanVar => loanVar.VARNAME)
                .Select(variable => "(" + string.Join(" or ", variable.Select(LoanCondition).ToArray()) + ")").ToArray());
        }

        private static void AddCheckedLoanVars(TreeNodeCollection nodes, List<LoanVars> checkedVars)
        {
            foreach (TreeNode node in nodes)
            {
                LoanVars loanVar = node.Tag as LoanVars;
                if (node.Checked && loanVar != null)
                {
                    checkedVars.Add(loanVar);
                }
                AddCheckedLoanVars(node.Nodes, checkedVars);
            }
        }

        /// <summary>
        /// A loan value as a condition: its codes (comma separated), else its range of values or
        /// of dates.
        /// </summary>
        private static string LoanCondition(LoanVars loanVar)
        {
            if (!string.IsNullOrEmpty(loanVar.CODEID))
            {
                return string.Join(" or ", loanVar.CODEID.Split(',').Select(code => "(" + loanVar.VARNAME + " = '" + code.Trim() + "')").ToArray());
            }
            if (!string.IsNullOrEmpty(loanVar.VALUEFROM) || !string.IsNullOrEmpty(loanVar.VALUETO))
            {
                return "(" + loanVar.VARNAME + " >= " + loanVar.VALUEFROM + " and " + loanVar.VARNAME + " <= " + loanVar.VALUETO + ")";
            }
            return "(" + loanVar.VARNAME + " >= '" + loanVar.DATEFROM + "' and " + loanVar.VARNAME + " <= '" + loanVar.DATETO + "')";
        }

        /// <summary>
        /// Keeps the current LAR file in the user's settings.
        /// </summary>
        public void SaveCurrentLARfileIntoDB()
        {
            if (LARMapInfo.LARInfo == null)
            {
                return;
            }
            DefaultLarInfo currentLAR = new DefaultLarInfo
            {
                FullPath = LARMapInfo.LARInfo.FullPath,
                Database = LARMapInfo.LARInfo.Database,
                LARType = LARMapInfo.LARInfo.LARType,
                CensusYear = LARMapInfo.LARInfo.CensusYear
            };
            SQLDBManager.Instance.SaveCurrentLARInfo(currentLAR, MapState.CurrentUser.Id, "CURRENTLAR", string.Empty, 0);
        }

        /// <summary>
        /// True when the LAR file kept in the user's settings is the current one.
        /// </summary>
        public bool GetCurrentLARfileFromDB()
        {
            DefaultLarInfo savedLAR = SQLDBManager.Instance.GetSavedCurrenLARFromDB(MapState.CurrentUser.Id, "CURRENTLAR");
            return savedLAR != null && LARMapInfo.LARInfo != null
                && string.Equals(savedLAR.FullPath, LARMapInfo.LARInfo.FullPath, StringComparison.OrdinalIgnoreCase)
                && savedLAR.Database == LARMapInfo.LARInfo.Database;
        }

        #endregion

        #region Saved maps

        public void SaveLastSelectedThematicShading(int savedMapID)
        {
            if (LastSelectedThematicShading != null)
            {
                SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(Serialize(LastSelectedThematicShading), savedMapID, MapsThemeKeys.LastSelectedThematicShading, string.Empty);
            }
        }

        public void SaveLastSelectedAssessmentArea(int savedMapID)
        {
            SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(Serialize(LastSelectedAssessmentArea), savedMapID, MapsThemeKeys.LastSelectedAssessmentArea, string.Empty);
        }

        public void SaveLastSelectedCustomArea(int savedMapID)
        {
            SQLDBManager.Instance.InsertMapsThemeSettingsIntoDB(Serialize(LastSelectedCustomArea), savedMapID, MapsThemeKeys.LastSelectedCustomArea, string.Empty);
        }

        /// <summary>
        /// True when the saved map has a thematic shading layer, which becomes the selected one.
        /// </summary>
        public bool RestoreLastSelectedThematicShading(int savedMapID)
        {
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
            DemogVars restored = Restore<DemogVars>(savedMapID, MapsThemeKeys.LastSelectedThematicShading);
            if (restored == null)
            {
                return false;
            }
            LastSelectedThematicShading = restored;
            return true;
        }

        /// <summary>
        /// True when the legacy theme names a layer (its first map variable), which becomes the
        /// selected thematic shading.
        /// </summary>
        public bool RestoreLastSelectedThematicShading(LegacyTheme theme)
        {
            if (theme == null || theme.MapVars == null || theme.MapVars.Count == 0)
            {
                return false;
            }
            LegacyMapVar mapVar = theme.MapVars[0];
            DemogVars restored = new DemogVars();
            restored.VarName = mapVar.VarName;
            restored.AggregateExpr = mapVar.VarValue;
            restored.Tables = mapVar.VarSource;
            restored.IsFromCurrentFile = string.Compare(mapVar.VarSource, "lardata", true) == 0 ? "1" : "0";
            restored.FieldName = mapVar.VarType == 0 ? "COUNT" : "AMOUNT";
            DataTable demogVarInfo = SQLDBManager.Instance.GetDemogVarInfo(restored.VarName, restored.Tables);
            if (demogVarInfo != null && demogVarInfo.Rows.Count > 0)
            {
                restored.ParentID = demogVarInfo.Rows[0]["ParentID"].ToString();
            }
            LastSelectedThematicShading = restored;
            return true;
        }

        public void RestoreLastSelectedAssessmentArea(int savedMapID)
        {
            LastSelectedAssessmentArea = Restore<List<UserDefinedSettings>>(savedMapID, MapsThemeKeys.LastSelectedAssessmentArea);
        }

        public void RestoreLastSelectedCustomArea(int savedMapID)
        {
            LastSelectedCustomArea = Restore<List<CustomArea>>(savedMapID, MapsThemeKeys.LastSelectedCustomArea);
        }

        private static T Restore<T>(int savedMapID, MapsThemeKeys themeKey) where T : class
        {
            string saved = SQLDBManager.Instance.GetMapsThemeSettingsFromDB(savedMapID, themeKey, string.Empty);
            return string.IsNullOrEmpty(saved) ? null : Deserialize<T>(saved);
        }

        private static string Serialize(object value)
        {
            using (MemoryStream stream = new MemoryStream())
            {
                new XmlSerializer(value.GetType()).Serialize(stream, value);
                return MapState.UTF8ByteArrayToString(stream.ToArray());
            }
        }

        private static T Deserialize<T>(string saved)
        {
            using (MemoryStream stream = new MemoryStream(MapState.StringToUTF8ByteArray(saved.Replace("&#x1", ""))))
            {
                return (T)new XmlSerializer(typeof(T)).Deserialize(stream);
            }
        }

        #endregion
    }
}
