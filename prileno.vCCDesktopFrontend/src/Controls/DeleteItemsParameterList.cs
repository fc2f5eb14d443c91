using System.Collections.Generic;
using System.Globalization;

namespace prileno.vCCDesktopFrontend.Controls
{
    /// <summary>
    /// The input of the delete worker: the items to delete with their options, and the culture
    /// of the UI thread for the progress texts.
    /// </summary>
    internal class DeleteItemsParameterList
    {
        private List<DeleteItemsParameter> m_List = new List<DeleteItemsParameter>();

        public List<DeleteItemsParameter> List
        {
            get { return m_List; }
        }

        public CultureInfo CurrentUICulture { get; set; }
    }
}
