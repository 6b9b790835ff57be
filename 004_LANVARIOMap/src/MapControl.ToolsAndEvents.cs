/*
 * Extends the WinForms map control with map-tool switching, conversion of a map selection into
 * census tracts, the filter label and its tooltip, the scale bar, and the docking of premium
 * mapping module panels, plus the events a host form subscribes to. AddSelectionToAssessmentArea
 * reads the MapInfo session's default selection, searches the tract layer and hands the resulting
 * Geography list to subscribers through OnAddToAssesmentArea. The address link works the other
 * way: it raises PlotAnAddress and then reads the location that handlers wrote back into the event
 * arguments. ShowSplitContainerPMM checks the license and the map state, clears any docked module
 * and then calls AddPremiumMappinModule, which places the chosen module control into
 * tableLayoutPanel2 and expands splitContainerPMM's second panel. Most public methods log their
 * own name through Logger and pass exceptions to the "ExceptionPolicy" policy, and many also show
 * the message in a message box.
 */
using System;
using System.Reflection;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Geometry;
using MapInfo.Windows.Controls;
using MapInfo.Windows.Dialogs;
using MapInfo.Mapping;
using MapInfo.Styles;
using MapInfo.Tools;
using LANVARIO.Map.Entities;
using LANVARIO.Map.Events;
using LANVARIO.Map.Manager;
using WKFS.Wiz.Context;
using LANVARIO.Map.Controls;
using Microsoft.Practices.EnterpriseLibrary.Logging; 
using Microsoft.Practices.EnterpriseLibrary.Data; 
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling; 
using Font = System.Drawing.Font;
namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        /// <summary>
        /// Turns the current map selection into a list of census tracts and raises the
        /// add-to-assessment-area event with it. It takes the first qualifying polygon collection
        /// from the default selection and merges it into one feature when it holds several
        /// polygons. It then searches the tract layer for tracts whose centroid falls inside that
        /// feature and wraps each hit in a Geography. It returns early with a message when nothing
        /// usable is selected or no tract is found, and it returns silently when the tract table is
        /// not in the catalog.
        /// </summary>
        public void AddSelectionToAssessmentArea()
        {
            // Both collections are declared outside the try block so the finally block can clear
            // and close them on every exit path, including the early returns and exceptions.
            IResultSetFeatureCollection theUseAssesmentAreaFeatures = null;
            IResultSetFeatureCollection tracts = null;
            try
            {

                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                GeometryColumn col = null;
                Feature af = null;
                // Accumulates one Geography per tract found. It is handed to subscribers only when
                // at least one tract was found.
                Collection<Geography> _tracts = new Collection<Geography>(); 

                // True means the collection being examined is not one of the excluded helper
                // layers, so it may supply the assessment area.
                bool isLANVARIO_Temp_Layer = true; 

                // Check to see if there is a Selected Feature
                if (MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count == 0)
                {
                    MessageBox.Show("Warning: You must select an area on the map using the Selection Tools before continuing.", "Warning");
                    return;
                }
                else
                {
                    // Need to Find the selected Area with a geometry type of polygon
                    for (int i = 0; i < MapInfo.Engine.Session.Current.Selections.DefaultSelection.Count; i++)
                    {
                        string SelectionLayerName = (MapInfo.Engine.Session.Current.Selections.DefaultSelection[i]).Alias ;

                        // The comparison is case-insensitive because both sides are upper-cased.
                        // Any collection whose alias contains DataLabelInfoTips,
                        // BranchLocationMapRadius or Selected_Area is passed over, so labels,
                        // branch radius circles and a previously drawn selected area never count
                        // as the user's area.
                        if (SelectionLayerName.ToUpper().Contains("DataLabelInfoTips".ToUpper()) == true || SelectionLayerName.ToUpper().Contains("BranchLocationMapRadius".ToUpper()) == true || (SelectionLayerName.ToUpper().Contains("Selected_Area".ToUpper()) == true)) 
                        { 
                            isLANVARIO_Temp_Layer = false;
                        }
                        else
                        {
                            isLANVARIO_Temp_Layer = true;
                        }

                        if (isLANVARIO_Temp_Layer)
                        {
                            // Reads the table's "obj" geometry column. A table without such a
                            // column gives null and is skipped.
                            col = MapInfo.Engine.Session.Current.Selections.DefaultSelection[i].Table.TableInfo.Columns["obj"] as GeometryColumn;
                            if (col != null)
                            {
                                // Only tables whose predominant geometry is Polygon or
                                // MultiPolygon qualify, so a selection of points or lines alone
                                // ends in the warning below.
                                if ((col.PredominantGeometryType.ToString() == "Polygon") || (col.PredominantGeometryType.ToString() == "MultiPolygon")) {
                                    if ((MapInfo.Engine.Session.Current.Selections.DefaultSelection[i]).Alias.Contains("DataLabelInfoTips") == false)
                                    {
                                        // The first qualifying collection wins and the loop stops.
                                        // Polygons selected in a second qualifying table at the
                                        // same time are ignored.
                                        theUseAssesmentAreaFeatures = (MapInfo.Engine.Session.Current.Selections.DefaultSelection[i]);
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }

                // Selected area is highlight by which layer and have a polygon geometry type and more than one
                if (theUseAssesmentAreaFeatures == null || theUseAssesmentAreaFeatures.Count == 0)
                {
                    // Reached when the selection was not empty but none of its collections
                    // qualified. For example, only DataLabelInfoTips features were selected, or
                    // only point features.
                    MessageBox.Show("Warning: You must select an area on the map using the Selection Tools before continuing.", "Warning");
                    return;
                }

                // Show the progress bar
                ShowProgressBar();

                // Get Tract layer Features    
                string tractLayerAlias = LANVARIO.Map.Manager.ThemeManager.Instance.GetLayerAlias(AreaType.Tract, DefaultCensusYear, DefaultActivityYear);
                // The tract layer alias depends on DefaultCensusYear and DefaultActivityYear. If
                // no table with that alias is open, the method returns here without a message.
                Table tractTable = MapInfo.Engine.Session.Current.Catalog.GetTable(tractLayerAlias);
                if (tractTable == null)
                {
                    return;
                }

                SetProgressBarValue(5);

                // Check to see if the Selected area has more than one feature/polygon avalable.
                if (theUseAssesmentAreaFeatures.Count > 1)
                {
                    // Several selected polygons are merged into a single feature, so one centroid
                    // search covers all of them. For example, three selected counties become one
                    // combined area.
                    af = new MapInfo.FeatureProcessing.FeatureProcessor().Combine(theUseAssesmentAreaFeatures);
                    SetProgressBarValue(75);
                }
                else
                {
                    // With exactly one feature the loop runs once and simply picks it up. The
                    // count was already checked to be non-zero above.
                    foreach (Feature feature in theUseAssesmentAreaFeatures)
                    {
                        af = feature;
                    }
                }

                string tempState = null;
                string tempCounty = null;
                string tempTract = null;

                SearchInfo searchInfoTracts = null;

                // Centroid containment means a tract is included only when its centroid lies
                // inside the area. A tract that is partly covered but has its centroid outside is
                // left out.
                searchInfoTracts = SearchInfoFactory.SearchWithinFeature(af, ContainsType.Centroid);
                // The column list fixes the order read below: index 0 is the geometry, 1 is
                // fips_55, 2 is STATE, 3 is COUNTY and 4 is TRACT.
                searchInfoTracts.QueryDefinition.SetColumns("MI_Geometry,fips_55,STATE,COUNTY,TRACT");
                tracts = MapInfo.Engine.Session.Current.Catalog.Search(tractTable.Alias, searchInfoTracts);

                // Check to see if there are any tracts returned.
                if (tracts.Count > 0)
                {
                    foreach (Feature f in tracts)
                    {
                        f[f.Columns[1].ToString()].ToString();
                        // STATE, COUNTY and TRACT are read by position as columns 2 to 4 and
                        // converted to strings.
                        tempState = f[f.Columns[2].ToString()].ToString();
                        tempCounty = f[f.Columns[3].ToString()].ToString();
                        tempTract = f[f.Columns[4].ToString()].ToString();

                        // Each entry is stamped with the same census and activity years that chose
                        // the tract layer, so the years always match the layer that was searched.
                        _tracts.Add(new Geography { ActivityYear = DefaultActivityYear, CensusYear = DefaultCensusYear,
                            State = tempState ,County = tempCounty, CensusTract = tempTract});
                    }

                     // Set the progress bar and update the map table.
                    SetProgressBarValue(95);

                }
                else
                {
                    // An empty search ends the method before any event is raised.
                    MessageBox.Show("No Census Tracts were found in the selected area! ");
                    return;
                }
                 
                // Display the Add to Assess Area dialog.
                AddToAssesmentAreaEventArgs e = new AddToAssesmentAreaEventArgs();
                // Subscribers receive the collected tracts through the event arguments.
                e.CensusTracts = _tracts;

                // Hide the Progress Bar
                HideProgressBar();

                // The progress bar is hidden just before this call, so it is already gone while
                // subscribers handle the tract list.
                OnAddToAssesmentArea(e);
                return;
                
            }
            catch (Exception exp)
            {
                // The exception goes to the logging policy first and is then shown to the user.
                // The finally block still runs afterwards.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
                MessageBox.Show("Add Selection To Assessment Area Exception: " + exp.Message);
            }
            finally
            {
                // Calls Clear and Close on the collection taken from the default selection and on
                // the search result, whichever were assigned before the exit.
                if (theUseAssesmentAreaFeatures != null)
                {
                    theUseAssesmentAreaFeatures.Clear();
                    theUseAssesmentAreaFeatures.Close();
                }

                if (tracts != null)
                {
                    tracts.Clear();
                    tracts.Close();
                }

            }

        }
 
        /// <summary>
        /// Set the current custom view
        /// </summary>
        /// <param name="message"></param>
        public void SetCustomView(string message)
        {
            try
            {

                // Sets the zoom/custom-view label text and can be called from any thread.
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // InvokeRequired required compares the thread ID of the
                // calling thread to the thread ID of the creating thread.
                // If these threads are different, it returns true.
                if (this.lblZoomValue.InvokeRequired)
                {
                    SetTextCallback d = new SetTextCallback(SetCustomView);
                    this.Invoke(d, new object[] { message });

                }
                else
                {
                    // This branch only runs on the thread that created the label.
                    this.lblZoomValue.Text = message;
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
                MessageBox.Show("Custom View Exception: " + exp.Message);
            }

        }
        /// <summary>
        /// Displays the specified style in the selected picker (insert or style picker)
        /// </summary>
        /// <param name="styleToolName"></param>
        /// <param name="insertToolName"></param>
        public void DisplayStylePicker(string styleToolName, string insertToolName)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                // Opening the picker is left entirely to the shape manager; this method only adds
                // logging and the error message.
                _shapeManager.DisplayStylePicker(styleToolName, insertToolName);
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
                MessageBox.Show("Style Picker Exception: " + exp.Message);
            }

        }

        /// <summary>
        /// Method that sets the current map tool.  If another
        /// map tool is already selected it is reset.  This method is
        /// invoked by the popup toolbar event in the map control.
        /// </summary>
        public void SetMapTool(string mapToolName)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

                // With no map, the call does nothing at all, not even setting the tool.
                if (map != null)
                {
                    // Leaving the AddText tool sends an Escape keystroke first, so any text entry
                    // still in progress is cancelled before the tool changes.
                    if (map.Tools.LeftButtonTool == "AddText")
                    {
                        SendKeys.SendWait("{ESC}");

                    } else if (map.Tools.LeftButtonTool == "Ruler")
                    {
                        // this is a workaround for the observed behavior of MapInfo 12.5 that continues to show the time, distance 
                        // and bearing fields after using the Ruler tool.
                        SendKeys.SendWait("{ESC}");
                        // Leaving the Ruler tool also unhooks the ruler's mouse-move handler and
                        // turns the custom view back on, undoing what the ruler tool set up.
                        this.Map.MouseMove -= new MouseEventHandler(Map_MouseMove);

                        _customViewManager.EnableCustomView();
                    }

                    // The new tool is assigned only after the previous tool has been cleaned up.
                    map.Tools.LeftButtonTool = mapToolName;

                    // Any tool other than ArrowSelect hides the grid atlas controls and then
                    // refreshes the grid display through ShowHideGrid.
                    if (mapToolName == "ArrowSelect")
                    {
                        if (tableLayoutPanel2.Controls[tableLayoutPanel2.Controls.Count - 1] is PMMGridAtlasMaps)
                        {
                        }
                    }
                    else
                    {
                        //If we are in a different tool and the grid atlas map is opened, hide it
                        DisplayGridAtlas(false);
                        ShowHideGrid();
                    }
                }
            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
                MessageBox.Show("Toolbar Exception: " + exp.Message);
            }
        }

        /// <summary>
        ///  Determines whether or not the Grid Atlas control is seen by the user.
        /// </summary>
        /// <param name="IsVisible"></param>
        public void DisplayGridAtlas(bool IsVisible)
        {
            // Shows or hides the grid atlas, both of its grid controls and the spacer together, so
            // they never end up in different visibility states.
            this.GridAtlas.Visible = IsVisible;

            gridAltasControl1.Visible = IsVisible;
            gridAltasControl2.Visible = IsVisible;
            gridSpacer.Visible = IsVisible;
        } 


        /// <summary>
        /// This Method gets the slelectable geographies from the map and prepares
        /// them for the analysis engine
        /// </summary>
        /// <returns></returns>
        public Collection<Geography> GetSelectedAssessmentArea()
        {
            // Logs the call and always returns a new, empty collection; nothing is read from the
            // map.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            Collection<Geography> _geoHierarchy;

            _geoHierarchy = new Collection<Geography>();

            return _geoHierarchy;
        } 
         
        /// <summary>
        /// Navigate to the given Point of Interest, with its Xpoi and Ypoi fields populated.
        /// </summary>
        /// <param name="poi">The location that will become the center of the map view.</param>
        /// <returns>true if navigating was successful</returns>
        public bool ZoomToAddress(Location poi)
        {

            // Logs the call and returns false for any argument, including null. The map view is
            // not moved.
            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            return false;
        }


        /// <summary>
        /// The meat of the let's set the current filter test color the layer control beginning
        /// and the main window's tool tip in just one method.
        /// </summary>
        private void SetCurrentLARFilterText()
        {
            

            // The previous tooltip object is disposed and replaced each time, so tooltip text from
            // earlier filters does not pile up on the label.
            if (_toolTipForFilterLabel != null)
            {
                _toolTipForFilterLabel.Dispose(); 
            }

            _toolTipForFilterLabel = new LANVARIO.Map.Controls.ToolTip();
            _toolTipForFilterLabel.ShowAlways = true;


            Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));

            // With a filter list present, the label shows the non-empty descriptions joined by
            // commas with no spaces. For example, descriptions "A", "" and "B" give "A,B".
            if (LARMapInfo.Filters != null)
            {
                // Make sure we start with a blank slate
                lblCurrentLARFilter.Text = string.Empty;

                // Loop through the filters so that we can concatenate all the descriptions together
                foreach (Filter filter in LARMapInfo.Filters)
                {
                    // Null or empty descriptions add nothing, so they produce no stray commas.
                    if (!string.IsNullOrEmpty(filter.Description)) // Just to be safe
                    {
                        // If the description still has not been set by any of the filters then let's
                        // set it.
                        if (lblCurrentLARFilter.Text == string.Empty)
                        {
                            lblCurrentLARFilter.Text = filter.Description;
                            
                        }
                        // Proceed to concatenate the current filter's description
                        else
                        {
                            lblCurrentLARFilter.Text += "," + filter.Description;
                        }
                    }
                    else
                    {
                        lblCurrentLARFilter.Text += string.Empty;
                    }
                }

                 //set the tool tip
                if (lblCurrentLARFilter.Text.Length > 25)
                {
                    // Text longer than 25 characters is wrapped into lines of roughly 40
                    // characters by SplitToolTip before it becomes the tooltip. Shorter text is
                    // used as it is.
                    _toolTipForFilterLabel.SetToolTip(lblCurrentLARFilter, SplitToolTip(lblCurrentLARFilter.Text));
                }
                else
                {
                    _toolTipForFilterLabel.SetToolTip(lblCurrentLARFilter, lblCurrentLARFilter.Text);
                }
            }
            else
            {
                // With no filter list the label is cleared, and the new tooltip gets no text.
                lblCurrentLARFilter.Text = string.Empty;
            }
        }

        /// <summary>
        /// Wraps text at spaces into lines for the filter tooltip. Words are appended one at a
        /// time, each followed by a space, and a line is closed with "\n" as soon as it exceeds 40
        /// characters. For example, ten four-letter words make 5-character tokens: the ninth brings
        /// the line to 45 characters and closes it, leaving the tenth word as a short remainder.
        /// </summary>
        internal string SplitToolTip(string strOrig)
        {
            string Seperator = " ";
            string Newline = "\n";
            string temp = null;
            string tipline = null;
            string fulltip = null;
            // Splits on single spaces only, so runs of spaces give empty tokens, and each of these
            // still adds a separator.
            string[] words = strOrig.Split(
                new char[] { ' ' });
            foreach (string token in words)
            {
                temp = token;
                tipline = tipline + temp + Seperator;
                // A line is flushed after the word that pushes it past 40 characters, so lines can
                // run longer than 40 by up to one word.
                if ((tipline.Length > 40))
                {
                    fulltip = fulltip + tipline + Newline;
                    tipline = "";
                }
            }
            // No line ever passed 40 characters, so the text comes back as one line with a
            // trailing space added.
            if ((fulltip == null))
            {
                return tipline;
            }
            else
            {
                // A remainder shorter than 8 characters is kept on the previous line. The last two
                // characters of fulltip, the space and the newline, are removed before the
                // remainder is appended. An empty remainder, left when the final word closed a
                // line, is also handled by this branch.
                if (tipline.Length < 8 & fulltip.Length > 2)
                    fulltip = fulltip.Substring(0, fulltip.Length - 2);
                return fulltip + tipline;
            }
        }
        

        #region "Public Events" 

        public event LANVARIO.Map.Events.RefreshMapClickedHandler RefreshMapClicked;
        /// <summary>
        /// Each On method below follows the same pattern: it raises its event with this control as
        /// the sender, and it does nothing when no handler is attached.
        /// </summary>
        protected virtual void OnRefreshMapClicked(RefreshMapClickedEventArgs e)
        {
            if (RefreshMapClicked != null)
            {
                RefreshMapClicked(this, e);
            }
        }

        /// <summary>
        /// Event  of Type LANVARIO.Map.Events.ShowFileDialogHandler
        /// </summary>
        public event LANVARIO.Map.Events.ShowFileDialogHandler ShowFileDialog;
        public virtual void OnShowFileDialog(ShowFileDialogEventArgs e)
        {
            if (ShowFileDialog != null)
            {
                ShowFileDialog(this, e);
            }
        }
        /// <summary>
        /// Event of Type LANVARIO.Map.Events.ShowFilterDialogHandler
        /// </summary>
        public event LANVARIO.Map.Events.ShowFilterDialogHandler ShowFilterDialog;
        public virtual void OnShowFilterDialog(ShowFilterDialogEventArgs e)
        {
            if (ShowFilterDialog != null)
            {
                ShowFilterDialog(this,e);
            }
        }
        /// <summary>
        /// Event of Type LANVARIO.Map.Events.ShowCurrentFileFilterDialogHandler
        /// </summary>
        public event LANVARIO.Map.Events.ShowCurrentFileFilterDialogHandler ShowCurrentFileFilterDialog;
        public virtual void OnShowCurrentFileFilterDialogHandler(ShowCurrentFileFilterDialogEventArgs e)
        {
            if (ShowCurrentFileFilterDialog != null)
            {
                ShowCurrentFileFilterDialog(this, e);
            }
        }
        /// <summary>
        /// Event of Type LANVARIO.Map.Controls.RefreshedCustomCoordinateListHandler
        /// </summary>
        public event LANVARIO.Map.Controls.RefreshedCustomCoordinateListHandler RefreshFile;
        /// <summary>
        /// Unlike the other raisers, this one always refreshes the layer control afterwards,
        /// whether or not any handler is attached.
        /// </summary>
        public virtual void OnRefreshFileDialog(RefreshedCustomCoordinateListEventArgs e)
        {
            if (RefreshFile !=null)
                {
                    RefreshFile(this, e);
                }
               RefreshLayerControl3();
        }
        /// <summary>
        /// Event of Type LANVARIO.Map.Controls.RefreshedPMMBranchLocationHandler
        /// </summary>
        public event LANVARIO.Map.Controls.RefreshedPMMBranchLocationHandler RefreshPMMBranchLocation;
        public virtual void OnRefreshPMMBranchLocationDialog(RefreshedPMMBranchLocationEventArgs e)
        {
            if (RefreshPMMBranchLocation != null)
            {
                RefreshPMMBranchLocation(this, e);
            }
        }



 
        public event LANVARIO.Map.Events.PlotAnAddressHandler PlotAnAddress;
        protected virtual void OnPlotAnAddress(PlotAnAddressEventArgs e)
        {
            if (PlotAnAddress != null)
            {
                PlotAnAddress(this, e);
            }
        }

        /// <summary>
        /// Raised by AddSelectionToAssessmentArea only after at least one tract was found, with the
        /// tracts in e.CensusTracts.
        /// </summary>
        protected virtual void OnAddToAssesmentArea(AddToAssesmentAreaEventArgs e)
        {
            if (AddToAssesmentArea != null)
            {
                AddToAssesmentArea(this, e);
            }
        }

        /// <summary>
        /// Event raised so that the Main Form can process the display of the selected area.  This event
        /// will cause the form to invoke the DisplayStateCountyTractReport from the analysis manager.
        /// </summary>
        public event LANVARIO.Map.Events.DisplaySelectedAreaHandler DisplaySelectedArea;
        /// <summary>
        /// Raising this with no subscribers does nothing.
        /// </summary>
        protected virtual void OnDisplaySelectedArea(DisplaySelectedAreaEventArgs e)
        {
            if (DisplaySelectedArea != null)
            {
                DisplaySelectedArea(this, e);
            }
        }

        public event LANVARIO.Map.Events.ShowLegendOnMapChangedHandler ShowLegendOnMapChangedHandler;
        protected virtual void OnShowLegendOnMap(ShowLegendOnMapEventArgs e)
        {
            if (ShowLegendOnMapChangedHandler != null)
            {
                ShowLegendOnMapChangedHandler(this, e);
            }
        }

        #endregion

        #region "Events for PreMiumMappingModule "

        private void btnSaveMaps_Click(object sender, System.EventArgs e)
        {
            try
            {
                Logger.Write(string.Format("{0}.{1}", MethodBase.GetCurrentMethod().ReflectedType, MethodBase.GetCurrentMethod()));
                string mapName = txtSaveMaps.Text;
                // The map is saved under whatever name is in the text box, including an empty one.
                SaveMapAs(mapName); 
            }
            catch (Exception exp)
            {
                // Failures are only passed to the exception policy; unlike most methods here, no
                // message box is shown.
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy"); 
            }

        }
        /// <summary>
        /// Methdo to Display Saved Map Name
        /// 
        /// </summary>
        /// <param name="mapName"></param> 
        public void DisplaySavedMapName(string mapName)
        {
            // A null name is turned into an empty string, so the text box is cleared.
            if (String.IsNullOrEmpty(mapName))
            {
                mapName = string.Empty;
            }
            txtSaveMaps.Text = mapName;

        }
        
        /// <summary>
        /// Methdo to  Display Saved Map List
        /// 
        /// </summary>
        public void DisplaySavedMapList()
        {
            // Rebuilds the saved-map tree in the settings flyout; the flyout is not shown by this
            // call.
            mapConfigSettingForm1.BuildSavedMapTree();
        }

        //This method determines whether or not the coordinate flyout should be visible to the user.
        private void lnkCustomView_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Opening the custom view dialog is left to the custom view manager.
            _customViewManager.ShowCustomViewDialog();
        }

        /// <summary>
        /// This Code meant to demonstate what will happen 
        /// when user Plot an Address.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void lnkPlotAnAddress_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {

                // The grid atlas is hidden before the address dialog is requested, just as when
                // switching away from the selection tool.
                DisplayGridAtlas(false);
                ShowHideGrid();

                PlotAnAddressEventArgs _plotAnAddrssEventArgs = new PlotAnAddressEventArgs();

                // Subscribers fill in IsOK and Location on this same arguments object. The code
                // below reads only what they wrote back.
                OnPlotAnAddress(_plotAnAddrssEventArgs);
 

                // Nothing is plotted if no handler set IsOK.
                if (_plotAnAddrssEventArgs.IsOK)
                {
                    Double latVar, logVar;
                    // Latitude and longitude are converted to text and parsed back. A value that
                    // does not parse as a double stops with the coordinate message.
                    if (!Double.TryParse(_plotAnAddrssEventArgs.Location.Latitude.ToString(), out latVar) || !Double.TryParse(_plotAnAddrssEventArgs.Location.Logitude.ToString(), out logVar))
                    {
                        MessageBox.Show("Please enter correct coordinates .");
                        return;
                    }
                    // A zero latitude or longitude is treated as not entered. This also rejects a
                    // point lying exactly on the equator or the prime meridian.
                    if (latVar == 0 || logVar == 0)
                    {
                        MessageBox.Show("Please enter correct coordinates .");
                        return;
                    }
                    else
                    {
                        // The point is built in the map's display coordinate system with longitude
                        // as X and latitude as Y.
                        MapInfo.Geometry.Point p = new MapInfo.Geometry.Point(this.map.Map.GetDisplayCoordSys(), _plotAnAddrssEventArgs.Location.Logitude, _plotAnAddrssEventArgs.Location.Latitude);

                        // A null address is passed as an empty string. The zoom value comes
                        // straight from the event arguments.
                        PlotAddress(p, _plotAnAddrssEventArgs.Location.Address == null ? string.Empty : _plotAnAddrssEventArgs.Location.Address.ToString(), _plotAnAddrssEventArgs.Location.Zoom);
                    }
                }

            }
            catch (Exception exp)
            {
                ExceptionPolicy.HandleException(exp, "ExceptionPolicy");
            }

        }
        //This Method determines whether or not the Map Configuration Settings flyout should be visible.
        private void lnkConfigSettings_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The flyout is brought to the front and its state and saved-map tree are prepared
            // before it is shown, so it appears already filled in.
            mapConfigSettingForm1.BringToFront();
            mapConfigSettingForm1.SetCurrentMapSettingsFormState();
            mapConfigSettingForm1.HideTreeControls();
            mapConfigSettingForm1.BuildSavedMapTree();
            mapConfigSettingForm1.Show();
        }
        //This Method determines whether or not the Layer Control Flyout should be visible.
        private void lnkLayerControl_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            RefreshLayerControl();
        }
        // This Method displays the map legend flyout window
        private void layerControlToolStripMenuItem_Click(object sender, EventArgs e)
        {

            // Opens the layer control modally, so the map waits until it is closed.
            RtClkLayerControl.ShowDialog();
        }
        //Show / hide the map scale bar adornment.
        private void showScaleBarToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The menu item's check state has already changed when Click fires. Checked adds a
            // scale bar; Unchecked removes one.
            if (showScaleBarToolStripMenuItem.CheckState == CheckState.Checked)
            {
                ScaleBarAdornment();
            }
            else if (showScaleBarToolStripMenuItem.CheckState == CheckState.Unchecked)
            {
                // Only an adornment whose type is exactly ScaleBarAdornment matches; subclasses do
                // not.
                foreach (IAdornment adornmentItem in this.map.Map.Adornments)
                {
                    if (adornmentItem.GetType() == typeof(ScaleBarAdornment))
                    {
                        this.map.Map.Adornments.Remove(adornmentItem);
                        // The loop stops right after Remove, so the enumeration never continues
                        // over the changed collection. Only the first scale bar found is removed.
                        return;
                    }
                }

            }
        }

        /// <summary>
        /// Adds or removes the scale bar at the given position and keeps the context menu check
        /// mark in step with the map.
        /// </summary>
        public void ShowScaleBarOnMap(bool showScaleBar, int ScaleBarPosX, int ScaleBarPosY)
        {
            if (showScaleBar)
            {
                // The position is a pixel location inside the map control, for example (10, 10)
                // near the top-left corner.
                MapInfo.Mapping.ScaleBarAdornment _scaleBarAdornment = new MapInfo.Mapping.ScaleBarAdornment(this.map.Map);
                _scaleBarAdornment.Location = new System.Drawing.Point(ScaleBarPosX, ScaleBarPosY);
                _scaleBarControl = new MapInfo.Windows.Controls.ScaleBarAdornmentControl(_scaleBarAdornment, this.map.Map);
                // The adornment and its control are added together through the map control rather
                // than through the map's adornment list alone.
                this.map.AddAdornment(_scaleBarAdornment, _scaleBarControl);
                showScaleBarToolStripMenuItem.CheckState = CheckState.Checked;
            }
            else
            {
                // Removal follows the same rule as the menu handler: only the first exact
                // ScaleBarAdornment is removed.
                showScaleBarToolStripMenuItem.CheckState = CheckState.Unchecked;

                foreach (IAdornment adornmentItem in this.map.Map.Adornments)
                {
                    if (adornmentItem.GetType() == typeof(ScaleBarAdornment))
                    {
                        this.map.Map.Adornments.Remove(adornmentItem);
                        return;
                    }
                }

            }
        }

        //Deletes default Label for the selected feature
        private void DeleteLabelsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            LabelProperties labelProperties = new LabelProperties();

            // Labels are deleted only when a label point has been recorded; otherwise the click
            // does nothing.
            if (_Labelpoint != null)
            {
                RightClickControlKeyDelete();
            }
        }

        private void changeTextStyleToolStripMenuItem_Click(object sender, EventArgs e)
        {

            if (sender is ToolStripMenuItem)
            {
                // The menu item's Tag holds the style name that is passed to the shape manager.
                this._shapeManager.ChangeTextStyle((sender as ToolStripMenuItem).Tag.ToString());

                // After a style is applied, the menu item and its separator are hidden until
                // something shows them again.
                changeTextStyleToolStripMenuItem.Visible = false;
                changeTextStyleToolStripSeparator.Visible = false;

            }
        }

        //This Method triggers the SetMapView() of the workspace manager
        public bool SetMapView(double centerX, double centerY, double zoom)
        {
            // Returns whatever the workspace manager reports for centering the map at (centerX,
            // centerY) with the given zoom.
            return this._workspaceManager.SetMapView(centerX, centerY, zoom);
        }

        public void ShowSplitContainerPMM(PremiumMapType premiumMapType)
        {

            // Without a premium map license the call returns before any panel or session flag
            // changes.
            if (!CurrentUser.IsPremimumMapLicensned)
            {
                return;
            }

            showSpliContainer = true;

            // The custom coordinate layer alias is "CustCoordLayer_" followed by the current file
            // name with trailing spaces trimmed and special characters removed. fLayer is null
            // when no layer with that alias is in the map.
            string strLayerName = LANVARIO.Map.Controls.AddCustomCoordinateFile.RemoveSpecialCharacters(GetCurrentLARFileName().TrimEnd());

            string strLayerAlias = "CustCoordLayer_" + strLayerName;
           
            FeatureLayer fLayer =  LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.Map.Map.Layers[strLayerAlias] as FeatureLayer;

           
            // Each module type first clears what is already docked and then docks the new one. The
            // callers treat more than four controls in tableLayoutPanel2 as a module still
            // present, and remove it once more before adding.
            if (premiumMapType == PremiumMapType.Branch)
            {
                // Switching to branch location maps removes the time-scale map layer first.
                RemoveTimeScaleMap(fLayer, strLayerAlias);
                
                RemovePreminumMappingModule();
                PMMSplitContainerMaximize();

                
                if(tableLayoutPanel2.Controls.Count > 4){
                    RemovePreminumMappingModule();
                    AddPremiumMappinModule(premiumMapType);
                }
                else {                    
                    AddPremiumMappinModule(premiumMapType);
                }

                IsPremiumBranchLocationMapSession = true;
               
                showSpliContainer = true;


            }else if (premiumMapType == PremiumMapType.GridAtlas)
            {
                // For grid atlas the custom coordinate layer, when present, is marked short-lived
                // through its volatility hint.
                RemoveTimeScaleMap(fLayer, strLayerAlias);
                if (fLayer != null) 
                {
                  fLayer.VolatilityHint = LayerVolatilityHint.Short;  
                }
                
                

                RemovePreminumMappingModule();
                PMMSplitContainerMaximize();

                showSpliContainer = true;
 
                AddPremiumMappinModule(premiumMapType);

                IsPremiumGridAtlasMapSession = true;
            
            } else if(premiumMapType == PremiumMapType.TimeInterval)
            {
                // The time interval branch does not call RemoveTimeScaleMap, so an existing
                // time-scale layer stays on the map.
                RemovePreminumMappingModule();
                
                PMMSplitContainerMaximize();

                showSpliContainer = true;

                if (tableLayoutPanel2.Controls.Count > 4)
                {
                    RemovePreminumMappingModule();
                    AddPremiumMappinModule(premiumMapType);
                }else {                    

                    AddPremiumMappinModule(premiumMapType);
                } 
                
                IsPremiumTimeScaleMapSession = true;
                 
            }
            else
            {
                // Every other module type, the assessment area maps included, ends up here. It
                // first tears down any time-scale map and module and closes the split container.
                RemoveTimeScaleMap(fLayer, strLayerAlias);
                showSpliContainer = false;
                RemovePreminumMappingModule();
                // The assessment module needs the user-defined assessment data display and at
                // least one theme applied or flagged. Otherwise the user is warned and nothing is
                // docked.
                if (LANVARIO.Map.Controls.CustomLabelHelper.Instance.StateOfForm.DataFileDisplay != "radioBtnUserDefineAssessment")
                {
                    showSpliContainer = false;
                    MessageBox.Show("Warning: You must create an initial Assessment Area map before continuing.", "Warning");
                    return;
                } else if ((ThemeManager.Instance.GetTheme == null) && !ThemeManager.Instance.ApplyTheme && !ThemeManager.Instance.IsRangeThemeOnMap && !ThemeManager.Instance.IsOverlayThemeOnMap && !ThemeManager.Instance.IsDotDensityThemeOnMap && !ThemeManager.Instance.IsPieChartThemeOnMap)
                {
                    showSpliContainer = false;
                    MessageBox.Show("Warning: You must create an initial Assessment Area map before continuing.", "Warning");
                    return;
                }
               
                // The split container is maximized before the theme layers are checked.
                PMMSplitContainerMaximize();

                //See if theme(s) is applied to the map
                if ((this.Map.Map.Layers["LANVARIOThemeLayer"] != null || this.Map.Map.Layers["cbank2"] != null || this.Map.Map.Layers["LANVARIOTempPieLayer"] != null || this.Map.Map.Layers["LANVARIOTempDotDensityLayer"] != null || this.Map.Map.Layers["LANVARIOTempThematicOverlayLayer"] != null))
                {
                    
                    // The assessment module is docked only when at least one of the named theme
                    // layers is in the map. Outline is turned on before docking.
                    Outline(true);

                    // The tract checkbox can be used only when the geographic breakdown is "Census
                    // Tract".
                    if (mapConfigSettingForm1.SelectedGeoBreakDownArea != "Census Tract")
                    {
                        pmmAssessmentAreaMap.CheckBoxTract.Enabled = false;
                    }
                    else
                    {
                        pmmAssessmentAreaMap.CheckBoxTract.Enabled = true;                    
                    }

                    
                    //Make room for the PMM Module
                    if (tableLayoutPanel2.Controls.Count > 4)
                    {
                        RemovePreminumMappingModule();
                        AddPremiumMappinModule(premiumMapType);

                        //Fixes the Bug that was causing Assessment Area Theme to Un natrually Disappear from the Showing in the Main Map!.
                        pmmAssessmentAreaMap.CheckBoxTract.Checked = false;
                        // Setting the box to false and then to the stored value makes
                        // CheckedChanged fire even when the box was already checked. That way the
                        // outside-assessment tract display is reapplied.
                        pmmAssessmentAreaMap.CheckBoxTract.Checked = IsOutsideAssessmentTractsVisible;
                        
                    }
                    else
                    {
                        
                        AddPremiumMappinModule(premiumMapType);

                        //Fixes the Bug that was causing Assessment Area Theme to Un natrually Disappear from the Showing in the Main Map!.
                        pmmAssessmentAreaMap.CheckBoxTract.Checked = false;
                        pmmAssessmentAreaMap.CheckBoxTract.Checked = IsOutsideAssessmentTractsVisible;                  

                    }

                    // The split container flag and the assessment session flag are set only after
                    // the module was docked successfully.
                    showSpliContainer = true;
                    IsPremiumAssessmentMapSession = true;
                }
                else
                {
                    showSpliContainer = false;
                    MessageBox.Show("Warning: You must create an initial Assessment Area map before continuing.", "Warning");
                }
            }
        }

        /// <summary>
        /// Docks the module control for the given type at column 0, row 1 of tableLayoutPanel2,
        /// spanning four columns, and expands the second panel of splitContainerPMM. It sets a
        /// matching bold italic header. A type not handled below docks nothing.
        /// </summary>
        public void AddPremiumMappinModule(PremiumMapType _PMMType)
        {
            try
            {
                if (_PMMType == PremiumMapType.Branch)
                {
                     
                    lblHeader.Text = "Location Maps";
                    lblHeader.Font = new Font("Arial", 8.25F, ((FontStyle.Bold | FontStyle.Italic)));
                    this.tableLayoutPanel2.Controls.Add(BLMcntrl, 0, 1);
                    tableLayoutPanel2.SetColumnSpan(BLMcntrl, 4);
                    if (splitContainerPMM.Panel2Collapsed)
                    {
                        splitContainerPMM.Panel2Collapsed = false;
                    }
 
                    
                }
                else if (_PMMType == PremiumMapType.AssesmentArea)
                {
                    // The assessment module puts the theme manager into batch mode before it is
                    // shown, then zooms out to the entire map area.
                    ThemeManager.Instance.IsBatch = true;

                    lblHeader.Text = "Assessment Area Maps";
                    lblHeader.Font = new Font("Arial", 8.25F, ((FontStyle.Bold | FontStyle.Italic)));
                    pmmAssessmentAreaMap.BorderStyle = BorderStyle.None;
                    this.tableLayoutPanel2.Controls.Add(pmmAssessmentAreaMap, 0, 1);
                    tableLayoutPanel2.SetColumnSpan(pmmAssessmentAreaMap, 4);
                    if (splitContainerPMM.Panel2Collapsed)
                    {
                        splitContainerPMM.Panel2Collapsed = false;
                    }
                    ViewEntireMapArea();

                }
                else if (_PMMType == PremiumMapType.GridAtlas)
                {
                    lblHeader.Text = "Grid Atlas Maps";
                    lblHeader.Font = new Font("Arial", 8.25F, ((FontStyle.Bold | FontStyle.Italic)));
                    pmmGridAtlasMaps.BorderStyle = BorderStyle.None;
                    this.tableLayoutPanel2.Controls.Add(pmmGridAtlasMaps, 0, 1);
                    tableLayoutPanel2.SetColumnSpan(pmmGridAtlasMaps, 4);
                    if (splitContainerPMM.Panel2Collapsed)
                    {
                        splitContainerPMM.Panel2Collapsed = false;
                    }

                    // The grid atlas bounds are copied from the map after ViewEntireMapArea. The
                    // default grid therefore covers the whole map view rather than the previous
                    // zoom.
                    ViewEntireMapArea();

                    DefaultGridAtlasMapping.Bounds = this.map.Map.Bounds;

                    IsShowGridOptionChecked = true;
                    pmmGridAtlasMaps.GridList.Text = "All";
                    // The grid list is set to "All" before new grid values are added. The module
                    // is then told whether grid1 is currently visible, so its show-grid state
                    // matches the map.
                    AddNewGridValues();

                    LANVARIO.Map.Manager.ShowGridEventArgs _showGridEventArg;

                    _showGridEventArg = new LANVARIO.Map.Manager.ShowGridEventArgs();
                    _showGridEventArg.IsShow = this.grid1.Visible;
                    pmmGridAtlasMaps.OnShowGridHandler(_showGridEventArg);
                }
                else if (_PMMType == PremiumMapType.TimeInterval)
                {
                    // The time-scale module is created the first time it is needed and reused
                    // afterwards.
                    if (pmmTimeScaleMaps == null)
                    {
                        pmmTimeScaleMaps = new PMMTimeScaleMap();
                    }

                    // The split container flag follows showPMMTimeScale. When it is false, nothing
                    // is docked and the user is told that the current file has no analysis field.
                    showSpliContainer = showPMMTimeScale;

                    if (showPMMTimeScale == true)
                    {
                        lblHeader.Text = "Time Interval Maps";
                        lblHeader.Font = new Font("Arial", 8.25F, ((FontStyle.Bold | FontStyle.Italic)));
                        this.tableLayoutPanel2.Controls.Add(pmmTimeScaleMaps, 0, 1);
                        tableLayoutPanel2.SetColumnSpan(pmmTimeScaleMaps, 4);

                        if (splitContainerPMM.Panel2Collapsed)
                        {
                            splitContainerPMM.Panel2Collapsed = false;
                        }

                        // The flag is reset on the map control held by the theme manager, which is
                        // not necessarily this instance.
                        LANVARIO.Map.Manager.ThemeManager.Instance.MapControl.isPMMTimeScalePanelOpened = false;


                        //Default the true analysis date time to true!
                        pmmTimeScaleMaps.SelectDefaultTimeScaleDateField();

                    } else{

                        System.Windows.Forms.MessageBox.Show("No Analysis Field found in the Current File.");
                    }


                }
            }
            catch (Exception ex)
            {
                ExceptionPolicy.HandleException(ex, "ExceptionPolicy");
            }
        }

        #endregion
    }
}
