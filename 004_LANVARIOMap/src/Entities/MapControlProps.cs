
/*
 * Plain settings holders for legacy dot-density, pie and ranged themes and for filter-wizard
 * values, a ruler distance accumulator, and a family of SavedMap classes that copy MapInfo layer,
 * label and style state into simple properties and write it back later. Each SavedMap class has a
 * constructor that reads a live MapInfo object and a Set or Get method that pushes the stored
 * values back out. Label state nests: a saved label source holds label properties, which hold
 * visibility, callout line and text layout, and the layout holds the multi-line layout. Each Set
 * call writes into the same labelSource.DefaultLabelProperties, so the whole tree is restored by
 * one call at the top. Parameterless constructors create the nested objects so a freshly made
 * instance can still run its Set methods.
 */
using MapInfo.Data;
using MapInfo.Engine;
using MapInfo.Mapping;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;
using System;
using System.Collections.Generic;


namespace LANVARIO.Map.Entities
{
    #region LegacyThemeSettingDotDensity

   
    /// <summary>
    /// Settings for a dot-density theme, kept as simple properties so they can be filled, printed
    /// and handed on without touching the map engine.
    /// </summary>
    public class LegacyThemeSettingDotDensity : IDisposable
    {
        /// <summary>
        /// Dispose sets this flag and suppresses finalization; it releases nothing else, and every
        /// class in this file repeats the same pattern.
        /// </summary>
        private bool disposed = false;

        public DotDensitySize DotSize { get; set; }
        public decimal MaxDots { get; set; }
        public int DotColor { get; set; }
        public double ValuePerDot { get; set; }

        public string SettingsName { get; set; }

        public void DebugSettings()
        {
            // Output is keyed on SettingsName: with a null or empty name the method prints nothing
            // at all, so unnamed settings stay silent.
            if (string.IsNullOrEmpty(SettingsName))
                return;

            // Debug Settings
            Console.WriteLine("");
            Console.WriteLine(">>>>> ThemeSettingDotDensity Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("DotSize=" + DotSize.ToString());
            Console.WriteLine("MaxDots=" + MaxDots.ToString());
            Console.WriteLine("DotColor=" + DotColor.ToString());
            Console.WriteLine("ValuePerDot=" + ValuePerDot.ToString());
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }
    #endregion

    
    #region LegacyThemeSettingPie

   
    /// <summary>
    /// Settings for a pie-chart theme; like the dot-density class it only stores values and can
    /// print them.
    /// </summary>
    public class LegacyThemeSettingPie : IDisposable
    {
        private bool disposed = false;

        public double PieSize { get; set; }
        public int ValuePerPieSize { get; set; }
        public bool PieGraduated { get; set; }
        public bool HalfPie { get; set; }
        public string SettingsName { get; set; }

        public void DebugSettings()
        {
            // Same guard as the other DebugSettings methods: no name, no output.
            if (string.IsNullOrEmpty(SettingsName))
                return;

            // Debug Settings
            Console.WriteLine("");
            Console.WriteLine(">>>>> ThemeSettingPie Settings <<<<<");
            Console.WriteLine(SettingsName);
            Console.WriteLine("PieSize=" + PieSize.ToString());
            Console.WriteLine("ValuePerPieSize=" + ValuePerPieSize.ToString());
            Console.WriteLine("PieGraduated=" + PieGraduated.ToString());
            Console.WriteLine("HalfPie=" + HalfPie.ToString());
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region LegacyThemeSettingRanged

    /// <summary>
    /// Settings for a ranged theme, plus helpers that turn the stored enum, flag and colours into
    /// the MapInfo values the theme needs.
    /// </summary>
    public class LegacyThemeSettingRanged : IDisposable
    {
        private bool disposed = false;

        public LegacyRangeDistMethod RangeDistMethod { get; set; }
        public double RoundBy { get; set; }
        public int TotalRanges { get; set; }

        public bool SpreadByColor { get; set; }
        public int HighColor { get; set; }
        public int LowColor { get; set; }

        /// <summary>
        /// Public field rather than a property; the constructor fills it with an empty list, and
        /// DebugSettings loops over it, so it must not be set to null.
        /// </summary>
        public List<LegacyCustomRange> CustomRangeItems;

        public bool AllowEmptyRange { get; set; }

        public bool OtherStyleOverride { get; set; }
        public LegacyStyleRegion OtherStyleSettings { get; set; }
        /// <summary>
        /// Kept apart from CustomRangeItems.Count; nothing in this class keeps the two in step.
        /// </summary>
        public int TotalCustomItems { get; set; }

        public string SettingsName { get; set; }


        
        public LegacyThemeSettingRanged()
        {
            // Creating the list here lets callers add custom ranges straight away and lets
            // DebugSettings loop even when no ranges were added.
            this.CustomRangeItems = new List<LegacyCustomRange>();
        }

        /// <summary>
        /// Maps the stored legacy enum value onto MapInfo's DistributionMethod by a one-to-one
        /// switch, with Default folded into EqualRangeSize.
        /// </summary>
        public DistributionMethod GetDistributionMethod()
        {
            // Starting value is also the result for any enum value the switch does not list, so
            // such a value quietly becomes EqualRangeSize.
            DistributionMethod distributionMethod = DistributionMethod.EqualRangeSize;

            switch (this.RangeDistMethod)
            {
                case LegacyRangeDistMethod.Default:
                    distributionMethod = DistributionMethod.EqualRangeSize;
                    break;

                case LegacyRangeDistMethod.Custom:
                    distributionMethod = DistributionMethod.Custom;
                    break;

                case LegacyRangeDistMethod.EqualCount:
                    distributionMethod = DistributionMethod.EqualCount;
                    break;

                case LegacyRangeDistMethod.EqualRangeSize:
                    distributionMethod = DistributionMethod.EqualRangeSize;
                    break;

                // For example, RangeDistMethod = NaturalBreak goes through this case and the
                // method returns DistributionMethod.NaturalBreak.
                case LegacyRangeDistMethod.NaturalBreak:
                    distributionMethod = DistributionMethod.NaturalBreak;
                    break;

                case LegacyRangeDistMethod.StandardDeviation:
                    distributionMethod = DistributionMethod.StandardDeviation;
                    break;
            }

            return distributionMethod;
        }

        /// <summary>
        /// A single flag picks between two spread modes: SpreadByColor true gives
        /// SpreadByPart.Color, false gives SpreadByPart.Range.
        /// </summary>
        public SpreadByPart GetSpreadByPart()
        {
            SpreadByPart spreadByMethod = SpreadByPart.Range;

            if (this.SpreadByColor)
                spreadByMethod = SpreadByPart.Color;

            return spreadByMethod;
        }

        /// <summary>
        /// Builds a new region style each call; only RegionColor comes from this object, the back
        /// colour, border, width, unit, pattern and transparency are fixed values.
        /// </summary>
        public AreaStyle GetHighColorStyle()
        {
            LegacyStyleRegion legacyStyle = new LegacyStyleRegion();

            legacyStyle.RegionBackColor = 16777215;
            legacyStyle.RegionBorderStyle = 2;
            legacyStyle.RegionBorderWidth = 1;
            // HighColor is the one value that differs from GetLowColorStyle; the fixed values in
            // both methods should be changed together so the two ends of the range match.
            legacyStyle.RegionColor = this.HighColor;
            legacyStyle.RegionBorderColor = 0;
            legacyStyle.RegionBorderWidthUnit = 0;
            legacyStyle.RegionPattern = 2;
            legacyStyle.RegionTransparent = false;


            // The region style is converted to a MapInfo AreaStyle here, so the caller gets an
            // engine style rather than the legacy settings object.
            return legacyStyle.GetAreaStyle();
        }

        /// <summary>
        /// Mirror of GetHighColorStyle with LowColor as the region colour and the same fixed
        /// values.
        /// </summary>
        public AreaStyle GetLowColorStyle()
        {
            LegacyStyleRegion legacyStyle = new LegacyStyleRegion();

            legacyStyle.RegionBackColor = 16777215;
            legacyStyle.RegionBorderStyle = 2;
            legacyStyle.RegionBorderWidth = 1;
            legacyStyle.RegionColor = this.LowColor;
            legacyStyle.RegionBorderColor = 0;
            legacyStyle.RegionBorderWidthUnit = 0;
            legacyStyle.RegionPattern = 2;
            legacyStyle.RegionTransparent = false;


            return legacyStyle.GetAreaStyle();
        }

        public void DebugSettings()
        {

            // Nothing is printed, not even the nested custom ranges, unless SettingsName holds
            // text.
            if (string.IsNullOrEmpty(SettingsName))
                return;

            // Debug Settings
            Console.WriteLine("");
            Console.WriteLine(">>>>> ThemeSettingRanged Settings <<<<<");
            Console.WriteLine(SettingsName);

            Console.WriteLine("RangeDistMethod=" + this.RangeDistMethod.ToString());
            Console.WriteLine("RoundBy=" + this.RoundBy.ToString());
            Console.WriteLine("TotalRanges=" + this.TotalRanges.ToString());

            Console.WriteLine("SpreadByColor=" + this.SpreadByColor.ToString());
            Console.WriteLine("HighColor=" + this.HighColor.ToString());
            Console.WriteLine("LowColor=" + this.LowColor.ToString());

            Console.WriteLine("AllowEmptyRange=" + this.AllowEmptyRange.ToString());

            Console.WriteLine("OtherStyleOverride=" + this.OtherStyleOverride.ToString());
            Console.WriteLine("TotalCustomItems=" + this.TotalCustomItems.ToString());

            // Each custom range prints its own settings after the ranged settings, in list order.
            foreach (LegacyCustomRange customRange in this.CustomRangeItems)
            {
                customRange.DebugSettings();
            }

        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region WizFilterValues

    /// <summary>
    /// Values collected by a filter wizard, stored as strings and flags, plus a list of filter
    /// states that can be printed with them.
    /// </summary>
    public class LegacyWizFilterValue : IDisposable
    {
        private bool disposed = false;

        /// <summary>
        /// Public field filled with an empty list by the constructor; DebugSettings loops over it,
        /// so it must stay non-null.
        /// </summary>
        public List<LegacyFilterState> FilterStates;

        public string SettingsName { get; set; }

        public string LoanFilter { get; set; }
        public string SAAFilter { get; set; }
        public bool SAAIncluded { get; set; }
        public string GeoFilter { get; set; }
        public string InstitutionFilter { get; set; }
        public string FilterState { get; set; }

        
        public LegacyWizFilterValue()
        {
            this.FilterStates = new List<LegacyFilterState>();
        }

        public void DebugSettings()
        {


            if (string.IsNullOrEmpty(SettingsName))
                return;

            // Debug Settings
            Console.WriteLine("");
            Console.WriteLine(">>>>> WizFilterValue Settings <<<<<");
            Console.WriteLine(SettingsName);

            // The filter strings may be null; concatenating a null string simply prints the label
            // with nothing after it.
            Console.WriteLine("LoanFilter=" + this.LoanFilter);
            Console.WriteLine("SAAFilter=" + this.SAAFilter);
            Console.WriteLine("SAAIncluded=" + this.SAAIncluded.ToString());
            Console.WriteLine("GeoFilter=" + this.GeoFilter);
            Console.WriteLine("InstitutionFilter=" + this.InstitutionFilter);
            Console.WriteLine("FilterState=" + this.FilterState);

            // Each stored filter state prints its own settings after the wizard values, in list
            // order.
            foreach (LegacyFilterState lfs in this.FilterStates)
            {
                lfs.DebugSettings();
            }
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }
    #endregion

    /*
     * New Classes
     * 
     * */

    
    #region RulerView

   
    public class RulerView : IDisposable
    {
        /// <summary>
        /// Tracks a ruler measurement: Distance holds the current segment, Total the running sum,
        /// and StartPoint the point the measurement starts from.
        /// </summary>
        private bool disposed = false;

        public MapInfo.Geometry.Point StartPoint { get; set; }
        public double Distance { get; set; }
        public double Total { get; set; }
        public string DistanceLabel { get; set; }

        /// <summary>
        /// Clears the start point and both distances to start a new measurement; DistanceLabel is
        /// left as it was.
        /// </summary>
        public void Reset()
        {
            this.StartPoint = null;
            this.Distance = 0d;
            this.Total = 0d;
        }

        /// <summary>
        /// Adds the current Distance to Total, e.g. Total 2.5 and Distance 1.5 give 4.0; calling it
        /// twice without a new Distance counts that segment twice.
        /// </summary>
        public void UpdateTotal()
        {
            this.Total += this.Distance;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    /*
     * Saved Maps - MapInfo Classes
     * */

    
    #region Saved Map Calloutline

   
    public class SavedMapCalloutLine : IDisposable
    {
        /// <summary>
        /// Snapshot of a label's callout line type and use flag.
        /// </summary>
        private bool disposed = false;

        // Properties

        public MapInfo.Text.CalloutLineType Type { get; set; }

        public bool Use { get; set; }

        // Constructors

        public SavedMapCalloutLine() { }

        /// <summary>
        /// Copies both values from a live callout line; calloutLine must not be null.
        /// </summary>
        public SavedMapCalloutLine(MapInfo.Text.ICalloutLine calloutLine)
        {
            this.Type = calloutLine.Type;
            this.Use = calloutLine.Use;
        }

        // Methods

        public void SetCalloutLine(ref LabelSource labelSource)
        {
            // Writes the stored values into the label source's default callout line, replacing
            // what is there.
            labelSource.DefaultLabelProperties.CalloutLine.Type = this.Type;
            labelSource.DefaultLabelProperties.CalloutLine.Use = this.Use;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Information

    
    /// <summary>
    /// Plain record of a map view: zoom, centre latitude and longitude, and whether and where the
    /// legend and scale bar are shown; it has no methods that read or apply a map.
    /// </summary>
    public class SavedMapInfo : IDisposable
    {
        private bool disposed = false;

        public double Zoom { get; set; }
        public double CenterLat { get; set; }
        public double CenterLon { get; set; }
        public bool ShowLegendOnMap { get; set; }
        public bool ShowScaleBarOnMap { get; set; }
        public int ScaleBarPosX { get; set; }
        public int ScaleBarPosY { get; set; }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Labelproperties

   
    /// <summary>
    /// Snapshot of a label source's default label properties, holding the caption, the text style
    /// in serializable form, and the nested visibility, callout line and layout snapshots.
    /// </summary>
    public class SavedMapLabelProperties : IDisposable
    {
        private bool disposed = false;

        // Properties

        public string Caption { get; set; }

        public SavedMapLabelVisibility Visibility { get; set; }

        public TextStyleSerializable Style { get; set; }

        public SavedMapCalloutLine CalloutLine { get; set; }

        public SavedMapTextLayout Layout { get; set; }

        // Constructors

        public SavedMapLabelProperties()
        {
            // All nested objects are created here so a new instance can be filled and applied
            // without null checks; Caption stays null.
            this.Visibility = new SavedMapLabelVisibility();
            this.Style = new TextStyleSerializable();
            this.CalloutLine = new SavedMapCalloutLine();
            this.Layout = new SavedMapTextLayout();
        }

        public SavedMapLabelProperties(LabelProperties labelProperties)
        {
            this.Caption = labelProperties.Caption;
            // The text style is converted by StyleInfo into a serializable form, and
            // SetLabelProperties converts it back the other way.
            this.Style = StyleInfo.GetTextStyleSerializable(labelProperties.Style);
            this.Visibility = new SavedMapLabelVisibility(labelProperties.Visibility);
            this.CalloutLine = new SavedMapCalloutLine(labelProperties.CalloutLine);
            this.Layout = new SavedMapTextLayout(labelProperties.Layout);
        }

        // Methods

        public void SetLabelProperties(ref LabelSource labelSource)
        {
            // Restores the caption, then visibility, style, callout line and layout, each nested
            // object writing into the same DefaultLabelProperties of the label source.
            labelSource.DefaultLabelProperties.Caption = this.Caption;
            this.Visibility.SetLabelVisibility(ref labelSource);
            labelSource.DefaultLabelProperties.Style = StyleInfo.GetTextStyle(this.Style);
            this.CalloutLine.SetCalloutLine(ref labelSource);
            this.Layout.SetTextLayout(ref labelSource);
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Labelsource

    
    /// <summary>
    /// Snapshot of a map label source: its alias, name, maximum, enabled and visible range state,
    /// and its default label properties.
    /// </summary>
    public class SavedMapLabelSource : IDisposable
    {
        private bool disposed = false;

        // Properties

        public string Alias { get; set; }

        public string Name { get; set; }

        public int Maximum { get; set; }

        public bool Enabled { get; set; }

        public bool VisibleRangeEnabled { get; set; }

        public VisibleRange VisibleRange { get; set; }

        public SavedMapLabelProperties LabelProperties { get; set; }

        // Constructors

        public SavedMapLabelSource()
        {
            // Only LabelProperties is created; VisibleRange and the strings stay at their defaults
            // until set.
            this.LabelProperties = new SavedMapLabelProperties();
        }

        public SavedMapLabelSource(LabelSource labelSource)
        {
            this.Alias = labelSource.Alias;
            this.Name = labelSource.Name;
            this.Maximum = labelSource.Maximum;
            this.Enabled = labelSource.Enabled;
            this.VisibleRangeEnabled = labelSource.VisibleRangeEnabled;
            this.VisibleRange = labelSource.VisibleRange;
            // The label properties are captured in depth through the SavedMapLabelProperties
            // constructor, which in turn copies visibility, callout line and layout.
            this.LabelProperties = new SavedMapLabelProperties(labelSource.DefaultLabelProperties);
        }

        // Methods

        public void SetLabelSource(ref LabelSource labelSource)
        {
            // Writes back the maximum, enabled flag and visible range, then the full label
            // properties tree; Alias and Name are stored but not written back.
            labelSource.Maximum = this.Maximum;
            labelSource.Enabled = this.Enabled;
            labelSource.VisibleRangeEnabled = this.VisibleRangeEnabled;
            labelSource.VisibleRange = this.VisibleRange;
            this.LabelProperties.SetLabelProperties(ref labelSource);
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Labelvisibility-

   
    /// <summary>
    /// Snapshot of a label's visibility rules: duplicates, out-of-view and overlap flags, plus
    /// enabled and visible-range settings.
    /// </summary>
    public class SavedMapLabelVisibility : IDisposable
    {
        private bool disposed = false;

        // Properties

        public bool AllowDuplicates { get; set; }

        public bool AllowOutOfView { get; set; }

        public bool AllowOverlap { get; set; }

        public bool Enabled { get; set; }

        public bool VisibleRangeEnabled { get; set; }

        public VisibleRange VisibleRange { get; set; }

        // Constructors

        public SavedMapLabelVisibility() { }

        public SavedMapLabelVisibility(MapInfo.Mapping.ILabelVisibilityConstraint visibility)
        {
            // Copies each value from the live visibility constraint; visibility must not be null.
            this.AllowDuplicates = visibility.AllowDuplicates;
            this.AllowOutOfView = visibility.AllowOutOfView;
            this.AllowOverlap = visibility.AllowOverlap;
            this.Enabled = visibility.Enabled;
            this.VisibleRangeEnabled = visibility.VisibleRangeEnabled;
            this.VisibleRange = visibility.VisibleRange;

        }

        // Methods

        public void SetLabelVisibility(ref LabelSource labelSource)
        {
            // Writes each stored flag and the visible range into the label source's default
            // visibility, replacing the current values.
            labelSource.DefaultLabelProperties.Visibility.AllowDuplicates = this.AllowDuplicates;
            labelSource.DefaultLabelProperties.Visibility.AllowOutOfView = this.AllowOutOfView;
            labelSource.DefaultLabelProperties.Visibility.AllowOverlap = this.AllowOverlap;
            labelSource.DefaultLabelProperties.Visibility.Enabled = this.Enabled;
            labelSource.DefaultLabelProperties.Visibility.VisibleRangeEnabled = this.VisibleRangeEnabled;
            labelSource.DefaultLabelProperties.Visibility.VisibleRange = this.VisibleRange;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Layer

    
    /// <summary>
    /// Snapshot of one map layer: its name, alias, type, visibility settings and selectable and
    /// editable flags, with slots for a style override and a label source.
    /// </summary>
    public class SavedMapLayer : IDisposable
    {
        private bool disposed = false;

        // Properties

        public string LayerName { get; set; }

        public string LayerAlias { get; set; }

        public LayerType LayerType { get; set; }

        public bool Enabled { get; set; }

        public bool VisibleRangeEnabled { get; set; }

        public VisibleRange VisibleRange { get; set; }

        public SavedMapStyleOverride StyleOverride { get; set; }

        public SavedMapLabelSource LabelSource { get; set; }

        public bool Selectable { get; set; }

        public bool Editable { get; set; }

        // Constructors

        public SavedMapLayer() { }

        /// <summary>
        /// Reads name, alias, type and visibility directly from the layer; StyleOverride and
        /// LabelSource are not filled here.
        /// </summary>
        public SavedMapLayer(IMapLayer lyr)
        {
            this.LayerName = lyr.Name;
            this.LayerAlias = lyr.Alias;
            this.LayerType = lyr.Type; 
            this.Enabled = lyr.Enabled;
            this.VisibleRangeEnabled = lyr.VisibleRangeEnabled;
            this.VisibleRange = lyr.VisibleRange;

            // Both flags start false and are read from the layer only when LayerHelper reports the
            // layer carries that setting, so a layer without it is saved as not selectable or not
            // editable.
            this.Selectable = false;
            if (LayerHelper.HasSelectable(lyr))
                this.Selectable = LayerHelper.GetSelectable(lyr);

            this.Editable = false;
            if (LayerHelper.HasEditable(lyr))
                this.Editable = LayerHelper.GetEditable(lyr);

        }

        // Methods

        public void SetLayerVisibility(IMapLayer lyr)
        {
            // Restores only visibility and the selectable and editable flags; name, alias, type,
            // StyleOverride and LabelSource are not applied by this method.
            lyr.Enabled = this.Enabled;
            lyr.VisibleRangeEnabled = this.VisibleRangeEnabled;
            lyr.VisibleRange = this.VisibleRange;

            // These calls are made without the Has checks used when saving; what happens for a
            // layer without the setting depends on LayerHelper.
            LayerHelper.SetSelectable(lyr, this.Selectable);
            LayerHelper.SetEditable(lyr, this.Editable);

        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Multilinelayout

   
    /// <summary>
    /// Snapshot of the justification and line spacing used for multi-line label text.
    /// </summary>
    public class SavedMapMultiLineLayout : IDisposable
    {
        private bool disposed = false;

        // Properties

        public MapInfo.Text.Justification Justification { get; set; }

        public MapInfo.Text.Spacing Spacing { get; set; }

        // Constructors

        public SavedMapMultiLineLayout() { }

        public SavedMapMultiLineLayout(MapInfo.Text.IMultiLineLayout multiLineLayout)
        {
            // Copies both values from the live multi-line layout; multiLineLayout must not be
            // null.
            this.Justification = multiLineLayout.Justification;
            this.Spacing = multiLineLayout.Spacing;
        }

        // Methods

        public void SetMultiLineLayout(ref LabelSource labelSource)
        {
            // Writes both values into the label source's default layout, under its MultiLine
            // settings.
            labelSource.DefaultLabelProperties.Layout.MultiLine.Justification = this.Justification;
            labelSource.DefaultLabelProperties.Layout.MultiLine.Spacing = this.Spacing;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }
    #endregion

    
    #region Saved Maps

    
    /// <summary>
    /// Plain record identifying a saved map by ID, ParentID, name, UserID and saved-map type; it
    /// holds no map state itself.
    /// </summary>
    public class SavedMaps : IDisposable
    {
        private bool disposed = false;

        public int ID { get; set; }
        public int ParentID { get; set; }
        public string MapName { get; set; }
        public int UserID { get; set; }
        public SavedMapType SavedMapType { get; set; }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Stye Overrides

    
    /// <summary>
    /// Snapshot of a feature override style modifier: alias, enabled and visible range settings,
    /// and its composite style in serializable form.
    /// </summary>
    public class SavedMapStyleOverride : IDisposable
    {
        private bool disposed = false;

        // Properties

        public string Alias { get; set; }

        public bool Enabled { get; set; }

        public bool VisibleRangeEnabled { get; set; }

        public VisibleRange VisibleRange { get; set; }

        public CompositeStyleSerializable CompositeStyle { get; set; }

        // Constructors

        public SavedMapStyleOverride() { }

        public SavedMapStyleOverride(FeatureOverrideStyleModifier fosm)
        {
            this.Alias = fosm.Alias;
            this.Enabled = fosm.Enabled;
            this.VisibleRangeEnabled = fosm.VisibleRangeEnabled;
            this.VisibleRange = fosm.VisibleRange;
            // The composite style is converted by StyleInfo into a serializable form so it can be
            // stored with the other plain values.
            this.CompositeStyle = StyleInfo.GetCompositeStyleSerializable(fosm.Style);
        }

        // Methods

        public FeatureStyleModifier GetFeatureOverrideStyleModifier()
        {
            // Declared as the base FeatureStyleModifier type; it stays null unless a composite
            // style can be rebuilt.
            FeatureStyleModifier fosm = null;
            // Rebuilds the engine style from the stored serializable form through StyleInfo.
            CompositeStyle cStyle = StyleInfo.GetCompositeStyle(this.CompositeStyle);

            // When no style comes back, no modifier is built and the method returns null, so
            // callers must check the result before adding it to a layer.
            if (cStyle != null)
            {
                // A new modifier is built with the stored alias and style, then given the stored
                // enabled and visible range settings.
                fosm = new FeatureOverrideStyleModifier(this.Alias, cStyle);
                fosm.Enabled = this.Enabled;
                fosm.VisibleRangeEnabled = this.VisibleRangeEnabled;
                fosm.VisibleRange = this.VisibleRange;
            }

            return fosm;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }

    #endregion

    
    #region Saved Map Textlayout

   
    /// <summary>
    /// Snapshot of a label's text layout: alignment, angle, offset, relative orientation and the
    /// nested multi-line layout.
    /// </summary>
    public class SavedMapTextLayout : IDisposable
    {
        private bool disposed = false;

        // Properties

        public MapInfo.Text.Alignment Alignment { get; set; }

        public double Angle { get; set; }

        public SavedMapMultiLineLayout MultiLineLayout { get; set; }

        public int Offset { get; set; }

        public MapInfo.Text.RelativeOrientation RelativeOrientation { get; set; }

        public bool UseRelativeOrientation { get; set; }

        // Constructors

        public SavedMapTextLayout()
        {
            // Creating the nested multi-line layout here lets SetTextLayout run on a new instance
            // without a null check.
            this.MultiLineLayout = new SavedMapMultiLineLayout();
        }

        public SavedMapTextLayout(MapInfo.Text.ILayout layout)
        {
            this.Alignment = layout.Alignment;
            this.Angle = layout.Angle;
            // The multi-line part is copied through its own snapshot class rather than stored as
            // the live object.
            this.MultiLineLayout = new SavedMapMultiLineLayout(layout.MultiLine);
            this.Offset = layout.Offset;
            this.RelativeOrientation = layout.RelativeOrientation;
            this.UseRelativeOrientation = layout.UseRelativeOrientation;
        }

        // Methods

        public void SetTextLayout(ref LabelSource labelSource)
        {
            // Writes alignment and angle, has the nested multi-line snapshot write its part, then
            // writes offset and orientation, all into the same DefaultLabelProperties.Layout.
            labelSource.DefaultLabelProperties.Layout.Alignment = this.Alignment;
            labelSource.DefaultLabelProperties.Layout.Angle = this.Angle;
            this.MultiLineLayout.SetMultiLineLayout(ref labelSource);
            labelSource.DefaultLabelProperties.Layout.Offset = this.Offset;
            labelSource.DefaultLabelProperties.Layout.RelativeOrientation = this.RelativeOrientation;
            labelSource.DefaultLabelProperties.Layout.UseRelativeOrientation = this.UseRelativeOrientation;
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }

        #endregion
    }
    #endregion
}
