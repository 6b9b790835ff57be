/*
 * Event data for the map control's RefreshFile event, carrying one settable IsOK flag.
 */
using System;

namespace LANVARIO.Map.Controls
{
    public class RefreshedCustomCoordinateListEventArgs : EventArgs
    {
        public RefreshedCustomCoordinateListEventArgs()
        { }

        public Boolean IsOK { get; set; }
    }
}
