// Stand-in for the maker's shared library prileno.WinCommonLibC (the WMI class Win32_DisplayConfiguration); written from the callers in this program.
namespace prileno.WinCommonLibC.MultiMonLib.Wmi
{
    /// <summary>
    /// One graphics card as WMI reports it.
    /// </summary>
    public class Win32_DisplayConfiguration
    {
        public string DeviceName { get; set; }
    }
}
