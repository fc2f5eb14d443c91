namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Zero, TabView, is the default value of a field of this type.
    /// </summary>
    public enum DetailFormViewTypes
    {
        TabView = 0,
        DocumentView = 1,
    }
}
