/*
 * Win32 interop definitions: mouse window-message codes, a tree line-style enum, and structs laid
 * out like RECT, CHARRANGE and FORMATRANGE, the rich-edit layout for rendering a character range
 * into a device context.
 */
using System;

namespace LANVARIO.Map.Controls
{
    internal enum Msg
    {
        WM_MOUSEMOVE = 0x0200,
        WM_MOUSELEAVE = 0x02A3,
        WM_NCMOUSELEAVE = 0x02A2
    }

    internal enum NodeLineType
    {
        None,
        Straight,
        WithChildren
    }

    public struct STRUCT_RECT
    {
        public int left;
        public int top;
        public int right;
        public int bottom;
    }

    public struct STRUCT_CHARRANGE
    {
        /// <summary>
        /// Under the Win32 convention, a cpMax of -1 means up to the end of the text.
        /// </summary>
        public int cpMin;
        public int cpMax;
    }

    public struct STRUCT_FORMATRANGE
    {
        public IntPtr hdc;
        public IntPtr hdcTarget;
        public STRUCT_RECT rc;
        public STRUCT_RECT rcPage;
        public STRUCT_CHARRANGE chrg;
    }
}
