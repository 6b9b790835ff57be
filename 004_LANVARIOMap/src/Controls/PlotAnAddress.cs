namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// The map control's plot-an-address helper. MapControl creates one for itself; the address
    /// dialog belongs to the host, which answers MapControl.PlotAnAddress, and the point is then
    /// drawn by MapControl.PlotAddress.
    /// </summary>
    public class PlotAnAddress
    {
        private readonly MapControl _mapControl;

        public PlotAnAddress(MapControl mapControl)
        {
            _mapControl = mapControl;
        }
    }
}
