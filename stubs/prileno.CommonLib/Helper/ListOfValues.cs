// Stand-in for the maker's shared library prileno.CommonLib (list entry for combo boxes and menus); written from the callers in this program.
using System;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// An id with a text and up to two extra strings and an extra object. Lists of it sort by id.
    /// </summary>
    public class ListOfValues : IComparable<ListOfValues>
    {
        public ListOfValues(int id, string text)
            : this(id, text, string.Empty, string.Empty)
        {
        }

        public ListOfValues(int id, string text, string extension)
            : this(id, text, extension, string.Empty)
        {
        }

        public ListOfValues(int id, string text, string extension, string extension2)
        {
            Id = id;
            Text = text;
            Extension = extension;
            Extension2 = extension2;
        }

        public int Id { get; set; }

        public string Text { get; set; }

        public string Extension { get; set; }

        public string Extension2 { get; set; }

        public object ExtensionObject { get; set; }

        public int CompareTo(ListOfValues other)
        {
            return Id.CompareTo(other.Id);
        }

        public override string ToString()
        {
            return Text;
        }
    }
}
