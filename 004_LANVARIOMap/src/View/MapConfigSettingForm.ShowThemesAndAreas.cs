/*
 * Turns the form's radio-button choices into map theme requests and refreshes the form's labels
 * and tooltips from the current settings. The pie, dot-density and overlay paths share one
 * pattern. The checked geography radio picks an AreaType and its display name, and the checked
 * data-file radio picks which _mapConfigManager query fills a DataTable. The table is then handed
 * to the ThemeManager singleton, which draws the theme. Shared state lives in
 * ThemeManager.Instance (flags such as IsFirstPieTheme, IsLastPieThemeDlgOpen and the apply
 * preferences) and in CustomLabelHelper.Instance.StateOfForm, which saves and restores the radio
 * selections. ApplyCustomizeYourDisplayAreaSetings reads the "Current: Custom" label text that the
 * dialog handlers write.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using Microsoft.Practices.EnterpriseLibrary.Logging;
using MapInfo.Engine;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Manager;


namespace LANVARIO.Map.View
{
    public partial class MapConfigSettingForm : BaseForm
    {
        //method to show pie chart
        private void ShowPieChart(bool showDialog)
        {
            //Get area selection
            AreaType selectetedType = (radioBtnCensusTract.Checked ? AreaType.Tract : (radioBtnCountry.Checked ? AreaType.County : (radioBtnMSA.Checked ? AreaType.MSA : (radioBtnState.Checked ? AreaType.State : AreaType.Tract))));
            // The geography radios are read in order Census Tract, County, MSA, State, and the
            // first checked one wins; if none is checked both the AreaType above and this name
            // fall back to Tract, so the two always agree.
            string areaName = radioBtnCensusTract.Checked ? "Tract" : (radioBtnCountry.Checked ? "County" : (radioBtnMSA.Checked ? "MSA" : (radioBtnState.Checked ? "State" : "Tract")));

            List<DemogVars> selectedPieColumns = new List<DemogVars>();            
            // A column whose VarName is "Current File: Active Filter" with an empty AggregateExpr
            // is left out of the pie query; all other columns are kept in dictionary order.
            foreach (var rangeThemeColumn in ThemeManager.Instance.PieColumnsInformation.Values)
            {
                if (!(rangeThemeColumn.VarName == "Current File: Active Filter" && rangeThemeColumn.AggregateExpr.Equals(string.Empty)))
                {
                    selectedPieColumns.Add(rangeThemeColumn);
                }
            }

            // If every column was filtered out there is nothing to query, so no theme is drawn and
            // the progress bar is left untouched.
            if (selectedPieColumns.Count == 0)
            {
                return;
            }

            DataTable pieThemeQueryTable = new DataTable();
            // Assessment areas take priority over custom areas, and any other data-file choice
            // falls through to the current file. The last argument is the first selected column's
            // IsFromCurrentFile as text, or "0" when it is null, so all columns are queried with
            // the first column's source flag.
            if (radioBtnUserDefineAssessment.Checked)
            {
                pieThemeQueryTable = _mapConfigManager.GetAssessmentAreasFilesInformation(selectetedType, selectedPieColumns, ThemeType.Pie, (selectedPieColumns[0].IsFromCurrentFile == null ? "0" : selectedPieColumns[0].IsFromCurrentFile.ToString()));
            }
            else if (radioBtnCustomArea.Checked)
            {
                pieThemeQueryTable = _mapConfigManager.GetCustomAreasFilesInformation(selectetedType, selectedPieColumns, ThemeType.Pie, (selectedPieColumns[0].IsFromCurrentFile == null ? "0" : selectedPieColumns[0].IsFromCurrentFile.ToString()));
            }
            else
            {
                pieThemeQueryTable = _mapConfigManager.GetCurrentFileAreasInformation(selectetedType, selectedPieColumns, ThemeType.Pie, (selectedPieColumns[0].IsFromCurrentFile == null ? "0" : selectedPieColumns[0].IsFromCurrentFile.ToString()));
            }

            // The flag is set before the result is checked so that a good result leaves it true;
            // ReApplyPieOnZoomChange only rebuilds the pie while this flag is true, and each
            // failure branch below clears it again.
            ThemeManager.Instance.IsFirstPieTheme = true;
            if (pieThemeQueryTable == null)
            {
                //Theme Data is null
                if (ThemeManager.Instance.MapControl.thematicsNotFoundMessage != null && !ThemeManager.Instance.MapControl.thematicsNotFoundMessage.ContainsKey((int)ThemeType.Pie))
                {
                    // The message dictionary is keyed by the theme type as an int, so a failure on
                    // a repeated call does not try to add a second Pie entry.
                    ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Add((int)(ThemeType.Pie), "Pie theme data is not available for the specified map.");
                }
                // Forcing the bar to 100 and hiding it ends the progress display for this request,
                // and DoEvents lets the form repaint before the theme call below.
                ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                ThemeManager.Instance.MapControl.HideProgressBar();
                Application.DoEvents();
                ThemeManager.Instance.IsFirstPieTheme = false;
            }
            else if (pieThemeQueryTable != null && pieThemeQueryTable.Columns.Count == 1 && pieThemeQueryTable.Columns[0].Caption == "Error")
            {
                if(!ThemeManager.Instance.MapControl.thematicsNotFoundMessage.ContainsKey((int)ThemeType.Pie))
                {
                    ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Add((int)(ThemeType.Pie), "Pie theme data is not available for the specified map.");
                }                
                ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                ThemeManager.Instance.MapControl.HideProgressBar();
                Application.DoEvents();
                ThemeManager.Instance.IsFirstPieTheme = false;
            }
            else if (pieThemeQueryTable != null && pieThemeQueryTable.Rows.Count == 0)
            {
                if (!ThemeManager.Instance.MapControl.thematicsNotFoundMessage.ContainsKey((int)ThemeType.Pie))
                {
                    ThemeManager.Instance.MapControl.thematicsNotFoundMessage.Add((int)(ThemeType.Pie), "Pie theme data is not available for the specified map.");
                }                
                ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                ThemeManager.Instance.MapControl.HideProgressBar();
                Application.DoEvents();
                ThemeManager.Instance.IsFirstPieTheme = false;
                ThemeManager.Instance.modifyPieThemeDlg = null;                
            }

            // ShowPie is reached on every path after the query, including the failure branches
            // above, so it receives whatever table came back, possibly null or empty.
            ThemeManager.Instance.ShowPie(areaName, selectetedType, pieThemeQueryTable, showDialog);

            // The dialog is only opened when the caller asks for it; a true result records that
            // the pie settings now come from the modify dialog.
            if (showDialog && ThemeManager.Instance.ShowModifyPieThemeDlg(false))
            {
                ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;
            }
        }

        /// <summary>
        /// Draws a dot-density theme for the single layer held in DotDensitySelectedLayer, using
        /// the same area and data-file selection as the pie path; with no selected layer the method
        /// does nothing.
        /// </summary>
        public void ShowDotDensityTheme(bool showDialog)
        {
            AreaType selectetedDotDensityType = (radioBtnCensusTract.Checked ? AreaType.Tract : (radioBtnCountry.Checked ? AreaType.County : (radioBtnMSA.Checked ? AreaType.MSA : (radioBtnState.Checked ? AreaType.State : AreaType.Tract))));

            if (ThemeManager.Instance.DotDensitySelectedLayer != null)
            {
                string areaName = radioBtnCensusTract.Checked ? "Tract" : (radioBtnCountry.Checked ? "County" : (radioBtnMSA.Checked ? "MSA" : (radioBtnState.Checked ? "State" : "Tract")));

                List<DemogVars> selectedDemoVars = new List<DemogVars>();
                // The manager queries take a list, so the one selected layer is wrapped in a
                // one-item list.
                selectedDemoVars.Add(ThemeManager.Instance.DotDensitySelectedLayer);

                DataTable overlayThemeQueryTable = new DataTable();

                // For the active-filter entry with no aggregate expression no query is run, and
                // ShowDotDensity receives a null table.
                if (ThemeManager.Instance.DotDensitySelectedLayer.VarName == "Current File: Active Filter" && ThemeManager.Instance.DotDensitySelectedLayer.AggregateExpr.Equals(string.Empty))
                {
                    overlayThemeQueryTable = null;
                }

                else
                {
                    // The query is made with ThemeType.Range, not a dot-density type; its result
                    // is passed on without the null or "Error" checks used in the pie and overlay
                    // paths.
                    if (radioBtnUserDefineAssessment.Checked)
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetAssessmentAreasFilesInformation(selectetedDotDensityType, selectedDemoVars, ThemeType.Range, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }
                    else if (radioBtnCustomArea.Checked)
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetCustomAreasFilesInformation(selectetedDotDensityType, selectedDemoVars, ThemeType.Range, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }
                    else
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetCurrentFileAreasInformation(selectetedDotDensityType, selectedDemoVars, ThemeType.Range, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }
                }

                ThemeManager.Instance.ShowDotDensity(areaName, selectetedDotDensityType, overlayThemeQueryTable, showDialog);
            }
        }


        /// <summary>
        /// Opens the overlay settings dialog; when the user accepts, the label is set to "Current:
        /// Custom", which ApplyCustomizeYourDisplayAreaSetings later reads to keep the custom
        /// overlay settings instead of resetting them.
        /// </summary>
        public void ShowThematicOverlayDlg()
        {
            try
            {
                // Logs the declaring type and method signature on entry, as the other logging
                // methods in this class do.
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                bool dlgStatus = ThemeManager.Instance.ShowModifyOverlayThemeDlg();
                if (dlgStatus)
                {
                    lblChangeDispSettingThematicOverlay.Text = "Current: Custom";
                    ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.ModifyOverlayDialog;
                }
            }
            catch (Exception exp)
            {
                // Exceptions go to the Enterprise Library policy named "ExceptionPolicy"; its
                // return value is ignored, so the exception is not rethrown from here.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Shows the current assessment areas on labelCurrent, cut to 50 characters with "..."
        /// added when longer; for example, a 63-character list shows its first 50 characters
        /// followed by "...".
        /// </summary>
        private void SetAssessmentAreaValue()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (_mapConfigManager.CurrentAssessmentAreas != string.Empty)
                {
                    // Substring length is capped at the string length, so strings of 50 characters
                    // or fewer are shown whole.
                    labelCurrent.Text = "Current: " + _mapConfigManager.CurrentAssessmentAreas.Substring(0,
                        _mapConfigManager.CurrentAssessmentAreas.Length > 50 ? 50 : _mapConfigManager.CurrentAssessmentAreas.Length);
                }
                else
                {
                    labelCurrent.Text = "Current: None";
                }
                // The check uses the full untruncated length, so "..." is added only when
                // characters were actually cut off.
                if (_mapConfigManager.CurrentAssessmentAreas.Length > 50)
                {
                    labelCurrent.Text += "...";
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// The database is read only when the flag is set; otherwise the label and tooltip are
        /// rebuilt from the value the manager already holds.
        /// </summary>
        public void GetAssessmentAreaFromDB(int censusYear, bool getAssessmentAreaFromDB)
        {
            if (getAssessmentAreaFromDB)
            {
                _mapConfigManager.GetAssessmentArea(censusYear);
            }
            SetAssessmentAreaValue();
            // The tooltip is set only for a non-empty value, so an empty list leaves any earlier
            // tooltip on the label in place.
            if (!string.IsNullOrEmpty(_mapConfigManager.CurrentAssessmentAreas))
            {
                toolTipMapConfigSetting.SetToolTip(labelCurrent, SplitToolTipForAssessment(_mapConfigManager.CurrentAssessmentAreas));
            }
        }

        /// <summary>
        /// Shows the current custom areas on lblCustomArea in full, without truncation, and adds
        /// "..." when the text is longer than 50 characters.
        /// </summary>
        private void SetCustomAreaValue()
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (_mapConfigManager.CurrentCustomAreas != string.Empty)
                {
                    lblCustomArea.Text = "Current: " + _mapConfigManager.CurrentCustomAreas;
                }
                else
                {
                    lblCustomArea.Text = "Current: None";
                }
                if (_mapConfigManager.CurrentCustomAreas.Length > 50)
                {
                    lblCustomArea.Text += "...";
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Returns the screen point just below the control's bottom-left corner, for example a
        /// control at screen (100, 200) that is 25 high gives (100, 225). With a null control it
        /// returns this form's own screen origin, and if an exception occurs it returns the point
        /// as assigned so far, possibly (0, 0).
        /// </summary>
        private Point GetLocation(Control control)
        {
            Point newPointFilterForm = new Point();
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                Point point1 = PointToScreen(Point.Empty);
                if (control == null)
                {
                    return point1;
                }
                newPointFilterForm = control.PointToScreen(Point.Empty);
                newPointFilterForm.Y = newPointFilterForm.Y + control.Height;
                point1 = PointToScreen(Point.Empty);
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
            return newPointFilterForm;
        }

        /// <summary>
        /// Sizes this form to 10 pixels less than the nearest ancestor named "splitContainer"; for
        /// a container 600 high the form becomes 590 high.
        /// </summary>
        private void SetHeight(Control control)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (control == null)
                {
                    return;
                }
                Control parentControl = control;
                // The walk stops at the first control named "splitContainer", including the
                // control itself. If no such ancestor exists it stops at the top-most parent,
                // whose height is used instead.
                while (parentControl.Parent != null)
                {
                    if (parentControl.Name == "splitContainer")
                    {
                        break;
                    }
                    parentControl = parentControl.Parent;
                }
                this.Height = parentControl.Height - 10;
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Selects the current-view or map-area radio. Only one branch runs, so the other radio is
        /// left to the radio group's own unchecking.
        /// </summary>
        public void SetMapView(bool IsCurrent)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (IsCurrent)
                {
                    radioBtnCurrent.Checked = true;
                }
                else
                {
                    radioBtnMapArea.Checked = true;
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Only acts while the map-area radio is checked: each map in the session is zoomed to the
        /// current result set, when one exists.
        /// </summary>
        private void ApplyMapViewArea()
        {
            if (radioBtnMapArea.Checked)
            {
                if (MapState.currentResultSetFeatureCollection != null)
                {
                    for (int mapCounter = 0; mapCounter < Session.Current.MapFactory.Count; mapCounter++)
                    {
                        Session.Current.MapFactory[mapCounter].SetView(MapState.currentResultSetFeatureCollection);
                    }
                }
                // Switching back to the current-view radio and storing MapView as false makes the
                // map-area zoom a one-time action, so it does not repeat on the next apply or when
                // the form state is restored.
                radioBtnCurrent.Checked = true;
                CustomLabelHelper.Instance.StateOfForm.MapView = false;
            }
        }
        /// <summary>
        /// Passes straight through to the manager, which stores the current LAR file in the
        /// database.
        /// </summary>
        public void SaveLARfileInfo()
        {
            _mapConfigManager.SaveCurrentLARfileIntoDB();
        }
        /// <summary>
        /// Returns the manager's result for loading the current LAR file from the database.
        /// </summary>
        public bool GetCurrentLARfileInfoFromDB()
        {
            return _mapConfigManager.GetCurrentLARfileFromDB();
        }
        /// <summary>
        /// Builds a tooltip by turning each comma into a space and starting a new line once the
        /// accumulated text exceeds 50 characters. For example, "A,B" gives "A B " with no line
        /// break.
        /// </summary>
        internal string SplitToolTip(string strOrig)
        {
            string strSpaceReplace = " ";
            string strBreak = "\n";
            string strPiece = null;
            string strPieces = null;
            string strFinal = null;

            foreach (string str in strOrig.Split(','))
            {
                strPiece = str;
                strPieces = (strPieces + strPiece + strSpaceReplace);

                // The line is flushed only after a piece pushes it past 50, so one line can run
                // longer than 50 by up to one piece.
                if (strPieces.Length > 50)
                {
                    strFinal = strFinal + strPieces + strBreak;
                    strPieces = "";
                }
            }

            // When the leftover text after the last break is under 8 characters, the final space
            // and newline are cut from the text before it, so the short remainder is joined onto
            // the previous line rather than standing alone.
            if (!(strFinal == null) && strPieces.Length < 8 && strFinal.Length > 2)
            {
                strFinal = strFinal.Substring(0, strFinal.Length - 2);
            }
            if (strFinal != null && strFinal.LastIndexOf(",") >= 0)
            {
                strFinal = strFinal.Remove(strFinal.LastIndexOf(","));
            }
            return strFinal + strPieces;
        }

        /* SEPARATE METHOD CAUSE NOW HIGHLIGHTED DISPLAY FOR USER DEFINED */
        /* Replace Char space to change because highlighed ....... item are shown */
        internal string SplitToolTipForAssessment(string strOrig)
        {
            // Same line-wrapping as SplitToolTip, but pieces are joined with " , " and the limit
            // is 40 characters. For example, "A,B" builds "A , B , ", and removing from the last
            // comma returns "A , B ".
            string strSpaceReplace = " , ";
            string strBreak = "\n";
            string strPiece = null;
            string strPieces = null;
            string strFinal = null;

            foreach (string str in strOrig.Split(','))
            {
                strPiece = str;
                strPieces = (strPieces + strPiece + strSpaceReplace);

                if (strPieces.Length > 40)
                {
                    strFinal = strFinal + strPieces + strBreak;
                    strPieces = "";
                }
            }

            // As in SplitToolTip, cutting the last two characters turns a trailing " , \n" into "
            // ," so a short remainder continues the previous line.
            if (!(strFinal == null) && strPieces.Length < 8 && strFinal.Length > 2)
            {
                strFinal = strFinal.Substring(0, strFinal.Length - 2);
            }
            strFinal += strPieces;
            // Every piece is followed by " , ", so cutting at the last comma removes the separator
            // left after the final piece.
            strFinal = strFinal.Remove(strFinal.LastIndexOf(","));
            return strFinal;
        }


        /// <summary>
        /// Switches to the saved-maps tab, or to the settings tab; choosing the settings tab also
        /// clears the use-as-template checkbox.
        /// </summary>
        public void SetSelectedTab(bool bTabPageMapSaved)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodInfo.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                if (bTabPageMapSaved)
                {
                    tabControlMapSettings.SelectedTab = tabPageMapSaved;
                }
                else
                {
                    tabControlMapSettings.SelectedTab = tabPageMapSetting;
                    chkUseAsTemplate.Checked = false;
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// Restores the radio selections from the shared StateOfForm. Any Type other than Tract,
        /// County or MSA selects State.
        /// </summary>
        public void SetCurrentMapSettingsFormState()
        {
            if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.Tract)
            {
                radioBtnCensusTract.Checked = true;
            }
            else if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.County)
            {
                radioBtnCountry.Checked = true;
            }
            else if (CustomLabelHelper.Instance.StateOfForm.Type == AreaType.MSA)
            {
                radioBtnMSA.Checked = true;
            }
            else
            {
                radioBtnState.Checked = true;
            }

            // DataFileDisplay holds the name of the radio button to check; a value matching none
            // of the three names leaves the data-file radios as they are.
            if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCurrentFile")
            {
                radioBtnCurrentFile.Checked = true;
            }
            else if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnUserDefineAssessment")
            {
                radioBtnUserDefineAssessment.Checked = true;
            }
            else if (CustomLabelHelper.Instance.StateOfForm.DataFileDisplay == "radioBtnCustomArea")
            {
                radioBtnCustomArea.Checked = true;
            }

            if (CustomLabelHelper.Instance.StateOfForm.MapView)
            {
                radioBtnMapArea.Checked = true;
            }
            else
            {
                radioBtnCurrent.Checked = true;
            }
        }
        //NEW METHOD SHOW OVERLAY
        private void ApplyThematicOverlay()
        {
            // Draws a thematic overlay for ThematicOverlaySelectedLayer with the same area and
            // data-file choice as the pie path, querying with ThemeType.Overlay.
            AreaType selectetedType = (radioBtnCensusTract.Checked ? AreaType.Tract : (radioBtnCountry.Checked ? AreaType.County : (radioBtnMSA.Checked ? AreaType.MSA : (radioBtnState.Checked ? AreaType.State : AreaType.Tract))));
            string areaName = radioBtnCensusTract.Checked ? "Tract" : (radioBtnCountry.Checked ? "County" : (radioBtnMSA.Checked ? "MSA" : (radioBtnState.Checked ? "State" : "Tract")));

            if (ThemeManager.Instance.ThematicOverlaySelectedLayer != null)
            {
                List<DemogVars> selectedDemoVars = new List<DemogVars>();
                selectedDemoVars.Add(ThemeManager.Instance.ThematicOverlaySelectedLayer);
                DataTable overlayThemeQueryTable = new DataTable();

                // The active-filter entry with no aggregate skips both the query and the checks
                // below, so ShowThematicOverlay receives a null table.
                if (selectedDemoVars[0].VarName == "Current File: Active Filter" && selectedDemoVars[0].AggregateExpr.Equals(string.Empty))
                {
                    overlayThemeQueryTable = null;
                }
                else
                {
                    if (radioBtnUserDefineAssessment.Checked)
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetAssessmentAreasFilesInformation(selectetedType, selectedDemoVars, ThemeType.Overlay, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }
                    else if (radioBtnCustomArea.Checked)
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetCustomAreasFilesInformation(selectetedType, selectedDemoVars, ThemeType.Overlay, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }
                    else
                    {
                        overlayThemeQueryTable = _mapConfigManager.GetCurrentFileAreasInformation(selectetedType, selectedDemoVars, ThemeType.Overlay, (selectedDemoVars[0].IsFromCurrentFile == null ? "0" : selectedDemoVars[0].IsFromCurrentFile.ToString()));
                    }

                    // A null or "Error" result shows a message box, ends the progress bar and
                    // returns before the overlay is drawn.
                    if (overlayThemeQueryTable == null)
                    {
                        MessageBox.Show("Data is not available.");
                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();
                        Application.DoEvents();
                        return;
                    }
                    else if (overlayThemeQueryTable != null && overlayThemeQueryTable.Columns.Count == 1 && overlayThemeQueryTable.Columns[0].Caption == "Error")
                    {
                        MessageBox.Show("Data is not available.");
                        ThemeManager.Instance.MapControl.SetProgressBarValue(100);
                        ThemeManager.Instance.MapControl.HideProgressBar();
                        return;
                    }
                }

                ThemeManager.Instance.ShowThematicOverlay(areaName, selectetedType, overlayThemeQueryTable);
            }
        }

        /// <summary>
        /// Re-applies the pie theme when pie display is on and at least one pie column exists;
        /// otherwise the pie chart is removed.
        /// </summary>
        private void ApplyPieRangedTheme()
        {
            if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.PieColumnsInformation.Count > 0)
            {
                // When the pie dialog was open last time, the pie is rebuilt from a fresh query
                // first and the dialog is shown again. If the dialog returns false the pie labels
                // are reset to their "no layer" and "default" text.
                if (ThemeManager.Instance.IsLastPieThemeDlgOpen)
                {
                    //Call ShowPieChart
                    ShowPieChart(false);
                    if (!ThemeManager.Instance.ShowModifyPieThemeDlg(false))
                    {
                        lblSelectALayerPieChart.Text = "Current: No layer selected";
                        lblChangeDispSettingPieChart.Text = "Current: default";
                    }
                }
                else
                {
                    // Without a previously open dialog, both pie flags are cleared before the
                    // dialog is shown; a true result records that the modify dialog now supplies
                    // the pie settings.
                    ThemeManager.Instance.IsFirstPieTheme = false;
                    ThemeManager.Instance.IsLastPieThemeDlgOpen = false;

                    if (ThemeManager.Instance.ShowModifyPieThemeDlg(false))
                    {
                        ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;
                    }
                    else
                    {
                        lblSelectALayerPieChart.Text = "Current: No layer selected";
                        lblChangeDispSettingPieChart.Text = "Current: default";
                    }
                }
                // The tooltip and ApplyModifyPieTheme run after either branch, so they see the
                // preference chosen above.
                SetToolTip();
                ThemeManager.Instance.ApplyModifyPieTheme();
            }
            else
            {
                ThemeManager.Instance.ReomvePieChart();
            }
        }
        /// <summary>
        /// Rebuilds the pie chart after a zoom change, but only while IsFirstPieTheme is true,
        /// which ShowPieChart leaves set after a query that did not fail.
        /// </summary>
        public void ReApplyPieOnZoomChange()
        {
            try
            {
                if (ThemeManager.Instance.IsFirstPieTheme)
                {
                    if (ThemeManager.Instance.ApplyPieTheme && ThemeManager.Instance.PieColumnsInformation.Count > 0)
                    {
                        bool IsActiveFilterExists = false;

                        if (ThemeManager.Instance.PieColumnsInformation.Count > 0)
                        {
                            // If any pie column is the active-filter entry with an empty
                            // aggregate, the pie is not rebuilt; ShowPieChart would leave such
                            // columns out of the query.
                            foreach (string checkActiveFilterSelected in ThemeManager.Instance.PieColumnsInformation.Keys)
                            {
                                if (ThemeManager.Instance.PieColumnsInformation[checkActiveFilterSelected].VarName == "Current File: Active Filter"
                                    && ThemeManager.Instance.PieColumnsInformation[checkActiveFilterSelected].AggregateExpr.Equals(string.Empty))
                                {
                                    IsActiveFilterExists = true;
                                    break;
                                }
                            }
                        }

                        if (!IsActiveFilterExists)
                        {

                            if (ThemeManager.Instance.IsLastPieThemeDlgOpen)
                            {
                                //Call ShowPieChart
                                ShowPieChart(false);
                                // The dialog result is not used on this path, unlike the else
                                // branch, where a true result updates IsModifyPieApply.
                                ThemeManager.Instance.ShowModifyPieThemeDlg(false);
                            }
                            else
                            {
                                ThemeManager.Instance.IsFirstPieTheme = false;
                                ThemeManager.Instance.IsLastPieThemeDlgOpen = false;
                                if (ThemeManager.Instance.ShowModifyPieThemeDlg(false))
                                {
                                    ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ModifyPieDialog;
                                }
                            }
                            ThemeManager.Instance.ApplyModifyPieTheme();
                            // Reloads the legend after the pie is re-applied.
                            ThemeManager.Instance.MapControl.RefreshLoadLegend();
                        }
                        else
                        {
                            //Remove Pie                        
                            MapInfo.Data.Table pieTable = Session.Current.Catalog.GetTable("LANVARIOTempPieLayer");
                            if (pieTable != null)
                            {
                                // Close the previously opened table.
                                pieTable.Close();
                            }
                        }
                    }
                    else
                    {
                        ThemeManager.Instance.ReomvePieChart();
                    }
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }
        }

        /// <summary>
        /// For each theme kind, a label reading "Current: Custom" keeps the user's custom settings;
        /// any other text replaces the settings object with a new one and sets the preference to
        /// Default.
        /// </summary>
        private void ApplyCustomizeYourDisplayAreaSetings(object sender)
        {
            if (lblChangeDispSettingThematicOverlay.Text == ("Current: Custom"))
            {
                ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.OverlayChangeDisplay;
            }
            else
            {
                // Overlay and range share _mapConfigSettingModifyRangeOverlayDialog, so when
                // neither is custom the range object created below replaces this overlay one.
                _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Overlay);
                ThemeManager.Instance.IsModifyOverlayApply = ThemeOverlayApplyPrefrence.Default;
            }

            if (lblChangeDispSettingThematicShading.Text == ("Current: Custom"))
            {
                ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.RangeChangeDisplay;
            }
            else
            {
                _mapConfigSettingModifyRangeOverlayDialog = new ModifyRange_OverLaySettings(ThemeType.Range);
                ThemeManager.Instance.IsModifyThemeApply = ThemeShadingApplyPrefrence.Default;
            }

            if (lblChangeDispSettingPieChart.Text == ("Current: Custom"))
            {
                // The sender's type name is compared, so the ChangeDisplay preference is set only
                // for a sender whose type is named exactly "Button"; for any other sender the
                // current pie preference stays as it was.
                if (sender != null && sender.GetType().Name == "Button")
                {
                    ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.ChangeDisplay;
                }
            }
            else
            {
                _pieChartSetting = new PIEChartChangeSetting();
                ThemeManager.Instance.IsModifyPieApply = PieApplyPrefrence.Default;
            }

            // Dot-density follows the same pattern: custom keeps ChangeDisplay, otherwise a new
            // default settings object is created.
            if (lblChangeDispSettingDotDensity.Text == ("Current: Custom"))
            {
                ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.ChangeDisplay;
            }
            else
            {
                _dotDensitySetting = new DotDensityChangeSetting();
                ThemeManager.Instance.IsDotDensityDialogApply = DotDensityPrefrence.Default;
            }
        }
    }
}
