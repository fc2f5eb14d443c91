// Stand-in for the maker's shared library prileno.WinCommonLib (network isolation kinds of virtual networks); written from the callers in this program.
namespace prileno.WinCommonLib.Networking
{
    public enum NetworkIsolationTypes
    {
        Unspecified,
        None,
        Disabled,
        Enabled,
        SystemDefined,
        External,
        VmNetwork,
        HyperVNetwork,
        LogicalNetwork,
        LogicalNetworkVLans,
        SubnetVLans,
        SubnetPrivateVLans
    }
}
