namespace prileno.vCCAPI.Common
{
    /// <summary>
    /// Writes the extensions of data items.
    /// </summary>
    public interface IDataItemExtensions
    {
        /// <summary>
        /// Sets the values of an extension of a data item.
        /// </summary>
        /// <param name="dataItemId">id of the data item</param>
        /// <param name="extensionId">id of the extension</param>
        /// <param name="values">the values of the extension</param>
        void SetDataItemExtensions(int dataItemId, int extensionId, string[] values);
    }
}
