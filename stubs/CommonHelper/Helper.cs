// Stand-in for the maker's shared library CommonHelper (CommonHelper.Helper.Helper): string helpers.
using System.Collections.Specialized;

namespace CommonHelper.Helper
{
    public static class Helper
    {
        /// <summary>
        /// Returns a copy of the collection in upper case.
        /// </summary>
        public static StringCollection StringCollectionToUpper(StringCollection values)
        {
            var result = new StringCollection();
            foreach (string value in values)
                result.Add(value.ToUpperInvariant());
            return result;
        }
    }
}
