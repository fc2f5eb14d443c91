namespace PlugInSSHTelnet.Helper
{
    /// <summary>
    /// A PuTTY session in a combo box: shows its text, holds the session name as value.
    /// </summary>
    public class PuttySessionComboItem
    {
        public string Text;
        public string Value;

        public PuttySessionComboItem(string text) : this(text, text)
        {
        }

        public PuttySessionComboItem(string text, string value)
        {
            Text = text;
            Value = value;
        }

        public override string ToString()
        {
            return Text;
        }
    }
}
