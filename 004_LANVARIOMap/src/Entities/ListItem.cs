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

        /// <summary>
        /// An item equals another with its ID, or the value its ID names: the code selects a combo box item by its
        /// value (SelectedItem = LabelOption.None).
        /// </summary>
        public override bool Equals(object obj)
        {
            ListItem item = obj as ListItem;
            return item != null ? item.ID == ID : obj != null && obj.ToString() == ID;
        }

        public override int GetHashCode()
        {
            return ID == null ? 0 : ID.GetHashCode();
        }
    }
}
