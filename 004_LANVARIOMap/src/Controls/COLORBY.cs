namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// Item of the branch mapping "color by" and "label by" lists: DISPLAY is the text shown,
    /// VALUE the database column it stands for.
    /// </summary>
    public class COLORBY
    {
        public string DISPLAY { get; set; }

        public string VALUE { get; set; }
    }
}
