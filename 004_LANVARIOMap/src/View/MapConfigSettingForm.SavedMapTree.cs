/*
 * Applies the map settings chosen in this dialog and manages the Saved Maps tab. OnMapSettingApply
 * runs the apply sequence: pie, dot density and range themes, labels, view area and thematic
 * overlay, with a progress bar. ApplySelectedTheme picks an area table for the chosen data source
 * and geographic level, then raises ApplyClick. On the Saved Maps tab, the tree is rebuilt
 * recursively from the workspace manager. Loading a selected node clears every theme display,
 * opens the map, restores its themes (which calls OnMapSettingApply), then restores layout,
 * labels, layer order and view. All of these share state through ThemeManager.Instance,
 * CustomLabelHelper.Instance, _mapConfigManager, _workspaceManager and the IsHide flag.
 */
#region Using Directives

using MapInfo.Windows.Dialogs;
using MapInfo.Engine;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Data;
using LANVARIO.Map.Manager;
using LANVARIO.Map.Entities;
using MapInfo.Geometry;
using MapInfo.Tools;
using System.Resources;
using LANVARIO.Map.Controls;
using System.Reflection;
using System.IO;
using MapInfo.Mapping;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.Linq;
using MapInfo.Styles;

#endregion Using Directives

namespace LANVARIO.Map.View
{
	/// <summary>
    /// <b>Summary:</b>
    /// Dialog to allow users to change the map view and map layer properties
	/// </summary>
	public partial class MapConfigSettingForm : BaseForm
	{
        #region File managment
        #region Global settings
        #endregion

        #region Map view settings
        #endregion

        #region Range themes settings
        /// <summary>
        /// Combines two radio groups, data source (current file, user-defined assessment area,
        /// custom area) and geographic level (tract, county, MSA, state), into one ApplyClick
        /// event. The event carries the last selected range variable and an area table from the
        /// matching _mapConfigManager query. If no geographic radio is checked, no event is raised.
        /// For the assessment and custom sources with no areas selected, IsHide is cleared so the
        /// caller keeps the form open.
        /// </summary>
        private void ApplySelectedTheme(object sender)
        {
            // With no selected range variable there is nothing to shade, so the method returns
            // without raising an event and leaves IsHide unchanged.
            if (_mapConfigManager.LastSelectedThematicShading != null)
            {
                //apply thematics for "Current File : " 
                if (radioBtnCurrentFile.Checked)
                {
                    // Stores the source as the control's name rather than its display text;
                    // OnMapSettingApply writes the same names, so both writers must stay in step.
                    CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = "radioBtnCurrentFile";

                    // The list always holds exactly one item, which is why the branches below can
                    // read list[0] as the selected variable.
                    List<DemogVars> list = new List<DemogVars>();
                    list.Add(_mapConfigManager.LastSelectedThematicShading);
                    //checkbox census tract
                    if (radioBtnCensusTract.Checked)
                    {
                        // Raising an event with no subscribers would throw a
                        // NullReferenceException, so each branch checks first.
                        if (ApplyClick != null)
                        {
                            // GeoBreakDownArea and DataFileDisplay carry the display text of the
                            // checked radios. MapView always carries radioBtnMapArea.Text,
                            // whichever view radio is checked. The last query argument is "0" when
                            // IsFromCurrentFile is null, otherwise its ToString() value.
                            ApplyClick(sender, new ApplyMapSettingsEventArgs()
                            {
                                GeoBreakDownArea = this.radioBtnCensusTract.Text,
                                DataFileDisplay = this.radioBtnCurrentFile.Text,
                                MapView = this.radioBtnMapArea.Text,
                                Table = _mapConfigManager.GetCurrentFileAreasInformation(AreaType.Tract, list, ThemeType.Range, list[0].IsFromCurrentFile == null ? "0" : list[0].IsFromCurrentFile.ToString()),
                                Type = AreaType.Tract
                            });
                        }
                    }
                    else if (radioBtnCountry.Checked)
                    {
                        // The radio named radioBtnCountry maps to AreaType.County, both in the
                        // query and in the event's Type.
                        if (ApplyClick != null)
                        {
                            // Same as the tract case, but the table is queried for
                            // AreaType.County.
                            ApplyClick(sender, new ApplyMapSettingsEventArgs()
                            {
                                GeoBreakDownArea = this.radioBtnCountry.Text,
                                DataFileDisplay = this.radioBtnCurrentFile.Text,
                                MapView = this.radioBtnMapArea.Text,
                                Table = _mapConfigManager.GetCurrentFileAreasInformation(AreaType.County, list, ThemeType.Range, list[0].IsFromCurrentFile == null ? "0" : list[0].IsFromCurrentFile.ToString()),
                                Type = AreaType.County
                            });

                        }

                    }
                    else if (radioBtnMSA.Checked)
                    {
                        // MSA level; same shape as the tract case.
                        if (ApplyClick != null)
                        {
                            // Table is built for AreaType.MSA from the same single-variable list.
                            ApplyClick(sender, new ApplyMapSettingsEventArgs()
                            {
                                GeoBreakDownArea = this.radioBtnMSA.Text,
                                DataFileDisplay = this.radioBtnCurrentFile.Text,
                                MapView = this.radioBtnMapArea.Text,
                                Table = _mapConfigManager.GetCurrentFileAreasInformation(AreaType.MSA, list, ThemeType.Range, list[0].IsFromCurrentFile == null ? "0" : list[0].IsFromCurrentFile.ToString()),
                                Type = AreaType.MSA
                            });
                        }
                    }
                    else if (radioBtnState.Checked)
                    {
                        // State level; this is the last geographic choice, so with none checked no
                        // ApplyClick is raised for the current file.
                        if (ApplyClick != null)
                        {
                            // Table is built for AreaType.State.
                            ApplyClick(sender, new ApplyMapSettingsEventArgs()
                            {
                                GeoBreakDownArea = this.radioBtnState.Text,
                                DataFileDisplay = this.radioBtnCurrentFile.Text,
                                MapView = this.radioBtnMapArea.Text,
                                Table = _mapConfigManager.GetCurrentFileAreasInformation(AreaType.State, list, ThemeType.Range, list[0].IsFromCurrentFile == null ? "0" : list[0].IsFromCurrentFile.ToString()),
                                Type = AreaType.State
                            });
                        }
                    }
                }
                //apply thematics for "User Defined Assessment Area"
                else if (radioBtnUserDefineAssessment.Checked)
                {
                    //condition for checking if file not set for assessment area then not perform anything
                    if (_mapConfigManager.LastSelectedAssessmentArea.Count > 0)
                    {
                        // Only reached when at least one assessment area is set; an empty
                        // selection falls through to the warning branch instead.
                        CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = "radioBtnUserDefineAssessment";
                        // Same single-item list as the current-file branch.
                        List<DemogVars> list = new List<DemogVars>();
                        list.Add(_mapConfigManager.LastSelectedThematicShading);
                        //checkbox census tract
                        if (radioBtnCensusTract.Checked)
                        {
                            // Event raising is guarded the same way as in the current-file branch.
                            if (ApplyClick != null)
                            {
                                // For assessment areas, the current-file flag comes from
                                // _mapConfigManager.IsCurrentFileThematicShading, not from the
                                // variable's IsFromCurrentFile. It is passed with ToString() and
                                // has no null substitution.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnCensusTract.Text,
                                    DataFileDisplay = this.radioBtnUserDefineAssessment.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetAssessmentAreasFilesInformation(AreaType.Tract, list, ThemeType.Range, _mapConfigManager.IsCurrentFileThematicShading.ToString()),
                                    Type = AreaType.Tract
                                });
                            }
                        }
                        else if (radioBtnCountry.Checked)
                        {
                            // County level for assessment areas.
                            if (ApplyClick != null)
                            {
                                // Queries assessment area files for AreaType.County.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnCountry.Text,
                                    DataFileDisplay = this.radioBtnUserDefineAssessment.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetAssessmentAreasFilesInformation(AreaType.County, list, ThemeType.Range, _mapConfigManager.IsCurrentFileThematicShading.ToString()),
                                    Type = AreaType.County
                                });
                            }

                        }
                        else if (radioBtnMSA.Checked)
                        {
                            // MSA level for assessment areas.
                            if (ApplyClick != null)
                            {
                                // Queries assessment area files for AreaType.MSA.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnMSA.Text,
                                    DataFileDisplay = this.radioBtnUserDefineAssessment.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetAssessmentAreasFilesInformation(AreaType.MSA, list, ThemeType.Range, _mapConfigManager.IsCurrentFileThematicShading.ToString()),
                                    Type = AreaType.MSA
                                });
                            }

                        }
                        else if (radioBtnState.Checked)
                        {
                            // State level for assessment areas.
                            if (ApplyClick != null)
                            {
                                // Queries assessment area files for AreaType.State.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnState.Text,
                                    DataFileDisplay = this.radioBtnUserDefineAssessment.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetAssessmentAreasFilesInformation(AreaType.State, list, ThemeType.Range, _mapConfigManager.IsCurrentFileThematicShading.ToString()),
                                    Type = AreaType.State
                                });
                            }
                        }
                        // Runs after whichever branch above was taken, even when no geographic
                        // radio was checked and no event was raised.
                        _mapConfigManager.SaveAssessmentArea();
                    }
                    else
                    {
                        // Clearing IsHide stops OnMapSettingApply from hiding the form, so the
                        // user can pick an area; OnMapSettingApply then sets it back to true.
                        IsHide = false;
                        // The warning is shown only when the preference is MapSettings and the
                        // map's activity year still equals its default. Any other state stays
                        // silent.
                        if(LANVARIO.Map.Manager.ThemeManager.Instance.ApplyPrefrence == ApplyPrefrence.MapSettings && ThemeManager.Instance.MapControl.LastActivityYear == ThemeManager.Instance.MapControl.DefaultActivityYear)
                            MessageBox.Show("Please select an User Defined Assessment area and click apply", "Information", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        // Resets the preference after the check, so a later apply with the same
                        // empty selection is judged as a MapSettings apply.
                        LANVARIO.Map.Manager.ThemeManager.Instance.ApplyPrefrence = ApplyPrefrence.MapSettings;
                    }
                }
                else if (radioBtnCustomArea.Checked)
                {
                    // A custom-area apply needs at least one custom area selected.
                    if (_mapConfigManager.LastSelectedCustomArea.Count > 0)
                    {
                        // Stores the control name as the source, for the label code.
                        CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = "radioBtnCustomArea";
                        // Single-item list; lastList[0] below is the selected variable.
                        List<DemogVars> lastList = new List<DemogVars>();
                        lastList.Add(_mapConfigManager.LastSelectedThematicShading);

                        //checkbox census tract
                        if (radioBtnCensusTract.Checked)
                        {
                            // Event raising is guarded against having no subscribers.
                            if (ApplyClick != null)
                            {
                                // Custom areas use GetCustomAreasFilesInformation, with the same
                                // null-to-"0" rule for IsFromCurrentFile as the current-file
                                // branch.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnCensusTract.Text,
                                    DataFileDisplay = this.radioBtnCustomArea.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetCustomAreasFilesInformation(AreaType.Tract, lastList, ThemeType.Range, lastList[0].IsFromCurrentFile == null ? "0" : lastList[0].IsFromCurrentFile.ToString()),
                                    Type = AreaType.Tract
                                });
                            }

                        }
                        else if (radioBtnCountry.Checked)
                        {
                            // County level for custom areas.
                            if (ApplyClick != null)
                            {
                                // Queries custom area files for AreaType.County.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnCountry.Text,
                                    DataFileDisplay = this.radioBtnCustomArea.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetCustomAreasFilesInformation(AreaType.County, lastList, ThemeType.Range, lastList[0].IsFromCurrentFile == null ? "0" : lastList[0].IsFromCurrentFile.ToString()),
                                    Type = AreaType.County
                                });
                            }

                        }
                        else if (radioBtnMSA.Checked)
                        {
                            // MSA level for custom areas.
                            if (ApplyClick != null)
                            {
                                // Queries custom area files for AreaType.MSA.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnMSA.Text,
                                    DataFileDisplay = this.radioBtnCustomArea.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetCustomAreasFilesInformation(AreaType.MSA, lastList, ThemeType.Range, lastList[0].IsFromCurrentFile == null ? "0" : lastList[0].IsFromCurrentFile.ToString()),
                                    Type = AreaType.MSA
                                });
                            }
                        }
                        else if (radioBtnState.Checked)
                        {
                            // State level for custom areas.
                            if (ApplyClick != null)
                            {
                                // Queries custom area files for AreaType.State.
                                ApplyClick(sender, new ApplyMapSettingsEventArgs()
                                {
                                    GeoBreakDownArea = this.radioBtnState.Text,
                                    DataFileDisplay = this.radioBtnCustomArea.Text,
                                    MapView = this.radioBtnMapArea.Text,
                                    Table = _mapConfigManager.GetCustomAreasFilesInformation(AreaType.State, lastList, ThemeType.Range,lastList[0].IsFromCurrentFile == null ? "0": lastList[0].IsFromCurrentFile.ToString()),
                                    Type = AreaType.State
                                });
                            }
                        }
                    }
                    else
                    {
                        // Keeps the form visible, as in the assessment branch.
                        IsHide = false;
                        // The prompt is suppressed when the activity year has changed, so a year
                        // change alone does not trigger it.
                        if (!_mapConfigManager.IsActivityYearChange)
                            MessageBox.Show("Please select a Custom Area and click apply");
                    }
                }
            }


        }

        /// <summary>
        /// Applies every map setting in a fixed order, updating the progress bar at 5, 10, 30, 70
        /// and 100. Steps run in this order: labels, pie, dot density, geographic and source state,
        /// selected range theme, view area, ranged theme, overlay, then tooltip. Messages collected
        /// in thematicsNotFoundMessage during the run are shown afterwards. Saved-map restore calls
        /// this with a null sender, which is then passed on to ApplyClick.
        /// </summary>
        public void OnMapSettingApply(object sender)
        {
            // Any exception goes to the Enterprise Library ExceptionPolicy named
            // "ExceptionPolicy", and the finally block restores the cursor.
            try
            {
                Cursor.Current = Cursors.WaitCursor;
                // The dictionary is created or emptied before the run, so only messages from this
                // apply are shown at the end.
                if(ThemeManager.Instance.MapControl.thematicsNotFoundMessage == null)
                {
                    ThemeManager.Instance.MapControl.thematicsNotFoundMessage = new System.Collections.Generic.Dictionary<int, string>();
                }
                else
                {
                    ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Clear();
                }
                // Sets the label helper's first-time flag before the label settings are applied
                // below.
                CustomLabelHelper.Instance.IsFirstTime = true;
                // applies the setting changes for the Customize Your Display labels
                ApplyCustomizeYourDisplayAreaSetings(sender);
                // The progress bar is shown after the label settings are applied, not before.
                ThemeManager.Instance.MapControl.ShowProgressBar();
                // Becomes true only if some pie column has VarName "Current File: Active Filter"
                // and an empty AggregateExpr. The loop stops at the first such entry.
                bool change = false;
                if (ThemeManager.Instance.PieColumnsInformation.Count > 0)
                {
                    foreach (var item in ThemeManager.Instance.PieColumnsInformation.Keys)
                    {
                        if (ThemeManager.Instance.PieColumnsInformation[item].VarName == "Current File: Active Filter" && ThemeManager.Instance.PieColumnsInformation[item].AggregateExpr.Equals(string.Empty))
                        {
                            change = true;
                            break;
                        }
                    }
                }

                // When such an entry exists, ApplyPieRangedTheme is skipped for the whole apply.
                if (!change)
                {
                    ApplyPieRangedTheme();
                }


                ThemeManager.Instance.MapControl.SetProgressBarValue(5);
                // Dot density is applied only when it is enabled and a layer has been chosen for
                // it.
                if (ThemeManager.Instance.ApplyDotDensity && ThemeManager.Instance.DotDensitySelectedLayer != null)
                {
                    ShowDotDensityTheme(true);
                    ThemeManager.Instance.ApplyModifyDotDensityTheme(ThemeManager.Instance.IsLastDotDensityThemeDlgOpen);
                }
                // The selected geographic level falls back to Tract, and its text to the tract
                // radio's text, when none of the four radios is checked.
                ThemeManager.Instance.MapControl.SetProgressBarValue(10);


                // gets the radio button associated geographic breakdown selected - tract, county, msa, state
                SelectedDemographic = radioBtnCensusTract.Checked ? AreaType.Tract :
                    radioBtnCountry.Checked ? AreaType.County :
                    radioBtnMSA.Checked ? AreaType.MSA :
                    radioBtnState.Checked ? AreaType.State : AreaType.Tract;

                // Mirrors the AreaType choice above, so Type and GeoBreakDownArea always describe
                // the same level.
                SelectedGeoBreakDownArea = radioBtnCensusTract.Checked ? radioBtnCensusTract.Text :
                    radioBtnCountry.Checked ? radioBtnCountry.Text :
                    radioBtnMSA.Checked ? radioBtnMSA.Text :
                    radioBtnState.Checked ? radioBtnState.Text : radioBtnCensusTract.Text;

                // Records level, view and source in the shared label state before
                // GetSeletedDataLabelLayer reads it.
                CustomLabelHelper.Instance.StateOfForm.Type = SelectedDemographic;
                CustomLabelHelper.Instance.StateOfForm.GeoBreakDownArea = SelectedGeoBreakDownArea;
                // MapView is true only when the map-area radio is checked.
                if (radioBtnMapArea.Checked)
                {
                    CustomLabelHelper.Instance.StateOfForm.MapView = true;
                }
                else
                {
                    CustomLabelHelper.Instance.StateOfForm.MapView = false;
                }

                // Falls back to "radioBtnUserDefineAssessment" when no source radio is checked.
                // ApplySelectedTheme may then write the same names again.
                CustomLabelHelper.Instance.StateOfForm.DataFileDisplay = this.radioBtnCurrentFile.Checked ? "radioBtnCurrentFile" :
                    radioBtnUserDefineAssessment.Checked ? "radioBtnUserDefineAssessment" :
                    radioBtnCustomArea.Checked ? "radioBtnCustomArea" :
                    "radioBtnUserDefineAssessment";
                // Gives the label helper this form's configuration manager before it looks up the
                // selected data label layer.
                CustomLabelHelper.Instance.mapConfigManager = _mapConfigManager;
                CustomLabelHelper.Instance.GetSeletedDataLabelLayer();
                // From here the progress bar reports that labels and pie are done.
                ThemeManager.Instance.MapControl.SetProgressBarValue(30);

                //apply the selected thematics
                ApplySelectedTheme(sender);
                // The selected theme step may have cleared IsHide, which the check below reads.
                ThemeManager.Instance.MapControl.SetProgressBarValue(70);
                // The map view area is applied after the range theme event has been raised.
                ApplyMapViewArea();
                // When ApplySelectedTheme cleared IsHide, the form stays open and the flag is
                // reset, so the next apply hides it again by default.
                if (IsHide)
                {
                    this.Hide();
                }
                else
                {
                    IsHide = true;
                }
                // The ranged theme is modified after the view area, once the ApplyClick handlers
                // have had their table.
                ThemeManager.Instance.ApplyModifyRangedTheme();
                ThemeManager.Instance.MapControl.SetProgressBarValue(100);

                // The thematic overlay is applied after the progress bar reaches 100 and before it
                // is hidden.
                ApplyThematicOverlay();
                CustomLabelHelper.Instance.ShowLabelToolTip();
                ThemeManager.Instance.MapControl.HideProgressBar();
                // Keys are sorted ascending, so messages stored under 3 and 1 are shown for 1
                // first, then 3, each in its own modal box.
                List<int> errorMsgKeys = ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Keys.ToList<int>();
                errorMsgKeys.Sort();
                foreach(int key in errorMsgKeys)
                {
                    MessageBox.Show(ThemeManager.Instance.MapControl.thematicsNotFoundMessage[key]);
                }
            }
            catch (Exception exp)
            {
                // Handled exceptions end the apply early; the progress bar and pending messages
                // are left as they are.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
            finally
            {
                // The finally block restores the default cursor on every path.
                Cursor.Current = Cursors.Default;
            }
        }

        #endregion

        #region Thematic overlay settings
        #endregion

        #region Dot density settings
        #endregion

        #region Pie settings
        #endregion

        #region Data label settings
        #endregion

        #region Saved maps

        /// <summary>
        /// Hides the Clear button while the Saved Maps tab is selected and shows it on every other
        /// tab.
        /// </summary>
        private void tabControlMapSettings_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Logs the declaring type and method signature, obtained through reflection, as
                // "Type.Method".
                Logger.Write(string.Format("{0}.{1}",
                    MethodBase.GetCurrentMethod().ReflectedType,
                    MethodBase.GetCurrentMethod()));
                
                // The tab is found by its page name key. If no page has that name, the indexer
                // returns null, the comparison is false, and the button stays visible.
                if (this.tabControlMapSettings.SelectedTab == this.tabControlMapSettings.TabPages["tabPageMapSaved"])
                {
                    ClearButton.Hide();
                }
                else
                    ClearButton.Show();
            }

            catch (System.Exception  exp)
            {
                // Errors raised while switching tabs go to the shared exception policy.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Rebuilds the saved maps tree of the current user under a "Maps" root folder
        /// </summary>
        public void BuildSavedMapTree()
        {
            // Errors while building the tree are passed to the exception policy, leaving whatever
            // nodes were already added.
            try
            {
                Logger.Write(string.Format("{0}.{1}",
                    MethodBase.GetCurrentMethod().ReflectedType,
                    MethodBase.GetCurrentMethod()));

                // The cut flag is reset because any node marked for cutting is removed along with
                // the old tree.
                treeViewSavedMaps.Nodes.Clear();
                _isCutSelected = false;

                // The root has Name "Root" and Tag Folder, so LoadSavedMap rejects it like any
                // folder.
                TreeNode rootNode = new TreeNode("Maps");
                rootNode.Name = "Root";
                rootNode.Tag = SavedMapType.Folder.ToString();
                // Image index 14 is used only for the root; folders below use 0.
                rootNode.ImageIndex = 14;
                rootNode.SelectedImageIndex = 14;
                treeViewSavedMaps.Nodes.Add(rootNode);

                // Without a workspace manager, the tree shows only the empty root.
                if (_workspaceManager == null)
                {
                    return;
                }

                // Parent ID 0 selects the top-level entries of the current user. The root is
                // expanded only after the whole subtree is built.
                DoBuildSavedMapTree(rootNode, 0, MapState.CurrentUser.Id);
                rootNode.Expand();
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Depth-first recursion: each folder's children are added under it before the next sibling
        /// is processed. Depth follows the folder nesting returned by GetSavedMapList.
        /// </summary>
        private void DoBuildSavedMapTree(TreeNode root, int parentID, int userID)
        {
            TreeNode node;
            // Returns the entries whose parent is parentID for the given user.
            List<SavedMaps> savedMapList = _workspaceManager.GetSavedMapList(parentID, userID);
            // Iterates over an array copy of the list, which is cleared at the end.
            foreach (SavedMaps savedMap in savedMapList.ToArray())
            {
                // Entries named "CurrentPrintLayout" are never shown in the tree.
                if (savedMap.MapName == "CurrentPrintLayout")
                {
                    continue;
                }

                // The ID is stored as text in Name and read back with Convert.ToInt32. The enum
                // name in Tag is read back with Enum.Parse when loading.
                node = new TreeNode(savedMap.MapName);
                node.Name = savedMap.ID.ToString();
                node.Tag = savedMap.SavedMapType.ToString();
                root.Nodes.Add(node);

                // Folders get image 0 and are built recursively. Saved maps get image 3 and other
                // types image 15; both non-folder kinds use 10 when selected.
                if (savedMap.SavedMapType == SavedMapType.Folder)
                {
                    node.ImageIndex = 0;
                    // Folders start collapsed, so only the root is expanded after building.
                    node.SelectedImageIndex = 0;
                    node.Collapse();
                    //folders hold their own saved maps
                    DoBuildSavedMapTree(node, savedMap.ID, userID);
                }
                else if (savedMap.SavedMapType == SavedMapType.SavedMap)
                {
                    node.ImageIndex = 3;
                    node.SelectedImageIndex = 10;
                }
                else
                {
                    node.ImageIndex = 15;
                    node.SelectedImageIndex = 10;
                }
            }
            // The list is emptied once all its entries have been turned into nodes.
            savedMapList.Clear();
        }

        /// <summary>
        /// Returns true only when OpenSavedMap succeeds and no exception is raised afterwards.
        /// Legacy maps and newer maps take different restore paths.
        /// </summary>
        private bool LoadSavedMap()
        {
            // Stays false on every early return, on a failed open, and if any restore step throws
            // before the flag is set.
            bool bIsLoaded = false;
            try
            {
                //get workspace manager
                Logger.Write(string.Format("{0}.{1}",
                MethodBase.GetCurrentMethod().ReflectedType,
                MethodBase.GetCurrentMethod()));

                // Without a workspace manager, nothing can be loaded, so the user is told and
                // false is returned.
                if (_workspaceManager == null)
                {
                    MessageBox.Show("Workspace Manager does not exist, cannot load saved maps", "Saved Maps", MessageBoxButtons.OK);
                    return false;
                }

                //get the selected saved map data
                if ((treeViewSavedMaps == null) || (treeViewSavedMaps.Nodes.Count == 0) || (treeViewSavedMaps.SelectedNode == null))
                {
                    // An empty tree or no selection stops the load here.
                    MessageBox.Show("Please select a saved map or print layout", "Saved Maps", MessageBoxButtons.OK);
                    return false;
                }

                //is it a valid saved map - a folder cannot be loaded
                TreeNode currentNode = treeViewSavedMaps.SelectedNode;
                // Parses the enum name stored in Tag when the tree was built; the root's Tag is
                // Folder too.
                SavedMapType savedMapType = (SavedMapType)Enum.Parse(typeof(SavedMapType), currentNode.Tag.ToString());
                if (savedMapType == SavedMapType.Folder)
                {
                    // Folders, including the root, cannot be loaded.
                    MessageBox.Show("Please select a saved map or print layout", "Saved Maps", MessageBoxButtons.OK);
                    return false;
                }

                // Name holds the saved map ID written by DoBuildSavedMapTree.
                int savedMapID = Convert.ToInt32(currentNode.Name);
                // The restore ID is recorded, then every current theme is cleared before the open
                // is attempted. A failed open therefore leaves a cleared map.
                ThemeManager.Instance.RestoreSaveMapID = savedMapID;
                //clear out the map
                ClearAllThemeDisplays();

                // Legacy maps restore branch settings and their layout from LegacyManager. Newer
                // maps restore by saved ID.
                if (_workspaceManager.IsLegacySavedMap(savedMapID))
                {
                    //open the saved map
                    if (OpenSavedMap(savedMapID, chkUseAsTemplate.Checked))
                    {
                        //restore the theme on the map
                        RestoreAllThemeDisplays(chkUseAsTemplate.Checked);
                        // Branch mapping comes from the legacy settings object rather than from
                        // the saved map ID.
                        ThemeManager.Instance.RestoreBranchMapping(_workspaceManager.LegacyManager.MapInfoSettings.BranchInfoSettings);
                        this._workspaceManager.ApplyLegacyBranchLayerSettings();
                       
                        //need to restore the print layout (if exists)
                        if (_workspaceManager.LegacyPrintLayoutExists())
                        {
                            // A legacy layout is restored only when its info object is not null.
                            LegacyLayoutInfo legacyLayoutInfo = _workspaceManager.GetLegacyLayoutInfo();
                            if (legacyLayoutInfo != null)
                            {
                                // The print ID is set before RestoreMapLayout is called.
                                ThemeManager.Instance.MapControl.CurrentSavePrintId = savedMapID;
                                ThemeManager.Instance.MapControl.RestoreMapLayout(legacyLayoutInfo);
                            }
                        }
                        // The legacy path marks success here, without the label, layer order and
                        // view steps of the newer path.
                        bIsLoaded = true;
                        
                    }
                }
                else
                {
                    // Newer maps: themes, branch mapping, layout, premium settings, manual labels,
                    // layer order and view are restored in that order.
                    if (OpenSavedMap(savedMapID, chkUseAsTemplate.Checked))
                    {
                        //restore the theme on the map
                        RestoreAllThemeDisplays(savedMapID, chkUseAsTemplate.Checked);

                        //restore the flag for  the branch layer thematic shading
                        //restore the state of the user's branch layer mapping to be included in the load savemap query
                        ThemeManager.Instance.RestoreBranchMapping(savedMapID);


                        //load the print layout (if exists)
                        if (savedMapType == SavedMapType.PrintLayout)
                        {
                            // Only print layout entries restore a layout; plain saved maps skip
                            // it.
                            ThemeManager.Instance.MapControl.CurrentSavePrintId = savedMapID;
                            ThemeManager.Instance.MapControl.RestoreMapLayout(savedMapID);
                        }

                        // Premium settings also receive the template flag.
                        ThemeManager.Instance.MapControl.RestorePremiumMapSettings(savedMapID, chkUseAsTemplate.Checked);

                        // Manual labels are loaded onto the live map object.
                        _workspaceManager.LoadNewSavedMapManualLabels(savedMapID, ThemeManager.Instance.MapControl.Map.Map);
                        // Layer order is restored after the themes and labels have added their
                        // layers, so those layers can be found and moved.
                        RestoreTempLayerPositions(savedMapID);
                        // The saved view is set last; RestoreAllThemeDisplays also sets it before
                        // this.
                        this._workspaceManager.SetSavedMapView();
                        bIsLoaded = true;
                    }
                }

                //force a restore if a SavedMapType is loaded
                // - may occur due to legacy restores or thematic range themes which need to set up its own filters
                ThemeManager.Instance.ClearRangeThemeCreation();

                //if we loaded a saved map, then show its title on the window's caption bar
                if (bIsLoaded== true && !chkUseAsTemplate.Checked)
                {
                    // The caption shows the map name only after a real load; loading as a template
                    // leaves the caption unchanged.
                    ThemeManager.Instance.MapControl.DisplaySavedMapName(currentNode.Text);
                }
            }
            catch(Exception exp)
            {
                // Exceptions are handled here; bIsLoaded keeps the value it had when the exception
                // occurred.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }

            //set save map id as last saved map.                
            ThemeManager.Instance.MapControl.SaveLastSavedMap(false);
            // SaveLastSavedMap(false) just above sits outside the try, so it also runs after a
            // handled exception, but the early returns skip it.
            return bIsLoaded;
        }

        /// <summary>
        /// Restores layer order from a stored setting of entries shaped like alias|position,
        /// separated by ';'. Entries are processed from last to first. With "A|0;B|2" on a
        /// four-layer map, B is moved to index 2 first, then A to index 0.
        /// </summary>
        private void RestoreTempLayerPositions(int savedID)
        {
            Logger.Write(string.Format("{0}.{1}",
                MethodBase.GetCurrentMethod().ReflectedType,
                MethodBase.GetCurrentMethod()));

            //restore temp layers order-on-top
            string strTempLayersPositions =
				LANVARIO.Map.Manager.SQLDBManager.Instance.GetMapsLayerSettingsFromDB(savedID, MapsLayerKeys.TempLayersPositions, "");
            // Logs the ID with the raw setting string, before any parsing.
            Logger.Write(string.Format("savedID={0};settings={1}", savedID, strTempLayersPositions));
            // A null or empty setting leaves layer order unchanged.
            if (!string.IsNullOrEmpty(strTempLayersPositions))
            {
                string lyrAlias = string.Empty;
                int iRestorePos, iCurrentPos;
                IMapLayer ilayer = null;
                string[] settingsArray = strTempLayersPositions.Split(';');
                //need to reverse order of processing
                for (int i = settingsArray.Length - 1; i >= 0; i--)
                {
                    // Entries without a '|' are skipped.
                    int iSepPos = settingsArray[i].IndexOf('|');
                    if (iSepPos >= 0)
                    {
                        lyrAlias = settingsArray[i].Substring(0, iSepPos);
                        // A non-numeric position makes int.Parse throw. From LoadSavedMap, that
                        // reaches its exception handler before bIsLoaded is set.
                        iRestorePos = int.Parse(settingsArray[i].Substring(iSepPos + 1));
                        // The "Labels" layer is found by Name through a linear search; every other
                        // layer is found by alias through the Layers indexer.
                        if (lyrAlias == "Labels")
                        {
                            ilayer = pGetMapLayerByLayerName(ThemeManager.Instance.MapControl.Map.Map, lyrAlias);
                        }
                        else
                            ilayer = ThemeManager.Instance.MapControl.Map.Map.Layers[lyrAlias];
                        // Layers that no longer exist on the map are skipped silently.
                        if (ilayer != null)
                        {
                            iCurrentPos = ThemeManager.Instance.MapControl.Map.Map.Layers.IndexOf(ilayer);
                            int iMaxPos = ThemeManager.Instance.MapControl.Map.Map.Layers.Count - 1;
                            // Positions past the end are clamped to the last index and logged. For
                            // example, a saved 7 on a five-layer map becomes 4.
                            if (iRestorePos > iMaxPos)
                            {
                                Logger.Write(string.Format("iRestorePos={0};iMaxPos={1};lyrAlias={2}", iRestorePos, iMaxPos, lyrAlias));
                                iRestorePos = iMaxPos;
                            }
                            // A move happens only when the position differs. The layer control
                            // preferences flag is set only after a real move.
                            if (iRestorePos != iCurrentPos)
                            {
                                ThemeManager.Instance.MapControl.Map.Map.Layers.Move(iCurrentPos, iRestorePos);
                                ThemeManager.Instance.LayerControlPrefrencesOn = true;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first layer whose Name equals layerName, or null if none matches.
        /// </summary>
        private IMapLayer pGetMapLayerByLayerName(MapInfo.Mapping.Map map, string layerName)
        {
            IMapLayer layer = null;
            foreach (IMapLayer mLayer in map.Layers)
            {
                if (mLayer.Name == layerName)
                {
                    layer = mLayer;
                    break;
                }
            }
            return layer;
        }

        /// <summary>
        /// Clear all the theme configuration when load saved map 
        /// e.g. range, pie, dot density, thematic overlay, etc.
        /// </summary>
        private void ClearAllThemeDisplays()
        {
            Logger.Write(string.Format("{0}.{1}",
                MethodBase.GetCurrentMethod().ReflectedType,
                MethodBase.GetCurrentMethod()));

            // Blocks range theme creation while displays are torn down. LoadSavedMap calls
            // ClearRangeThemeCreation after its restore paths.
            ThemeManager.Instance.BlockRangeThemeCreation();

            //clear displays
            CleanRangeThematicfromMap();
            // Resets the range theme labels and layer, then forgets the selected range variable.
            lblSelectALayerThematicShading.Text = "Current: No layer selected";
            lblChangeDispSettingThematicShading.Text = "Current: default";
            ThemeManager.Instance.RemoveRangeThemeLayer();
            _mapConfigManager.LastSelectedThematicShading = null;

            // Removes the pie theme and its layer, and resets its label.
            CleanPieThematicfromMap();
            ThemeManager.Instance.RemovePieChartLayer();
            lblChangeDispSettingPieChart.Text = "Current: default";

            // Removes the dot density theme and its layer, and resets its label.
            CleanDotDensityThematicfromMap();
            ThemeManager.Instance.RemoveDotDensityLayer();
            lblChangeDispSettingDotDensity.Text = "Current: default";

            // Removes the thematic overlay and its layer, and resets its label.
            CleanThematicOverlayfromMap();
            ThemeManager.Instance.RemoveThematicOverlayLayer();
            lblChangeDispSettingThematicOverlay.Text = "Current: default";


            // Labels are cleaned before the data label font and layer are reset below.
            CleanLabelsFromMap();


            //Since MapInfo 12.5, sometimes we meet the exception because of null style - mapplus++ will give a default style.
            if (CustomLabelHelper.Instance.DataLabelTextStyleDlg != null)
            {
                CustomLabelHelper.Instance.DataLabelTextStyleDlg.FontStyle =
                    new MapInfo.Styles.Font("Arial", 10, Color.FromArgb(0, 0, 255), Color.Black,
                        FontFaceStyle.Normal, FontWeight.Normal, TextEffect.None, TextDecoration.None, TextCase.Default, false, false);
            }
            lblChangeDispSettingAddDataLabel1.Text = "Current: default";
            // Removes the data label layer and clears its font after the dialog font reset above.
            CustomLabelHelper.Instance.RemoveDataLabelLayerFromMap();
            CustomLabelHelper.Instance.DataLabelFont = null;

            // Tree states are cleared before the defaults are reloaded.
            CleanAllTreeStates();

            //reload the default settings
            LoadDefaultLocationMapSetting();
            // The default location, range, overlay, dot density and pie settings are reloaded
            // after everything is cleared.
            LoadDefaultRangeSetting();
            LoadDefaultOverlaySetting();
            LoadDefaultDotDensitySetting();
            LoadDefaltPieSetting();
            // The pie fill style is cleared after the pie defaults are reloaded.
            ThemeManager.Instance.ThemePieFillStyle = null;
        }

        /// <summary>
        /// Read the saved map theme configurations from DB and re-load the master tables
        /// </summary>
        /// <param name="savedID"></param>
        private void RestoreAllThemeDisplays(int savedID, bool useAsTemplate)
        {
            // Restores themes in this order: geographic level, range, pie, dot density, overlay,
            // data labels. It then applies them all through OnMapSettingApply and sets the saved
            // view.
            Logger.Write(string.Format("{0}.{1}",
                MethodBase.GetCurrentMethod().ReflectedType,
                MethodBase.GetCurrentMethod()));

            lblSelectALayerThematicShading.Text = "Current: No layer selected";

            // Template loads keep the current geographic level instead of restoring the saved one.
            if (!useAsTemplate)
            {
                //restore the map level
                RestoreGeographicBreakdown(savedID);
            }

            //restore range theme selection based on saved maps data
            ThemeManager.Instance.rangeThemeShadingOnMap = true;
            // The range step starts with shading marked on and no pie-derived variable.
            ThemeManager.Instance.rangeThemeDemogvarFromPie = null;
            // When no range theme is restored, shading is turned off and a default range variable,
            // expression and table are set as the last selection.
            if (!RestoreRangeThemeDisplay(savedID, useAsTemplate))
            {
                ThemeManager.Instance.rangeThemeShadingOnMap = false;
                ThemeManager.Instance.ApplyTheme = false;
                this._mapConfigManager.LastSelectedThematicShading = new DemogVars();
                this._mapConfigManager.LastSelectedThematicShading.VarName = ConstantHelper.DEFAULTRANGEDTHEMEFILTER;
                this._mapConfigManager.LastSelectedThematicShading.AggregateExpr = ConstantHelper.DEFAULTRANGEAGGEXPR;
                this._mapConfigManager.LastSelectedThematicShading.Tables = ConstantHelper.DEFAULRANGETABLE;
            }
            // A pie restore can trigger a second range restore, but only when the first range
            // restore left shading off.
            if (RestorePieChartDisplay(savedID, useAsTemplate))
            {
                if (ThemeManager.Instance.rangeThemeShadingOnMap == false)
                {
                    //Above we check ThemeManager.Instance.rangeThemeShadingOnMap==false will enter RestoreRangeThemeDisplay.
                    //ThemeManager.Instance.rangeThemeShadingOnMap will become true if RestoreRangeThemeDisplay performs thematic.
                    //If saved map only contains pie(no range) RestoreRangeThemeDisplay will be performed twice.
                    //This block will avoid that.
                    if (ThemeManager.Instance.rangeThemeShadingOnMap == false && ThemeManager.Instance.rangeThemeDemogvarFromPie != null)
                    {
                        // The pie-derived variable replaces the default selection only when the
                        // pie restore supplied one.
                        this._mapConfigManager.LastSelectedThematicShading = ThemeManager.Instance.rangeThemeDemogvarFromPie;
                    }
                    // After the second range restore, ApplyTheme is turned off and the pie
                    // variable is cleared.
                    RestoreRangeThemeDisplay(savedID, useAsTemplate);
                    ThemeManager.Instance.ApplyTheme = false;
                    ThemeManager.Instance.rangeThemeDemogvarFromPie = null;
                }
            }
            //restore dot density theme selection based on saved maps data
            RestoreDotDensityDisplay(savedID, useAsTemplate);
            //restore thematic overlay based on saved maps data
            RestoreThematicOverlayDisplay(savedID, useAsTemplate);
            //restore data labels based on saved maps data
            RestoreDataLabelsDisplay(savedID);

            //apply the restored settings to the map
            OnMapSettingApply(null);

            //restore view on the map
            this._workspaceManager.SetSavedMapView();
            // When no theme is to be applied, the last selection is cleared after
            // OnMapSettingApply has used it.
            if (!ThemeManager.Instance.ApplyTheme)
                this._mapConfigManager.LastSelectedThematicShading = null;
        }
        #endregion

        #endregion Region
    }
}
