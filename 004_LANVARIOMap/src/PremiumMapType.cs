/*
 * Lists the four premium map kinds: branch, grid atlas, time interval and assessment area.
 */
namespace LANVARIO.Map
{
    public enum PremiumMapType
    {
        Branch,
        GridAtlas,
        TimeInterval,
        AssesmentArea
    }
}
