using System.Collections.Generic;
using LANVARIO.Map.Manager;
using MapInfo.Mapping.Thematics;
using MapInfo.Styles;

namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The modify-theme dialog of the thematic overlay. The overlay is a ranged theme too, so
    /// the dialog is the ranged one under the overlay's names.
    /// </summary>
    public class ModifyOverlayTheme : ModifyRangedTheme
    {
        public ModifyOverlayTheme(MapControl mapControl, RangedTheme theme)
            : base(mapControl, theme)
        {
            this.Text = "Modify Thematic Overlay";
        }

        protected override string FrameName
        {
            get { return "OverlayTheme"; }
        }

        protected override List<CompositeStyle> BatchPrintBinStyles
        {
            get { return ThemeManager.Instance._pmmAABatchPrintOverlayBinStyle; }
            set { ThemeManager.Instance._pmmAABatchPrintOverlayBinStyle = value; }
        }

        /// <summary>
        /// The overlay theme the dialog modifies.
        /// </summary>
        public RangedTheme overlayTheme
        {
            get { return rangedTheme; }
        }

        /// <summary>
        /// The legend frame settings of the overlay.
        /// </summary>
        public LegendsFrameThemeSettings OverlayThemeFrame
        {
            get { return RangeThemeFrame; }
            set { RangeThemeFrame = value; }
        }
    }
}
