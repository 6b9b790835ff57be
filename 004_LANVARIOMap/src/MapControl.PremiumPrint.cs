/*
 * Runs the batch print and export commands for three kinds of premium map sets (assessment areas,
 * grid atlas panels and time-scale periods), plus two helpers that paint grid rulers onto a map
 * bitmap. Each handler shows a selection dialog, then goes through the chosen items one at a time,
 * redrawing the map for each before printing or exporting it. For printing, the first item opens
 * the interactive MapPrintLayout form and its page layout is saved as "MyLayout". Every later item
 * restores that saved layout into a 1×1 form that is never shown with ShowDialog, and prints it
 * directly. The handlers share ThemeManager.Instance flags, CurrentAssessmentFileName and
 * isFirstSave with the rest of the control. Their finally blocks put the map back to what was
 * showing before the command.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Tools;
using MapInfo.Data;
using MapInfo.Engine;
using LANVARIO.Map.Manager;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;
using System.Linq;
using LANVARIO.Map.Controls;
using LANVARIO.Map.Entities;
using LANVARIO.Map.View;
using System.Linq.Expressions;
using MapInfo.Styles;
using System.Runtime.InteropServices;
using System.Drawing.Drawing2D;
using MapInfo.Windows.Dialogs;
using LANVARIO.Windows.MACUI;
using Point = System.Drawing.Point;
using Rectangle = System.Drawing.Rectangle;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        /// <summary>
        /// Prints or exports one map per assessment area picked in PrintAndExportDialog. The areas
        /// selected on the map before the dialog opened are remembered, both as a list and as a
        /// joined name. Those remembered values decide whether each area needs a rebuild, and they
        /// let the original selection be restored at the end.
        /// </summary>
        private void pmmAssessmentAreaMap_PrintDialogClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // This flag stays true for the whole handler and is cleared again at the end, even
            // when the dialog is cancelled.
            IsAssessmentAreaMap = true;
            String AssessmentFileName = null;
            PrintAndExportDialog Dialog = new PrintAndExportDialog();
            // The dialog's tree is filled from the configuration manager and its check state is
            // set before ShowDialog, so the user starts from this state.
            mapConfigSettingForm1.ConfigurationManager.SelectAssessmentAreas(Dialog.Tree);
            
            Dialog.SelectAllCheckedItems(false);
            // The tract check box state is captured here, before any area is rebuilt for printing.
            lastStateOfCheckBoxTract = pmmAssessmentAreaMap.CheckBoxTract.Checked;
            int saveLayerIndex = 0;
            if (Dialog.ShowDialog() == DialogResult.OK)
            {
                // This flag has been used while formatting the PMM assessment area title
                printExportFromPMMAssessment = true;  
                EnableDisableControls(false);

                // isOutlineLayerCleared records whether the map has a layer named "Outline" at the
                // moment the batch starts: true when no such layer exists.
                if (this.Map.Map.Layers["Outline"] == null)
                    this.isOutlineLayerCleared = true;
                else
                    this.isOutlineLayerCleared = false;

                // userSettings keeps its own copy of the original selection.
                // LastSelectedAssessmentArea is cleared and refilled for each area during the
                // batch, so this copy is what the finally blocks use to rebuild the starting view.
                List<UserDefinedSettings> userSettings = new List<UserDefinedSettings>();
                WaitForResponse();

                // The names are concatenated in selection order, and C# treats the initial null as
                // empty. For example, areas "North" and "South" give AssessmentFileName
                // "NorthSouth", and a single area "North" gives "North". With nothing selected it
                // stays null.
                Array.ForEach(mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.OfType<UserDefinedSettings>().ToArray(), node => {
                    userSettings.Add(node);

                    AssessmentFileName += node.Name;
                });

                // Print is handled here; any other dialog type falls through to the export branch
                // below.
                if (Dialog.DialogType == PrintExportType.Print)
                {
                    // isFirstPrint separates the first area, which shows the interactive layout,
                    // from the later areas, which reuse the saved layout without a dialog.
                    bool isFirstPrint = false;
                    ThemeManager.Instance.SendToBackCTL.Clear();

                    try
                    {
                        // isMultiplePrint is true only when two or more areas are selected. A
                        // count of 0 or 1 sets it back to false.
                        ThemeManager.Instance.isMultiplePrint = true;
                        if (Dialog.SelectedAssessmentAreaForPrint.Count <= 1)
                        {
                            ThemeManager.Instance.isMultiplePrint = false;
                        }
                        foreach (UserDefinedSettings node in Dialog.SelectedAssessmentAreaForPrint)
                        {
                            // The legend pie image is cleared before each area so the next layout
                            // does not pick up the previous area's image.
                            ThemeManager.Instance.LANVARIOLegendPieThemeImage = null;
                            WaitForResponse();
                            CurrentAssessmentFileName = node.Name;
                            // AssessmentFileName joins the names of every area selected before the
                            // dialog opened. With one prior area it equals that area's name, so
                            // the map is rebuilt only when the node differs from what is already
                            // on screen. If no area was selected before, AssessmentFileName is
                            // null and never matches, so the map is rebuilt for each area.
                            if (!String.Equals(AssessmentFileName, CurrentAssessmentFileName))
                            {
                                // The rebuild order is: clear the outline, reset the tab, replace
                                // the selection with just this node, set the view, then Apply.
                                // After it, the map shows only the current area.
                                ClearOutline();
                                mapConfigSettingForm1.SetSelectedTab(false);
                                mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Clear();
                                mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Add(node);
                                mapConfigSettingForm1.SetMapView(false);
                                mapConfigSettingForm1.Apply();
                                WaitForResponse();
                            }

                            MapPrintLayout mapPrintLayout = null;

                            // Only the first area goes through the interactive layout form. Each
                            // later area takes the else branch.
                            if (!isFirstPrint)
                                try
                                {
                                    mapPrintLayout = new MapPrintLayout(true, CurrentAssessmentFileName, true, null);

                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.MapControl = this;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Maximized;
                                    mapPrintLayout.CurrentAssessmentFileName = CurrentAssessmentFileName;
                                    // Cancelling the first layout stops the whole batch. The break
                                    // is inside try, so the finally block below still runs and
                                    // closes and disposes the form.
                                    if (mapPrintLayout.ShowDialog() != DialogResult.OK)
                                    {
                                        mapPrintLayout.Close();
                                        break; 
                                    }  

                                    WaitForResponse();
                                    // The arranged page is saved under "MyLayout". The returned
                                    // index is what the later pages restore and what the outer
                                    // finally deletes.
                                    saveLayerIndex = mapPrintLayout.SaveMapOrPrintLayout("MyLayout");
                                    isFirstPrint = true;
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose();
                                    }
                                }
                            else
                                try
                                {
                                    // This branch handles every area after the first. It builds a
                                    // fresh layout form, loads the saved arrangement into it and
                                    // prints without asking the user.
                                    mapPrintLayout = new MapPrintLayout(true, CurrentAssessmentFileName, true, null);

                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Normal;
                                    mapPrintLayout.CurrentAssessmentFileName = CurrentAssessmentFileName;

                                    WaitForResponse();

                                    // The layout saved from the first area is applied to this
                                    // form, so every page shares the first page's arrangement.
                                    RestoreMapLayout(saveLayerIndex, mapPrintLayout, true);

                                    // The form is set to 1×1 pixels and is never shown with
                                    // ShowDialog before printing.
                                    mapPrintLayout.Width = 1;
                                    mapPrintLayout.Height = 1;
                                    isFirstPrint = true;
                                    // PrintDocuments is called with false for each repeated page
                                    // of the batch.
                                    mapPrintLayout.PrintDocuments(false);
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose(); 
                                    }
                                } 

                        }
                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        WaitForResponse();
                        // The last printed area is compared with the original joined name.
                        // Example: the map showed "North" and the user printed North then South.
                        // CurrentAssessmentFileName ends as "South", which differs from "North",
                        // so the original selection is rebuilt. Printing South then North leaves
                        // "North", which matches, so the map is left as it is and only the
                        // controls are re-enabled.
                        if (!String.Equals(AssessmentFileName, CurrentAssessmentFileName))
                        {
                            WaitForResponse();
                            ClearOutline();
                            mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Clear();

                            Array.ForEach(
                                          userSettings.OfType<UserDefinedSettings>().ToArray(),
                                           node => {
                                               mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Add(node);
                                           });

                            mapConfigSettingForm1.SetMapView(false);
                            mapConfigSettingForm1.Apply();
                        }
                        else
                        {
                            EnableDisableControls(true);
                        }
                        // The saved "MyLayout" entry is deleted after the batch. saveLayerIndex is
                        // still 0 if the first layout was cancelled or failed before it was saved.
                        this._workspaceManager.DeleteSavedMap(saveLayerIndex);
                    }
                }

                //EXPORT************************************************************
                else
                {
                    // isFirstSave is reset before each export batch starts.
                    isFirstSave = false;
                    EnableDisableControls(false);
                    try
                    {
                        foreach (UserDefinedSettings node in Dialog.SelectedAssessmentAreaForPrint)
                        {
                            WaitForResponse();
                            CurrentAssessmentFileName = node.Name;
                            if (!String.Equals(AssessmentFileName, CurrentAssessmentFileName))
                            {
                                ClearOutline();
                                mapConfigSettingForm1.SetSelectedTab(false);
                                mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Clear();
                                mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Add(node);
                                mapConfigSettingForm1.SetMapView(false);
                                mapConfigSettingForm1.Apply();
                                // Only the export path zooms to the rebuilt area here. The print
                                // path leaves zooming to the layout form.
                                SetAssessmentZoom();
                            }

                            // Export's second argument is true only when more than one area is
                            // selected. A false return from Export ends the loop at once, and the
                            // remaining areas are skipped.
                            if (Dialog.SelectedAssessmentAreaForPrint.Count > 1)
                            {
                                if (!Export(true, true))
                                {
                                    //0007514 Infinite loop in exporting 
                                    break;
                                }
                                    
                            }
                            else
                                if (!Export(true, false))
                                    break;
                        }
                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        // The same restore rule as the print path applies: the original selection
                        // is rebuilt only when the last exported area differs from the joined
                        // original name.
                        if (!String.Equals(AssessmentFileName, CurrentAssessmentFileName))
                        {
                            WaitForResponse();
                            ClearOutline();
                            mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Clear();

                            Array.ForEach(
                                          userSettings.OfType<UserDefinedSettings>().ToArray(),
                                           node => {
                                               mapConfigSettingForm1.ConfigurationManager.LastSelectedAssessmentArea.Add(node);
                                           });
                            mapConfigSettingForm1.SetMapView(false);
                            mapConfigSettingForm1.Apply();
                        }
                        else
                        {
                            EnableDisableControls(true);
                        }
                    }
                }
            }
            // These resets run whether the dialog was accepted or cancelled. They clear the title
            // flag and the assessment mode and reload the legend.
            printExportFromPMMAssessment = false;
            RefreshLoadLegend();
            IsAssessmentAreaMap = false;
        }



        /// <summary>
        /// Prints or exports one map per grid panel chosen in PrintAndExportGridAtlasMapDialog. The
        /// grid list selection drives which panel the map draws. "Base Map" is treated as the whole
        /// grid, shown as "All" in the list. At the end the list is put back to "All".
        /// </summary>
        private void pmmGridAtlasMap_PrintDialogClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The grid print title flag is reset before each run of this command.
            ThemeManager.Instance.isGridPrintTitleRemoved = false;
            //0007652 Print / Export Air Monitoring Network 
            //0007284 In Grid Atlas beta 18, the map image disappear when we do Print/Export
            int saveLayerIndex = 0;
            PrintAndExportGridAtlasMapDialog Dialog = new PrintAndExportGridAtlasMapDialog();


            if (Dialog.ShowDialog() == DialogResult.OK)
            {
                // Map controls are disabled for the whole batch and re-enabled once both branches
                // finish.
                EnableDisableControls(false);
                if (Dialog.DialogType == PrintExportGridAtlasType.Print)
                {
                    bool isFirstPrint = false;

                    try
                    {
                        // Grid atlas controls are switched on before the loop so ReDrawGrid can
                        // draw each panel.
                        EnableControlsForGridAtlasMap(true);

                        ThemeManager.Instance.isMultiplePrint = true;
                        // As in the assessment handler, isMultiplePrint is true only when two or
                        // more grids are selected.
                        if (Dialog.SelectedGridsForPrint.Count <= 1)
                        {
                            ThemeManager.Instance.isMultiplePrint = false;
                        }
                        ThemeManager.Instance.SendToBackCTL.Clear();
                        ThemeManager.Instance.LANVARIOLegendPieThemeImage = null;

                        foreach (GridAtlasSelectedMaps node in Dialog.SelectedGridsForPrint)
                        {
                            // "Base Map" has no entry of its own in the grid list, so it selects
                            // "All". Any other name selects that panel.
                            pmmGridAtlasMaps.GridList.SelectedItem = node.GridName.Equals("Base Map") ? "All" : node.GridName;

                            // ReDrawGrid runs before the layout is built so the map already shows
                            // this panel when the page is captured.
                            ReDrawGrid();

                            WaitForResponse();
                            
                            //0007652 Print / Export Air Monitoring Network 
                            //0007284 In Grid Atlas beta 18, the map image disappear when we do Print/Export
                            MapPrintLayout mapPrintLayout = null;
                            if (!isFirstPrint)
                                try
                                {
                                    // Page titles read "Base Map" for the base map and "Panel X"
                                    // for a panel named X.
                                    string title = node.GridName.Equals("Base Map") ? node.GridName : "Panel " + node.GridName;
                                    if (!node.GridName.Equals("Base Map"))
                                    {
                                        // For a panel, only the first-print branch calls
                                        // DisplayGridAtlas(false) before the layout form is built.
                                        // IsPremiumGridAtlasBaseMap records which kind of page is
                                        // being laid out.
                                        DisplayGridAtlas(false);
                                        IsPremiumGridAtlasBaseMap = false;
                                    }
                                    else
                                    {
                                        IsPremiumGridAtlasBaseMap = true;
                                    }
                                    mapPrintLayout = new MapPrintLayout(true, title, true, null);
                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.MapControl = this;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Maximized;
                                    mapPrintLayout.CurrentAssessmentFileName = title;

                                    // Cancelling the first layout ends the batch. The finally
                                    // block still closes and disposes the form.
                                    if (mapPrintLayout.ShowDialog() != DialogResult.OK)
                                    {
                                        mapPrintLayout.Close();
                                        break;
                                    }

                                    // The saved index is reused by RestoreMapLayout for every
                                    // later panel and deleted in the outer finally.
                                    saveLayerIndex = mapPrintLayout.SaveMapOrPrintLayout("MyLayout");
                                    isFirstPrint = true;
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose();
                                    }
                                }
                            else
                                try
                                {
                                    string title = node.GridName.Equals("Base Map") ? node.GridName : "Panel " + node.GridName;
                                    // The base-map flag is set again for each later panel so the
                                    // restored layout matches that panel's type.
                                    if (!node.GridName.Equals("Base Map")) IsPremiumGridAtlasBaseMap = false;
                                    else IsPremiumGridAtlasBaseMap = true;
                                    mapPrintLayout = new MapPrintLayout(true, title, true, null);

                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Normal;
                                    mapPrintLayout.CurrentAssessmentFileName = title;
                                    
                                    // The arrangement saved from the first panel is loaded into
                                    // this hidden 1×1 form before printing.
                                    RestoreMapLayout(saveLayerIndex, mapPrintLayout, true);

                                    mapPrintLayout.Width = 1;
                                    mapPrintLayout.Height = 1;
                                    // Pending window messages are processed before printing, after
                                    // the form has been resized.
                                    System.Windows.Forms.Application.DoEvents();
                                    isFirstPrint = true;
                                    mapPrintLayout.PrintDocuments(false);
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose();
                                    }
                                }
                        }
                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }

                    finally
                    {
                        // Whatever happened in the loop, the grid list returns to "All" and the
                        // grid is redrawn. Then the saved layout entry is removed.
                        pmmGridAtlasMaps.GridList.SelectedItem = "All";

                        ReDrawGrid();
                        this._workspaceManager.DeleteSavedMap(saveLayerIndex);
                    }
                }

                //GRID EXPORT
                //This part of the code is for Export functionality.
                else
                {
                    // isFirstSave is reset before each export batch starts.
                    isFirstSave = false;

                    try
                    {
                        EnableControlsForGridAtlasMap(true);
                        foreach (GridAtlasSelectedMaps node in Dialog.SelectedGridsForPrint)
                        {
                            pmmGridAtlasMaps.GridList.SelectedItem = node.GridName.Equals("Base Map") ? "All" : node.GridName;

                            ReDrawGrid();

                            WaitForResponse();
                            // For export, the plain grid name is stored, not the "Panel X" title
                            // the print path uses.
                            CurrentAssessmentFileName = node.GridName;
                            
                            // Export gets true as its second argument only for a multi-grid batch.
                            // A false return stops the loop.
                            if (Dialog.SelectedGridsForPrint.Count > 1)
                            {
                                if (!Export(true, true))
                                    break;
                            }
                            else
                                if (!Export(true, false))
                                    break;
                        }
                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        // After export the grid list is put back to "All" and redrawn, the same as
                        // after printing.
                        pmmGridAtlasMaps.GridList.SelectedItem = "All";

                        ReDrawGrid();
                    }
                }

                // Controls are re-enabled here for both print and export, since neither branch
                // does it itself.
                EnableDisableControls(true);
            }
        }

        /// <summary>
        /// Paints the grid rulers into the top and left edges of mapImage at 300 DPI and returns
        /// the same bitmap, changed in place. Each control is resized before it is drawn, and the
        /// rectangle's origin places it. Example for a 1000×800 image: a 35×35 spacer at (0,0), a
        /// 965×35 top ruler at (35,0) and a 35×765 left ruler at (0,35).
        /// </summary>
        public Bitmap GetGridImage(Bitmap mapImage)
        {
            gridSpacer.Size = new Size(35, 35);
            // The spacer fills the 35×35 corner where the two rulers meet, so they do not overlap
            // there.
            gridSpacer.DrawToBitmap(mapImage, new Rectangle(new Point(0, 0), mapImage.Size));
            gridAltasControl1.GridLineDPI = 300;
            gridAltasControl1.Width = mapImage.Width - 35;
            gridAltasControl1.Height = 35;
            // The top ruler starts at x = 35, just right of the corner spacer.
            gridAltasControl1.DrawToBitmap(mapImage, new Rectangle(new Point(35, 0), mapImage.Size));
            gridAltasControl2.GridLineDPI = 300;
            gridAltasControl2.Height = mapImage.Height - 35;
            gridAltasControl2.Width = 35;
            // The left ruler starts at y = 35, just below the corner spacer.
            gridAltasControl2.DrawToBitmap(mapImage, new Rectangle(new Point(0, 35), mapImage.Size));
            return mapImage;
        }

        /// <summary>
        /// Print version of GetGridImage. The ruler thickness scales with printer resolution: each
        /// strip is factor × GRID_RULER_WIDTH pixels, and the controls draw their grid lines at
        /// printerResolution.
        /// </summary>
        public Bitmap GetGridImageForPrint(Bitmap mapImage, int printerResolution)
        {
            // Integer division: 600 DPI gives factor 6 and 150 DPI gives factor 1. Any resolution
            // below 100 gives 0, which makes the spacer and ruler strips zero in thickness.
            int factor = printerResolution / 100;

            gridSpacer.Size = new Size(factor * ConstantHelper.GRID_RULER_WIDTH, factor * ConstantHelper.GRID_RULER_WIDTH);
            gridSpacer.DrawToBitmap(mapImage, new Rectangle(new Point(0, 0), mapImage.Size));
            gridAltasControl1.GridLineDPI = printerResolution;
            // The top ruler spans the image width minus the corner strip, the same layout as
            // GetGridImage but with the scaled thickness.
            gridAltasControl1.Width = mapImage.Width - (factor * ConstantHelper.GRID_RULER_WIDTH);
            gridAltasControl1.Height = (factor * ConstantHelper.GRID_RULER_WIDTH);
            gridAltasControl1.DrawToBitmap(mapImage, new Rectangle(new Point((factor * ConstantHelper.GRID_RULER_WIDTH), 0), mapImage.Size));
            gridAltasControl2.GridLineDPI = printerResolution;
            // The left ruler spans the image height minus the corner strip and starts just below
            // it.
            gridAltasControl2.Height = mapImage.Height - (factor * ConstantHelper.GRID_RULER_WIDTH);
            gridAltasControl2.Width = (factor * ConstantHelper.GRID_RULER_WIDTH);
            gridAltasControl2.DrawToBitmap(mapImage, new Rectangle(new Point(0, (factor * ConstantHelper.GRID_RULER_WIDTH)), mapImage.Size));
            return mapImage;
        }


        /// <summary>
        /// Prints or exports one map per time-scale period chosen in PrintAndExportTimeScale. The
        /// list is sorted into time order first. Each period's data is loaded and the map refreshed
        /// before its page. Afterwards the period that was on the map before the dialog is
        /// reloaded.
        /// </summary>
        public void pmmTimeScaleMaps_PrintExportDialogClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            PrintAndExportTimeScale Dialog = new PrintAndExportTimeScale();
            int saveLayerIndex = 0;
            if (Dialog.ShowDialog() == DialogResult.OK)
            {
                EnableDisableControls(false);
                // Sorting happens only when the dialog returns a list. A failure while sorting is
                // handled by the exception policy, and the print or export still runs.
                if (Dialog.SelectedTimeScaleForPrintOrExport != null)
                {
                    try
                    {
                        ThemeManager.Instance.isMultiplePrint = true;
                        // isMultiplePrint is true only when two or more periods are selected.
                        if (Dialog.SelectedTimeScaleForPrintOrExport.Count <= 1)
                        {
                            ThemeManager.Instance.isMultiplePrint = false;
                        }

                        if (ThemeManager.Instance.MapControl.SlidebarStyle == SlidebarStyle.SingleYear)
                        {
                            // In single-year mode periods are ordered by Month only.
                            Dialog.SelectedTimeScaleForPrintOrExport.Sort(new Comparison<TimeScaleSelectedMaps>((t1, t2) =>
                            {
                                return t1.Month.CompareTo(t2.Month);
                            }));
                        }
                        else
                        {
                            // Otherwise periods are ordered by year, then quarter. Example: (2020,
                            // Q3), (2019, Q4), (2020, Q1) sorts to 2019 Q4, 2020 Q1, 2020 Q3.
                            Dialog.SelectedTimeScaleForPrintOrExport.Sort(new Comparison<TimeScaleSelectedMaps>((t1, t2) =>
                            {
                                int res = t1.Year - t2.Year;
                                if (res != 0)
                                    return res;

                                return t1.Quarter.CompareTo(t2.Quarter);
                            }));
                        }

                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }
                }

                if (Dialog.DialogType == PrintExportTimeScaleType.Print)
                {
                    bool isFirstPrint = false;
                    // The time-scale controls stay disabled until the finally block below.
                    pmmTimeScaleMaps.DisableEnableControls(false);
                    WaitForResponse();
                    ThemeManager.Instance.SendToBackCTL.Clear();
                    try
                    {
                        foreach (TimeScaleSelectedMaps node in Dialog.SelectedTimeScaleForPrintOrExport)
                        {
                            WaitForResponse();
                            ThemeManager.Instance.LANVARIOLegendPieThemeImage = null;

                            if (ThemeManager.Instance.MapControl.SlidebarStyle == SlidebarStyle.SingleYear)
                            {
                                // Single-year mode loads one month's data. The page name is the
                                // month name.
                                pmmTimeScaleMaps.TimeScaleLARDataByMonth(node.Month, true);
                                CurrentAssessmentFileName = node.MonthName;
                            }
                            else
                            {
                                pmmTimeScaleMaps.TimeScaleLARDataByQuater(node.Quarter, node.Year, true);
                                // In other modes the page name is the quarter name followed
                                // directly by the year, with no separator.
                                CurrentAssessmentFileName = node.QuarterName + node.Year;
                            }

                            // The map is refreshed after the data change so the layout captures
                            // the new period.
                            MapRefresh();

                            MapPrintLayout mapPrintLayout = null;
                            if (!isFirstPrint)
                                try
                                {
                                    mapPrintLayout = new MapPrintLayout(true, CurrentAssessmentFileName, true, null);

                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.MapControl = this;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Maximized;
                                    mapPrintLayout.CurrentAssessmentFileName = CurrentAssessmentFileName;

                                    // Cancelling the first layout ends the batch. The finally
                                    // block still closes and disposes the form.
                                    if (mapPrintLayout.ShowDialog() != DialogResult.OK)
                                    {
                                        mapPrintLayout.Close();
                                        break;
                                    }

                                    // The saved layout index is reused for every later period.
                                    saveLayerIndex = mapPrintLayout.SaveMapOrPrintLayout("MyLayout");
                                    isFirstPrint = true;
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose();
                                    }
                                }
                            else
                                try
                                {
                                    mapPrintLayout = new MapPrintLayout(true, CurrentAssessmentFileName, false, null);

                                    mapPrintLayout.IsBatchPrint = true;
                                    mapPrintLayout.ShowInTaskbar = false;
                                    mapPrintLayout.WindowState = FormWindowState.Normal;
                                    mapPrintLayout.CurrentAssessmentFileName = CurrentAssessmentFileName;

                                    // The first period's saved arrangement is loaded into this 1×1
                                    // form, which is printed without being shown.
                                    RestoreMapLayout(saveLayerIndex, mapPrintLayout, true);
                                    mapPrintLayout.Width = 1;
                                    mapPrintLayout.Height =1;
                                    WaitForResponse();
                                    isFirstPrint = true;

                                    // When ThemeManager's remove-legend flag is set, RemovePanel
                                    // is called before printing so that page is printed after it.
                                    if(ThemeManager.Instance._IsRemoveLegend)
                                        mapPrintLayout.RemovePanel();
                                    mapPrintLayout.PrintDocuments(false);
                                }
                                catch (Exception Ex)
                                {
                                    ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                                }

                                finally
                                {
                                    if (mapPrintLayout != null)
                                    {
                                        mapPrintLayout.Close();
                                        mapPrintLayout.Dispose();
                                    }
                                }
                        }
                    }
                    catch (Exception)
                    {

                    }
                    finally
                    {
                        // The time-scale controls are re-enabled, and the period remembered by the
                        // dialog is reloaded in the current slidebar mode. If
                        // LastSelectedTimeScaleOnMap is null, the map keeps the last printed
                        // period.
                        pmmTimeScaleMaps.DisableEnableControls(true);
                        if (Dialog.LastSelectedTimeScaleOnMap != null)
                        {
                            if (ThemeManager.Instance.MapControl.SlidebarStyle == SlidebarStyle.SingleYear)
                                pmmTimeScaleMaps.TimeScaleLARDataByMonth(Dialog.LastSelectedTimeScaleOnMap.Month, true);
                            else
                                pmmTimeScaleMaps.TimeScaleLARDataByQuater(Dialog.LastSelectedTimeScaleOnMap.Quarter, Dialog.LastSelectedTimeScaleOnMap.Year, true);
                        }
                    }
                }

                //This part of the code is for Export functionality.
                else
                {
                    // isFirstSave is reset before each export batch starts.
                    isFirstSave = false;
                    try
                    {
                        pmmTimeScaleMaps.DisableEnableControls(false);
                        foreach (TimeScaleSelectedMaps node in Dialog.SelectedTimeScaleForPrintOrExport)
                        {
                            WaitForResponse();
                            if (ThemeManager.Instance.MapControl.SlidebarStyle == SlidebarStyle.SingleYear)
                            {
                                pmmTimeScaleMaps.TimeScaleLARDataByMonth(node.Month, true);
                                CurrentAssessmentFileName = node.MonthName;
                            }
                            else
                            {
                                pmmTimeScaleMaps.TimeScaleLARDataByQuater(node.Quarter, node.Year, true);
                                CurrentAssessmentFileName = node.QuarterName + node.Year;
                            }
                            // The map is refreshed before Export so the exported image shows this
                            // period.
                            MapRefresh();

                            // Export gets true as its second argument only when more than one
                            // period is selected. A false return stops the loop.
                            if (Dialog.SelectedTimeScaleForPrintOrExport.Count > 1)
                            {
                                if (!Export(true, true))
                                    break;
                            }
                            else
                                if (!Export(true, false))
                                    break;
                        }
                    }
                    catch (Exception Ex)
                    {
                        ExceptionPolicy.HandleException(Ex, "ExceptionPolicy");
                    }
                    finally
                    {
                        // As after printing, the controls come back and the dialog's remembered
                        // period is reloaded onto the map.
                        pmmTimeScaleMaps.DisableEnableControls(true);
                        if (Dialog.LastSelectedTimeScaleOnMap != null)
                        {
                            if (ThemeManager.Instance.MapControl.SlidebarStyle == SlidebarStyle.SingleYear)
                                pmmTimeScaleMaps.TimeScaleLARDataByMonth(Dialog.LastSelectedTimeScaleOnMap.Month, true);
                            else
                                pmmTimeScaleMaps.TimeScaleLARDataByQuater(Dialog.LastSelectedTimeScaleOnMap.Quarter, Dialog.LastSelectedTimeScaleOnMap.Year, true);
                        }
                    }
                }
                // Main controls are re-enabled and the legend reloaded only when the dialog was
                // accepted.
                EnableDisableControls(true);
                RefreshLoadLegend();
            }
        }
    }
}
