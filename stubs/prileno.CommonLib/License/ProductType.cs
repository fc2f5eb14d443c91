// Stand-in for the maker's shared library prileno.CommonLib (licence types); written from the callers in this program.
namespace prileno.CommonLib.License
{
    /// <summary>
    /// Kind of product a licence is issued for. The callers compare with every member by name.
    /// </summary>
    public enum ProductType
    {
        c,
        Enterprise,
        Freeware,
        True4Eyes,
        M,
        vRDFree
    }
}
