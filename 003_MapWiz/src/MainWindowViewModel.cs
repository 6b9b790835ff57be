/*
 * Serves as the binding source for the map window: it exposes menu commands that forward to a map
 * control, a year menu built from the database, and three toggle flags the view binds to. The
 * creator must assign Map and View before any command runs, since the command bodies dereference
 * them without checks. Setting ActivityYear or CensusYear raises a change for Years, so the view
 * reads Years again and the year list is queried afresh. The commands that switch between
 * whole-area and selection-only display always set the two display flags as opposite values.
 */
using MapWiz.Utility;
using LANVARIO.Map;
using LANVARIO.Map.Manager;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace MapWiz
{
    public class MainWindowViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Supplied through Map; every map command and the year query read it.
        /// </summary>
        private MapControl _map = null;
        private Window _view = null;

        /// <summary>
        /// Stored for binding only; the year list is keyed on the census year, not on this value.
        /// </summary>
        private string _activityYear = null;
        private string _censusYear = null;

        /// <summary>
        /// The display commands always set one of these two flags true and the other false.
        /// </summary>
        private bool _IsDisplaySelectedandSurroundingArea;
        private bool _IsDisplaySelectedAreaOnly;

        private bool _IsShowLegendOnMap;

        public MainWindowViewModel()
        {
            // Starts in the surrounding-area mode, the same state NewMapCommand resets to.
            IsDisplaySelectedandSurroundingArea = true;
        }

        public MapControl Map
        {
            get { return _map; }
            set { _map = value; }
        }
        public Window View
        {
            get { return _view; }
            set { _view = value; }
        }

        /// <summary>
        /// Not cached: each read queries the database through GetYearMenuForCensusYear, and the
        /// result is an empty list until Map is assigned.
        /// </summary>
        public IEnumerable<YearMenu> Years
        {
            get { return GetYearMenuForCensusYear(_censusYear); }
        }

        public String ActivityYear
        {
            get
            {
                return _activityYear;
            }
            set
            {
                _activityYear = value;
                // Raising Years makes bound menus read that property again and rebuild their items
                // from the database.
                NotifyPropertyChanged("Years");
            }
        }

        public String CensusYear
        {
            get
            {
                return _censusYear;
            }
            set
            {
                _censusYear = value;
                NotifyPropertyChanged("Years");
            }
        }

        /// <summary>
        /// Applies a year chosen from the menu: the text is parsed and pushed into the map, the map
        /// is told the year changed, and only then is ActivityYear updated. For "2019" the map gets
        /// 2019 as its default year; for "abc" int.Parse throws, so the error is logged and shown
        /// and ActivityYear keeps its old value.
        /// </summary>
        public void ChangeYear(string year)
        {
            try
            {
                _map.DefaultActivityYear = int.Parse(year);
                _map.ActivityYearChange();
                ActivityYear = year;
            }
            catch (Exception ex)
            {
                WKFS.Wiz.Logging.LogWriterInstances.ApplicationLogWriter.LogError(ex);
                MessageBox.Show(ex.Message);
            }
        }

        public bool IsDisplaySelectedandSurroundingArea
        {
            get { return _IsDisplaySelectedandSurroundingArea; }
            set { _IsDisplaySelectedandSurroundingArea = value;
                NotifyPropertyChanged("IsDisplaySelectedandSurroundingArea"); }
        }

        public bool IsDisplaySelectedAreaOnly
        {
            get { return _IsDisplaySelectedAreaOnly; }
            set
            {
                _IsDisplaySelectedAreaOnly = value;
                NotifyPropertyChanged("IsDisplaySelectedAreaOnly");
            }
        }

        public bool IsShowLegendOnMap
        {
            get { return _IsShowLegendOnMap; }
            set
            {
                _IsShowLegendOnMap = value;
                NotifyPropertyChanged("IsShowLegendOnMap");
            }
        }
        #region Commands
        /// <summary>
        /// Each read builds a fresh RelayCommand whose can-execute check always returns true, so
        /// the bound items stay enabled; every command below follows the same pattern.
        /// </summary>
        public ICommand RefreshCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.RefreshMap(); },
                    () => { return true; });
            }
        }

        public ICommand OpenMapCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.OpenExistingMap(); },
                    () => { return true; });
            }
        }

        public ICommand SaveMapAsCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.SaveMapAs(""); },
                    () => { return true; });
            }
        }

        public ICommand ExportCommand
        {
            get
            {
                return new RelayCommand(
                    () => {  _map.Export(false, true); },
                    () => { return true; });
            }
        }

        public ICommand PrintCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.PrintMap(); },
                    () => { return true; });
            }
        }
        /// <summary>
        /// Closes the window held in View rather than calling into the map.
        /// </summary>
        public ICommand ExitCommand
        {
            get
            {
                return new RelayCommand(
                    () => {  _view.Close(); },
                    () => { return true; });
            }
        }
        public ICommand DeleteAllFeatureLabelsCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.DeleteAllFeatureLabels(); },
                    () => { return true; });
            }
        }
        public ICommand DeleteAllCosmeticFeaturesCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.DeleteAllCosmeticFeatures(); },
                    () => { return true; });
            }
        }
        public ICommand OutlineCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.Outline(false) ; },
                    () => { return true; });
            }
        }
        public ICommand ClearOutlineCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.ClearOutline(); },
                    () => { return true; });
            }
        }
        public ICommand SelectAllMapAreaCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.SelectAllMapAreas(); },
                    () => { return true; });
            }
        }
        public ICommand UnselectAllCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.UnselectAllMapAreas(); },
                    () => { return true; });
            }
        }
        public ICommand CustomViewCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.CustomView(); },
                    () => { return true; });
            }
        }
        public ICommand ViewEntireMapAreaCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.ViewEntireMapArea() ; },
                    () => { return true; });
            }
        }
        public ICommand ShowLegendonMapCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.ShowLegendOnMap(); },
                    () => { return true; });
            }
        }
        public ICommand LayerPreferencesCommand
        {
            get{
                return new RelayCommand(
                    () => { _map.Preferences(); },
                    () => { return true; });
            }
        }
        public ICommand AddSelectionToAssessmentAreaCommand
        {
            get{
                return new RelayCommand(
                    () => { _map.AddSelectionToAssessmentArea(); },
                    () => { return true; });
            }
        }
        public ICommand CustomCoordinatesCommand
        {
            get{
                return new RelayCommand(
                    () => { _map.CustomCoordinates(); },
                    () => { return true; });
            }
        }
        /// <summary>
        /// Loads a fresh map and returns the toggles to their startup state: surrounding area
        /// shown, selection-only off, legend off.
        /// </summary>
        public ICommand NewMapCommand
        {
            get
            {
                return new RelayCommand(
                    () => { _map.LoadNewMap(); IsDisplaySelectedAreaOnly = false;
                        IsDisplaySelectedandSurroundingArea = true;
                        IsShowLegendOnMap = false;
                        NotifyPropertyChanged("IsDisplaySelectedAreaOnly");
                        NotifyPropertyChanged("IsDisplaySelectedandSurroundingArea");
                        NotifyPropertyChanged("IsShowLegendOnMap");
                    },
                    () => { return true; });
            }
        }
        /// <summary>
        /// Shows the selection together with its surroundings: the flags are set first, then
        /// clipping is switched off and the map is told that selection-only display is off.
        /// </summary>
        public ICommand DisplaySelectedandSurroundingAreaCommand
        {
            get
            {
                return new RelayCommand(
                    () => {
                        IsDisplaySelectedAreaOnly = false;
                        IsDisplaySelectedandSurroundingArea = true;
                        _map.ClipRegionOnOff(false);
                        _map.DisplaySelectedChanged(false);
                    },
                    () => { return true; });
            }
        }
        public ICommand DisplaySelectedAreaOnlyCommand
        {
            get
            {
                return new RelayCommand(
                    () => {
                        // Builds the clip region from the current selection first; the branch
                        // below reads bNoSelectionFound as that call leaves it.
                        _map.SetClipRegion();
                        // With nothing selected, the command falls back to the surrounding-area
                        // state rather than clipping to an empty selection.
                        if (_map.bNoSelectionFound)
                        {
                            IsDisplaySelectedAreaOnly = false;
                            IsDisplaySelectedandSurroundingArea = true;
                            _map.DisplaySelectedChanged(false);
                        }
                        else
                        {
                            // A selection exists, so the flags switch to selection-only and the
                            // map is told to display just that area.
                            IsDisplaySelectedAreaOnly = true;
                            IsDisplaySelectedandSurroundingArea = false;
                            _map.DisplaySelectedChanged(true);
                        }
                    },
                   () => { return true; });
            }
        }

        #endregion

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises PropertyChanged for the given name; when nothing has subscribed, nothing is
        /// raised.
        /// </summary>
        private void NotifyPropertyChanged(string info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        /// <summary>
        /// Builds the year menu: it returns an empty list when Map is unset; otherwise it points
        /// the shared SQLDBManager instance at the map's connection string and asks it for the
        /// activity years of the given census year.
        /// </summary>
        private IEnumerable<YearMenu> GetYearMenuForCensusYear(string censusYear)
        {
            List<YearMenu> yearItems = new List<YearMenu>();
            if (_map != null)
            {
                // The connection string is set on the shared singleton, so it stays in effect for
                // any later user of SQLDBManager.Instance.
                SQLDBManager.Instance.ConnectionString = _map.DefaultConnectionString;
                // ToArray(typeof(String)) followed by the cast requires every returned element to
                // be a string.
                String[] years = (String[])SQLDBManager.Instance.GetActivityYears(censusYear).ToArray(typeof(String));
                foreach (string year in years)
                {
                    // Each item keeps this view model as Parent, and a null year becomes an empty
                    // Text.
                    YearMenu yearItem = new YearMenu { Parent = this, Text = year ?? ""};
                    yearItems.Add(yearItem);
                }
            }
            return yearItems;
        }
    }
}
