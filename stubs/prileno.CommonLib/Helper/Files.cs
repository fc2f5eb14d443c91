// Stand-in for the maker's shared library prileno.CommonLib (file name helpers); written from the callers in this program.
namespace prileno.CommonLib.Helper
{
    public static class Files
    {
        /// <summary>
        /// The folder part of a path, with either kind of separator; empty when there is none.
        /// </summary>
        public static string GetDirectoryFromPath(string path)
        {
            int index = string.IsNullOrEmpty(path) ? -1 : path.LastIndexOfAny(new[] { '\\', '/' });
            return index < 0 ? string.Empty : path.Substring(0, index);
        }
    }
}
