namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Buttonart in der Toolbar oder für die Menü-Button
    /// </summary>
    public enum ToolbarButtonType
    {
        /// <summary>
        /// Einfacher Button
        /// </summary>
        Button = 0,

        /// <summary>
        /// Button mit Popup-Menü
        /// </summary>
        DropDownButton = 1,

        /// <summary>
        /// Button mit Ja/Nein-Funktion
        /// </summary>
        CheckButton = 2
    }
}
