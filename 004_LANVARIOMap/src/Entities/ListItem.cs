namespace LANVARIO.Map.Entities
{
    /// <summary>
    /// Combo box item: ID is the value, the text is what the box shows.
    /// </summary>
    public class ListItem
    {
        private readonly string _text;

        public ListItem(string id, string text)
        {
            ID = id;
            _text = text;
        }

        public string ID { get; private set; }

        public override string ToString()
        {
            return _text;
        }
    }
}
