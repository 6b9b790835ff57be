/*
 * Event arguments holding a single IsShow flag that the raising code passes to its handlers.
 */
using System;

namespace LANVARIO.Map.Manager
{
    #region Event args
    public class ShowGridEventArgs : EventArgs
    {
            public ShowGridEventArgs()
		    {
		    }
            #region Publics

            public Boolean IsShow { get; set; }

            #endregion Publics
    }
#endregion
}
