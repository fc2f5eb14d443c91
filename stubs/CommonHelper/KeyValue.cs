// Stand-in for the maker's shared library CommonUIHelper (CommonUIHelper.KeyValue): a combo box entry with a number as key.
namespace CommonUIHelper.KeyValue
{
    public class KeyValueIntString
    {
        public int Key;
        public string Value;

        public KeyValueIntString(int key, string value)
        {
            Key = key;
            Value = value;
        }

        public override string ToString()
        {
            return Value;
        }
    }
}
