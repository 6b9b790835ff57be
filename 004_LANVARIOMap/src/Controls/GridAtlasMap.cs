/*
 * Two enums choosing between printing and exporting a grid atlas or a time scale map.
 */
namespace LANVARIO.Map.Controls
{
    public enum PrintExportGridAtlasType 
    {
        Print,
        Export
    }

    public enum PrintExportTimeScaleType
    {
        Print,
        Export
    }
}
