/*
 * PowerShell-facing copy of a stored item, filled by TransformPSObjects.GetRDBaseItem and accepted
 * by the item cmdlets as pipeline input for parent and update parameters. Each property is a plain
 * get/set over a private field with a default: empty GUIDs and strings, Sort true, Sequence 0,
 * Private false. ItemType is read-only and derived from ItemTypeId.
 */
using System;
using CloudAdminAPI;

namespace CloudAdminPSModule.PSDataObjects
{
    /// <summary>
    /// Base item (c.f. BaseItem from CloudAdminAPI.DataObjects).
    /// </summary>
	public class RDBaseItem
	{
		#region Public variables

		/// <summary>
        /// Base item ID.
        /// </summary>
        public Guid ItemId
        {
            get { return m_ItemId; }
            set { m_ItemId = value; }
        }
        private Guid m_ItemId = Guid.Empty;

        /// <summary>
        /// Base item parent ID.
        /// </summary>
        public Guid ParentItemId
        {
            get { return m_ParentItemId; }
            set { m_ParentItemId = value; }
        }
        private Guid m_ParentItemId = Guid.Empty;

        /// <summary>
        /// Base user ID.
        /// </summary>
        public Guid UserId
        {
            get { return m_UserId; }
            set { m_UserId = value; }
        }
        private Guid m_UserId = Guid.Empty;

        /// <summary>
        /// Node type ID.
        /// </summary>
        public Guid ItemTypeId
        {
            get { return m_ItemTypeId; }
            set { m_ItemTypeId = value; }
        }
        /// <summary>
        /// Holds the stored NodeTypeId under a different name; setting it is the only way to change
        /// what ItemType reports.
        /// </summary>
        private Guid m_ItemTypeId = Guid.Empty;

        /// <summary>
        /// Returns node type as string.
        /// </summary>
        public string ItemType
        {
            get
            {
                // Turns the node type ID into the names TypeHelper accepts, with the four folder
                // node types collapsing to "Folder". Any other ID, including Guid.Empty, gives an
                // empty string. "FavoritesLink" is produced here but is not a name TypeHelper maps
                // back.
                if (this.ItemTypeId == BaseIds.NodeTypeIds.Connection)
                    return "Connection";
                else if (this.ItemTypeId == BaseIds.NodeTypeIds.Application)
                    return "Application";
                else if (this.ItemTypeId == BaseIds.NodeTypeIds.Credential)
                    return "Credential";
                else if (this.ItemTypeId == BaseIds.NodeTypeIds.FavoritesLink)
                    return "FavoritesLink";
                else if ((this.ItemTypeId == BaseIds.NodeTypeIds.FolderConnections) || (this.ItemTypeId == BaseIds.NodeTypeIds.FolderApplications) ||
                    (this.ItemTypeId == BaseIds.NodeTypeIds.FolderCredentials) || (this.ItemTypeId == BaseIds.NodeTypeIds.FavoritesFolder))
                    return "Folder";
                else
                    return string.Empty;
            }
        }

        /// <summary>
        /// ID for selected item icon.
        /// </summary>
        public Guid ImageId
        {
            get { return m_ImageId; }
            set { m_ImageId = value; }
        }
        private Guid m_ImageId = Guid.Empty;

        /// <summary>
        /// Display text.
        /// </summary>
        public string Text
        {
            get { return m_Text; }
            set { m_Text = value; }
        }
        private string m_Text = string.Empty;

        /// <summary>
        /// Description.
        /// </summary>
        public string Description
        {
            get { return m_Description; }
            set { m_Description = value; }
        }
        private string m_Description = string.Empty;

        /// <summary>
        /// Is item sortable.
        /// </summary>
        public bool Sort
        {
            get { return m_Sort; }
            set { m_Sort = value; }
        }
        /// <summary>
        /// Defaults to true; neither conversion in TransformPSObjects reads or writes it.
        /// </summary>
        private bool m_Sort = true;

        /// <summary>
        /// Sequence.
        /// </summary>
		public int Sequence {
			get { return m_Sequence; }
			set { m_Sequence = value; }
		}
		private int m_Sequence = 0;

        /// <summary>
        /// Indicator if item is private.
        /// </summary>
        public bool Private
        {
            get { return m_Private; }
            set { m_Private = value; }
        }
        /// <summary>
        /// New-RDBaseItem sets the stored item's Private flag when the current environment is
        /// personal, and TransformPSObjects copies the flag in both directions.
        /// </summary>
        private bool m_Private = false;

		/// <summary>
		/// External identifier.
		/// </summary>
		public string ExternalId
		{
			get { return m_ExternalId; }
			set { m_ExternalId = value; }
		}
		/// <summary>
		/// Set-RDBaseItem in object mode copies this value onto the stored item as is, an empty
		/// string included.
		/// </summary>
		private string m_ExternalId = string.Empty;
		#endregion
	}
}
