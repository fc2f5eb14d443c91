// Stand-in for the maker's shared library prileno.CommonLib (directory search scope); written from the callers in this program.
namespace prileno.CommonLib.Provider.Directory
{
    public enum DirSearchType
    {
        /// <summary>only the base object</summary>
        Base,
        /// <summary>the direct children of the base object</summary>
        OneLevel,
        /// <summary>the base object and everything below it</summary>
        SubTree
    }
}
