using System;
using MapInfo.Geometry;
using MapInfo.Mapping;
using MapInfo.Styles;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Holds a map layer's display settings: its identity, whether it is enabled, its visible zoom
    /// range and unit, its style, and its label options.
    /// </summary>
    public class LayerOptions : IDisposable
    {
        private bool disposed = false;

        public string LayerAlias { get; set; }
        public string LayerName { get; set; }

        public bool LayerEnabled { get; set; }

        public bool VisibleRangeEnabled { get; set; }

        public VisibleRange VisibleRange { get; set; }
        public DistanceUnit ZoomDistanceUnit { get; set; }

        public LayerStyleType LayerStyleType { get; set; }
        public Style LayerStyle { get; set; }
        public LabelOption LabelOption { get; set; }
        public LabelSource LabelSource { get; set; }

        /// <summary>
        /// When no unit is given, the zoom distance unit defaults to miles.
        /// </summary>
        public LayerOptions()
            : this(DistanceUnit.Mile)
        {
        }

        public LayerOptions(DistanceUnit zoomDistanceUnit)
        {
            this.VisibleRange = default(VisibleRange);

            this.ZoomDistanceUnit = zoomDistanceUnit;
        }

        /// <summary>
        /// MemberwiseClone makes a shallow copy, so only LayerStyle is cloned again, and style
        /// edits on the copy leave the original alone. Other reference-typed members stay shared,
        /// and a null style stays null.
        /// </summary>
        public LayerOptions Copy()
        {
            LayerOptions copy = (LayerOptions)this.MemberwiseClone();
            copy.LayerStyle = this.LayerStyle == null ? null : (Style)this.LayerStyle.Clone();

            return copy;
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing)
        {
            disposed = true;
        }
    }
}
