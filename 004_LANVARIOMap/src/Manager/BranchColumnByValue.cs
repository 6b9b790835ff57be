/*
 * Plain pair of an integer DISPLAY and a string VALUE, with no logic.
 */
namespace LANVARIO.Map.Manager
{
    public class BranchColumnByValue
    {
        public int DISPLAY { get; set; }
        public string VALUE { get; set; }
    }
}
