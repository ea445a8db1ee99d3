namespace SelviTor.Utilities
{
    /// <summary>
    /// Pairs a display label with a numeric value; ToString returns only the label, so list
    /// controls show the key.
    /// Both members stay changeable after construction, and nothing checks the key for null or
    /// duplicates.
    /// </summary>
    public class ValuePair
    {
        private long _value;
        private string _key;

        public ValuePair(string sKey, long lValue)
        {
            _key = sKey;
            _value = lValue;
        }

        public string Key
        {
            get { return _key; }
            set { _key = value; }
        }

        public long Value
        {
            get { return _value; }
            set { _value = value; }
        }

        /// <summary>
        /// Controls such as a ComboBox call ToString to show each item, so the list shows the key;
        /// a null key shows as empty text.
        /// </summary>
        public override string ToString()
        {
            return _key;
        }
    }
}
