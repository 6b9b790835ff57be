using System.Collections.Generic;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Settings class which gets mapped to the <see cref="MapInfo.Mapping.LegendFrame"/> signaling that it is in some form of "layered" activity.
    /// Ability to "add" to a legend or multiple, persist and restore such settings via XML based serialization capabilities.
    /// </summary>
    public class LegendsFrameThemeSettings
    {
        /// <summary>
        /// legend frame title
        /// </summary>
        public string Title { get; set; }
        /// <summary>
        /// style of title
        /// </summary>
        public MapInfo.Styles.Font TitleStyle { get; set; }

        /// <summary>
        /// The sub title.
        /// </summary>
        public string SubTitle { get; set; }
        /// <summary>
        /// style of sub title
        /// </summary>
        public MapInfo.Styles.Font SubTitleStyle { get; set; }
        /// <summary>
        /// RowTextStyle
        /// </summary>
        public MapInfo.Styles.Font RowTextStyle { get; set; }

        /// <summary>
        /// sort decending
        /// </summary>
        public bool Assending { get; set; }
        /// <summary>
        /// separator for min value to max value
        /// </summary>
        public string RangeLabel { get; set; }

        /// <summary>
        /// Show the range label
        /// </summary>
        public bool ShowRangeLabel { get; set; }

        /// <summary>
        /// replace 'All Other' with NO DATA
        /// </summary>
        public bool ShowLegendLabelString { get; set; }
        /// <summary>
        /// style of border
        /// </summary>
        public MapInfo.Mapping.Legends.LegendFrameBorder Border { get; set; }
        /// <summary>
        /// BorderStyle
        /// </summary>
        public MapInfo.Styles.BaseLineStyle BorderStyle { get; set; }
        /// <summary>
        /// bin string list
        /// </summary>
        public List<string> Bin { get; set; }
        /// <summary>
        /// bin visibility list
        /// </summary>
        public List<bool> BinVisible { get; set; }
        /// <summary>
        /// find order editable
        /// </summary>
        public bool LabelEdit { get; set; }
        /// <summary>
        /// Show Ranges with 0 items
        /// </summary>
        public bool ShowEmptyRanges { get; set; }
        /// <summary>
        /// Show count for ranges
        /// </summary>
        public bool ShowRangeCount { get; set; }
        /// <summary>
        /// Show Display Border
        /// </summary>
        public bool ShowDisplayBorder { get; set; }
        /// <summary>
        /// TitleTextStyle
        /// </summary>
        public MapInfo.Styles.TextStyle TitleTextStyle { get; set; }
        /// <summary>
        /// SubTitleTextStyle
        /// </summary>
        public MapInfo.Styles.TextStyle SubTitleTextStyle { get; set; }
        /// <summary>
        /// DisplayBorderTextStyle
        /// </summary>
        public MapInfo.Styles.BaseLineStyle DisplayBorderTextStyle { get; set; }
        /// <summary>
        /// RangeLabelTextStyle
        /// </summary>
        public MapInfo.Styles.TextStyle RangeLabelTextStyle { get; set; }

        /// <summary>
        /// Use as a templating setting, aka: StoreAs
        /// </summary>
        public bool UseAsTemplate { get; set; }
    }
}
