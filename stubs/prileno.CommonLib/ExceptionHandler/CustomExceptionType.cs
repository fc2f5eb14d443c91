// Stand-in for the maker's shared library prileno.CommonLib (exception kinds); written from the callers in this program.
namespace prileno.CommonLib.ExceptionHandler
{
    /// <summary>
    /// Kind of a custom exception.
    /// </summary>
    public enum CustomExceptionType
    {
        Error
    }
}
