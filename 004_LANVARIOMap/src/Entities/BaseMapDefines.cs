using System;

namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Defines Legacy map's Feature Type
    /// </summary>
    public enum LegacyFeatureType
    {
        /// <summary>
        /// regions
        /// </summary>
        Region,
        /// <summary>
        /// lines
        /// </summary>
        Line,
        /// <summary>
        /// symbols
        /// </summary>
        Symbol,
        /// <summary>
        /// mixed style
        /// </summary>
        Mixed,
        /// <summary>
        /// unknown
        /// </summary>
        Unknown,
        /// <summary>
        /// text feature
        /// </summary>
        Text,
        /// <summary>
        /// null feature style
        /// </summary>
        Null
    }

    /// <summary>
    /// Font symbols come from a TrueType font, Bitmap ones keep a fixed size, and Vector ones can
    /// be resized.
    /// </summary>
    public enum LegacySymbolType
    {
        /// <summary>
        /// true type font symbol
        /// </summary>
        Font,
        /// <summary>
        /// bitmap (non-resizable) symbol
        /// </summary>
        Bitmap,
        /// <summary>
        /// resizable, vector symbol
        /// </summary>
        Vector
    }

    /// <summary>
    /// Defines the Legacy map's Layout Type
    /// </summary>
    public enum LegacyLayoutType
    {
        /// <summary>
        /// Each member names one block that a print layout can place; the first three are legends.
        /// </summary>
        LayerLegend,
        ThemeLegend,
        BranchLegend,
        Map,
        Title
    }

    /// <summary>
    /// Portrait is 1 and Landscape is 2, so there is no zero member and
    /// default(LegacyLayoutPrinterOrientation) matches neither name.
    /// </summary>
    public enum LegacyLayoutPrinterOrientation
    {
        /// <summary>
        /// These values are explicit, so they must stay fixed wherever they are stored.
        /// </summary>
        Portrait = 1,
        Landscape = 2,
    }
}
