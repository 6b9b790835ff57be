using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace LANVARIO.Map
{
    public partial class MapControl : UserControl
    {
        // help to detect application activated/deactivated event
        // Define delegate to collect event details
        private static WinEventDelegate procDelegate = new WinEventDelegate(WinEventProc);
        /// <summary>
        /// Static, so one value is shared by every MapControl in the process, and it outlives any
        /// single control being disposed. Because the delegate's target WinEventProc is itself
        /// static, this state has to be static too: the callback has no instance to reach. With
        /// several controls on screen, a change made on behalf of one is seen by all the others.
        /// </summary>
        private static String lastActiveApp = "";
        /// <summary>
        /// Static and shared across all instances for the same reason as lastActiveApp. It starts
        /// as false, and nothing shown here sets it before the first event arrives.
        /// </summary>
        private static Boolean lastActive = false;

        #region Class: UdfDefinition

        /// <summary>
        /// User defined feature definition for multiple
        /// </summary>
        public class UdfDefinition
        {
            /// <summary>
            /// Get and Set value for Key
            /// </summary>
            public String key { get; set; }
            /// <summary>
            /// Get and set value for Style Tool Name
            /// </summary>
            public String styleToolName { get; set; }
            /// <summary>
            /// Get and set value for Insert Tool Name
            /// </summary>
            public String insertToolName { get; set; }
        }
        #endregion Class: UdfDefinition

        #region Class: DefaultZoomCenterInfo

        /// <summary>
        /// Default Zoom Center Settings Info
        /// </summary>
        public class DefaultZoomCenterInfo
        {
            /// <summary>
            /// Zoom Level
            /// </summary>
            public double Zoom { get; set; }

            /// <summary>
            /// Zoom Level Longitude
            /// </summary>
            public double Longitude { get; set; }

            /// <summary>
            /// ZoomLevel Latitude
            /// </summary>
            public double Latitude { get; set; }
        }
        #endregion Class: DefaultZoomCenterInfo

        #region Class: DefaultOverlayThemeSettingsInfo

        /// <summary>
        /// Default Settings Info for Overlay Theme
        /// </summary>
        public class DefaultOverlayThemeSettingsInfo
        {
            /// <summary>
            /// Shore Extract Method
            /// </summary>
            public String Method { get; set; }

            /// <summary>
            /// Number Of Ranges
            /// </summary>
            public int NumberOfRanges { get; set; }

            /// <summary>
            /// Allow Empty Ranges
            /// </summary>
            public bool AllowEmptyRanges { get; set; }

            /// <summary>
            /// Round Range Values
            /// </summary>
            public bool RoundRangeValues { get; set; }

            /// <summary>
            /// Round By Value
            /// </summary>
            public double RoundBy { get; set; }
        }
        #endregion Class: DefaultOverlayThemeSettingsInfo

        #region Class: DefaultRangeThemeSettingsInfo

        /// <summary>
        /// Default Settings Info for Range Color Theme
        /// </summary>
        public class DefaultRangeThemeSettingsInfo
        {
            /// <summary>
            /// Shore Extract Method
            /// </summary>
            public String Method { get; set; }

            /// <summary>
            /// Number Of Ranges
            /// </summary>
            public int NumberOfRanges { get; set; }

            /// <summary>
            /// Allow Empty Ranges
            /// </summary>
            public bool AllowEmptyRanges { get; set; }

            /// <summary>
            /// Round Range Values
            /// </summary>
            public bool RoundRangeValues { get; set; }

            /// <summary>
            /// Round By Value
            /// </summary>
            public double RoundBy { get; set; }
        }
        #endregion Class: DefaultRangeThemeSettingsInfo

        #region Class: DefaultRangeThemeColourListInfo

        /// <summary>
        /// Default Colour List Info for Range Color Theme
        /// </summary>
        public class DefaultRangeThemeColourListInfo
        {
            /// <summary>
            /// Background Colour 1
            /// </summary>
            public String FillColor1 { get; set; }

            /// <summary>
            /// Background Colour 2
            /// </summary>
            public String FillColor2 { get; set; }

            /// <summary>
            /// Background Colour 3
            /// </summary>
            public String FillColor3 { get; set; }

            /// <summary>
            /// Background Colour 4
            /// </summary>
            public String FillColor4 { get; set; }

            /// <summary>
            /// Background Colour Other
            /// </summary>
            public String FillColorOther { get; set; }
        }
        #endregion Class: DefaultRangeThemeColourListInfo

        #region Class: DefaultRangeThemeColourStartEndInfo

        /// <summary>
        /// Default Colour End to Start Info for Range Color Theme
        /// </summary>
        public class DefaultRangeThemeColourStartEndInfo
        {
            /// <summary>
            /// Background Colour Start
            /// </summary>
            public String FillColorStart { get; set; }

            /// <summary>
            /// Background Colour End
            /// </summary>
            public String FillColorEnd { get; set; }
        }
        #endregion Class: DefaultRangeThemeColourStartEndInfo

        #region Class: DefaultOverlayThemeFillStyleListInfo

        /// <summary>
        /// Default Fill Style List Info for Overlay Theme
        /// </summary>
        public class DefaultOverlayThemeFillStyleListInfo
        {
            /// <summary>
            /// Fill Style 1
            /// </summary>
            public int FillStyle1 { get; set; }

            /// <summary>
            /// Fill Style 2
            /// </summary>
            public int FillStyle2 { get; set; }

            /// <summary>
            /// Fill Style 3
            /// </summary>
            public int FillStyle3 { get; set; }

            /// <summary>
            /// Fill Style 4
            /// </summary>
            public int FillStyle4 { get; set; }

            /// <summary>
            /// Fill Style Other
            /// </summary>
            public int FillStyleOther { get; set; }
        }
        #endregion Class: DefaultOverlayThemeFillStyleListInfo

        #region Class: DefaultOverlayThemeForegroundColourListInfo

        /// <summary>
        /// Default Fill Colour List Info for Overlay Theme
        /// </summary>
        public class DefaultOverlayThemeForegroundColourListInfo
        {
            /// <summary>
            /// Foreground Colour 1
            /// </summary>
            public String FillColor1 { get; set; }

            /// <summary>
            /// Foreground Colour 2
            /// </summary>
            public String FillColor2 { get; set; }

            /// <summary>
            /// Foreground Colour 3
            /// </summary>
            public String FillColor3 { get; set; }

            /// <summary>
            /// Foreground Colour 4
            /// </summary>
            public String FillColor4 { get; set; }

            /// <summary>
            /// Foreground Colour Other
            /// </summary>
            public String FillColorOther { get; set; }
        }
        #endregion Class: DefaultOverlayThemeForegroundColourListInfo

        #region Class: DefaultPieChartColourListInfo

        /// <summary>
        /// Default Colour List Info for Pie Chart Theme
        /// </summary>
        public class DefaultPieChartColourListInfo
        {
            /// <summary>
            /// Background Colour 1
            /// </summary>
            public String FillColor1 { get; set; }

            /// <summary>
            /// Background Colour 2
            /// </summary>
            public String FillColor2 { get; set; }

            /// <summary>
            /// Background Colour 3
            /// </summary>
            public String FillColor3 { get; set; }

            /// <summary>
            /// Background Colour 4
            /// </summary>
            public String FillColor4 { get; set; }

            /// <summary>
            /// Background Colour 5
            /// </summary>
            public String FillColor5 { get; set; }

            /// <summary>
            /// Background Colour 6
            /// </summary>
            public String FillColor6 { get; set; }
        }
        #endregion Class: DefaultPieChartColourListInfo

        #region Class: DefaultPieChartSettingsInfo

        /// <summary>
        /// Default Settings Info for Pie Chart Theme
        /// </summary>
        public class DefaultPieChartSettingsInfo
        {
            /// <summary>
            /// Diameter
            /// </summary>
            public double Diameter { get; set; }

            /// <summary>
            /// Graduated
            /// </summary>
            public bool Graduated { get; set; }

            /// <summary>
            /// Half Pie
            /// </summary>
            public bool HalfPie { get; set; }

            /// <summary>
            /// ReApply Pie On Zoom Change
            /// </summary>
            public bool ReApplyPieOnZoomChange { get; set; }
        }
        #endregion Class: DefaultPieChartSettingsInfo

        #region Class: DefaultDotDensitySettingsInfo

        /// <summary>
        /// Default Settings Info for Dot Density Theme
        /// </summary>
        public class DefaultDotDensitySettingsInfo
        {
            /// <summary>
            /// MaxDots
            /// </summary>
            public int MaxDots { get; set; }

            /// <summary>
            /// Dot Size
            /// </summary>
            public String DotSize { get; set; }

            /// <summary>
            /// Dot Color
            /// </summary>
            public String DotColor { get; set; }
        }
        #endregion Class: DefaultDotDensitySettingsInfo

        #region Class: DefaultOutlineStyleInfo

        /// <summary>
        /// Default Theme Outline Style Info
        /// </summary>
        public class DefaultOutlineStyleInfo
        {
            /// <summary>
            /// Line Width
            /// </summary>
            public double LineWidth { get; set; }

            /// <summary>
            /// Line Colour
            /// </summary>
            public String LineColor { get; set; }

            /// <summary>
            /// Line Style
            /// </summary>
            public int LineStyle { get; set; }

            /// <summary>
            /// Fill Colour
            /// </summary>
            public String FillColor { get; set; }

            /// <summary>
            /// Fill Style
            /// </summary>
            public int FillStyle { get; set; }

            /// <summary>
            /// Transparency
            /// </summary>
            public double Transparency { get; set; }

        }
        #endregion Class: DefaultOutlineStyleInfo

        #region Class: DefaultUserDefinedFeaturesStyleInfo

        /// <summary>
        /// Default User Defined Features Style Info
        /// </summary>
        public class DefaultUserDefinedFeaturesStyleInfo
        {
            /// <summary>
            /// Text Font Name
            /// </summary>
            public String TextFontName { get; set; }

            /// <summary>
            /// Text Font Style
            /// </summary>
            public String TextFontStyle { get; set; }

            /// <summary>
            /// Text Font Size
            /// </summary>
            public double TextFontSize { get; set; }

            /// <summary>
            /// Text Font Foreground Color
            /// </summary>
            public String TextFontForeColor { get; set; }

            /// <summary>
            /// Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Font Code
            /// </summary>
            public int FontCode { get; set; }

            /// <summary>
            /// Font Size
            /// </summary>
            public double FontSize { get; set; }

            /// <summary>
            /// Font Foreground Colour
            /// </summary>
            public String FontForeColor { get; set; }

            /// <summary>
            /// Line Width
            /// </summary>
            public double LineWidth { get; set; }

            /// <summary>
            /// Line Colour
            /// </summary>
            public String LineColor { get; set; }

            /// <summary>
            /// Line Style
            /// </summary>
            public int LineStyle { get; set; }

            /// <summary>
            /// Fill Colour
            /// </summary>
            public String FillColor { get; set; }

            /// <summary>
            /// Fill Style
            /// </summary>
            public int FillStyle { get; set; }
        }
        #endregion Class: DefaultUserDefinedFeaturesStyleInfo

        #region Class: DefaultPrintLayoutSettingsInfo

        /// <summary>
        /// Default Print Layout Settings Info
        /// </summary>
        public class DefaultPrintLayoutSettingsInfo
        {
            /// <summary>
            /// Print Layout Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Print Layout Font Style
            /// </summary>
            public String FontStyle { get; set; }

            /// <summary>
            /// Print Layout Font Size
            /// </summary>
            public String FontSize { get; set; }

            /// <summary>
            /// Print Layout Font Foreground Color
            /// </summary>
            public String FontForeColor { get; set; }

            /// <summary>
            /// Print Layout Orientation
            /// </summary>
            public String PrintSetupOrientation { get; set; }

            /// <summary>
            /// Printer Setup Paper
            /// </summary>
            public String PrintSetupPaper { get; set; }
        }
        #endregion Class: DefaultPrintLayoutSettingsInfo

        #region Class: DefaultDataLabelSettingsInfo

        /// <summary>
        /// Default Data Label Settings Info
        /// </summary>
        public class DefaultDataLabelSettingsInfo
        {
            /// <summary>
            /// Data Label Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Data Label Font Style
            /// </summary>
            public String FontStyle { get; set; }

            /// <summary>
            /// Data Label Font Size
            /// </summary>
            public double FontSize { get; set; }

            /// <summary>
            /// Data Label Font Foreground Color
            /// </summary>
            public String FontForeColor { get; set; }

            /// <summary>
            /// Data Label Background
            /// </summary>
            public String BackGround { get; set; }

            /// <summary>
            /// Data Label Font Background Color
            /// </summary>
            public String BackColor { get; set; }

            /// <summary>
            /// Data Label Text Effect Bold
            /// </summary>
            public bool TextEffectBold { get; set; }

            /// <summary>
            /// Data Label Text Effect Underline
            /// </summary>
            public bool TextEffectUnderline { get; set; }

            /// <summary>
            /// Data Label Text Effect Shadow
            /// </summary>
            public bool TextEffectShadow { get; set; }

            /// <summary>
            /// Data Label Text Effect Italic
            /// </summary>
            public bool TextEffectItalic { get; set; }

            /// <summary>
            /// Data Label Text Effect Allcaps
            /// </summary>
            public bool TextEffectAllCaps { get; set; }

            /// <summary>
            /// Data Label Text Effect Expand
            /// </summary>
            public bool TextEffectExpand { get; set; }

            /// <summary>
            /// Data Label Background Transparency
            /// </summary>
            public double Transparency { get; set; }

            /// <summary>
            /// Display Values Only
            /// </summary>
            public bool DisplayValuesOnly { get; set; }

            /// <summary>
            /// Data Label Back Transparency
            /// </summary>
            public double BackTransparency { get; set; }
        }
        #endregion Class: DefaultDataLabelSettingsInfo

        #region Class: DefaultBranchLocationMappingBufferStyleInfo

        /// <summary>
        /// Default branch location mapping theme buffer area style info
        /// </summary>
        public class DefaultBranchLocationMappingBufferStyleInfo
        {
            /// <summary>
            /// Line Width
            /// </summary>
            public double LineWidth { get; set; }

            /// <summary>
            /// Line Colour
            /// </summary>
            public String LineColor { get; set; }

            /// <summary>
            /// Line Style
            /// </summary>
            public int LineStyle { get; set; }

            /// <summary>
            /// Fill Colour
            /// </summary>
            public String FillColor { get; set; }

            /// <summary>
            /// Fill Style
            /// </summary>
            public int FillStyle { get; set; }

            /// <summary>
            /// Transparency
            /// </summary>
            public double Transparency { get; set; }

        }
        #endregion Class: DefaultBranchLocationMappingBufferStyleInfo

        #region Class: DefaultBranchLocationMappingBankStyleInfo

        /// <summary>
        /// Default branch location mapping theme bank center style info
        /// </summary>
        public class DefaultBranchLocationMappingBankStyleInfo
        {
            /// <summary>
            /// Symbol Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Symbol Font Code
            /// </summary>
            public String FontCode { get; set; }

            /// <summary>
            /// Symbol Font Size
            /// </summary>
            public String FontSize { get; set; }

            /// <summary>
            /// Symbol Font Foreground Color
            /// </summary>
            public String FontForeColor { get; set; }
        }

        #endregion Class: DefaultBranchLocationMappingBankStyleInfo

        #region Class: DefaultGridBorderStyleInfo

        /// <summary>
        /// Default grid border style info
        /// </summary>
        public class DefaultGridBorderStyleInfo
        {
            /// <summary>
            /// Line Width
            /// </summary>
            public double LineWidth { get; set; }

            /// <summary>
            /// Line Colour
            /// </summary>
            public String LineColor { get; set; }

            /// <summary>
            /// Line Style
            /// </summary>
            public int LineStyle { get; set; }

            /// <summary>
            /// Fill Colour
            /// </summary>
            public String FillColor { get; set; }

            /// <summary>
            /// Fill Style
            /// </summary>
            public int FillStyle { get; set; }

            /// <summary>
            /// Transparency
            /// </summary>
            public double Transparency { get; set; }

            /// <summary> 
            /// Line Width Unit Type 
            /// </summary>
            public int LineWidthUnitType { get; set; }

        }
        #endregion Class: DefaultGridBorderStyleInfo

        #region Class: DefaultTimeScaleMappingSymbolStyleInfo

        /// <summary>
        /// Default time scale mapping symbol style info.
        /// </summary>
        public class DefaultTimeScaleMappingSymbolStyleInfo
        {
            /// <summary>
            /// Symbol Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Symbol Font Code
            /// </summary>
            public String FontCode { get; set; }

            /// <summary>
            /// Symbol Font Size
            /// </summary>
            public String FontSize { get; set; }

            /// <summary>
            /// Symbol Font Foreground Color
            /// </summary>
            public String FontForeColor { get; set; }
        }

        #endregion Class: DefaultTimeScaleMappingSymbolStyleInfo

        #region Class: DefaultCustCoordSymbolStyleInfo

        /// <summary>
        /// Symbol Style Info for Customer Coordinates Mapping.
        /// </summary>
        public class DefaultCustCoordSymbolStyleInfo
        {
            /// <summary>
            /// Symbol Font Name
            /// </summary>
            public String FontName { get; set; }

            /// <summary>
            /// Symbol Font Code
            /// </summary>
            public String FontCode { get; set; }

            /// <summary>
            /// Symbol Font Size
            /// </summary>
            public String FontSize { get; set; }

            /// <summary>
            /// Symbol Font Foreground Color
            /// </summary>
            public String FontForeColor { get; set; }

            /// <summary>
            /// Marker Symbol Transparency
            /// </summary>
            public double Transparency { get; set; }
        }

        #endregion Class: DefaultCustCoordSymbolStyleInfo

        #region Delegates

        /// <summary>
        /// Legend Callback for Invocation Required
        /// </summary>
        private delegate void RefrashLegendControl();


        /// <summary>
        /// Status Text Callback for Invocation Required
        /// </summary>
        /// <param name="text">Text</param>
        private delegate void SetTextCallback(string text);
        #endregion Delegates

        #region WinEventDelegate
        /// <summary>
        /// Its signature follows the native WINEVENTPROC callback, so the parameter types and their
        /// order must stay as they are or the marshalled arguments will be read wrongly. idObject
        /// and idChild stay signed because the native object and child identifiers can be negative.
        /// dwmsEventTime is a millisecond tick value, not a date. Any delegate of this type handed
        /// to native code must stay reachable for as long as the native side may call it. That is
        /// why procDelegate is kept in a static field, not created inline: a delegate that has been
        /// garbage collected leaves the native function pointer dangling, and the next event would
        /// call into freed code.
        /// </summary>
        private delegate void WinEventDelegate(IntPtr hWinEventHook, uint eventType, IntPtr hwnd, int idObject, int idChild, uint dwEventThread, uint dwmsEventTime);
        #endregion WinEventDelegate

        #region NativeMessage

        /// <summary>
        /// The fields follow the native MSG structure in type and order: window handle, message id,
        /// wParam, lParam, time and cursor point. A struct defaults to sequential layout, so this
        /// shape only matches MSG while the field order is kept; reordering, inserting or retyping
        /// a field shifts every later offset if the struct is passed to native code. wParam and
        /// lParam are IntPtr so they are 4 bytes in a 32-bit process and 8 bytes in a 64-bit one,
        /// as in the native definition. System.Drawing.Point is two 32-bit ints, the same layout as
        /// the native POINT used for p.
        /// </summary>
        public struct NativeMessage
        {
            /// <summary>
            /// Handle
            /// </summary>
            public IntPtr handle;
            /// <summary>
            /// Message
            /// </summary>
            public uint msg;
            /// <summary>
            /// wParam
            /// </summary>
            public IntPtr wParam;
            /// <summary>
            /// lParam
            /// </summary>
            public IntPtr lParam;
            /// <summary>
            /// time
            /// </summary>
            public uint time;
            /// <summary>
            /// p
            /// </summary>
            public System.Drawing.Point p;
        }
        #endregion NativeMessage
    }
}
