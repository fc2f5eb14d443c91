namespace prileno.vCCCommonLib.Dialogs
{
    /// <summary>
    /// Values are implicit, OKOnly 0 and YesNo 1; adding a member before YesNo changes its number.
    /// </summary>
    public enum Style
    {
        /// <summary>Nur einen oK Button anzeigen </summary>
        OKOnly,
        /// <summary>Ja/Nein Button anzeigen </summary>
        YesNo
    }
}
