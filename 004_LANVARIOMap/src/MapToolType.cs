/*
 * Three map tool states: Default, Active and NonActive, with Default as zero.
 */
namespace LANVARIO.Map
{
    public enum MapToolType
    {
        Default,
        Active,
        NonActive
    }
}
