/*
 * Six event delegate types for map controls, all with the sender-plus-arguments shape; the click
 * and double-click ones carry ItemClickEventArgs, the rest plain EventArgs.
 */
using System;

namespace LANVARIO.Map.Controls
{
    public delegate void ApplyEventHandler(object sender, EventArgs e);

    public delegate void ClearEventHandler(object sender, EventArgs e);

    public delegate void CloseEventHandler(object sender, EventArgs e);

    public delegate void OnClick(object sender, ItemClickEventArgs e);

    public delegate void OnDblClick(object sender, ItemClickEventArgs e);

    public delegate void TractCheckedDelegate(object sender, EventArgs e);
}
