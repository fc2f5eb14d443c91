namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// The properties of an external application, on its one page.
    /// </summary>
    public class ExtAppPropertiesControl : ExtAppProperties.General
    {
        /// <summary>
        /// The folder the application is created in.
        /// </summary>
        public int ParentFolderId { get; set; }
    }
}
