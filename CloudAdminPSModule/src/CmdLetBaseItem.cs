/*
 * Cmdlets for reading, listing, creating, updating and removing items in the connected
 * environment's tree. Each ProcessRecord first checks CmdLetEnvironment.Connected and only warns
 * when no environment is connected. They use the static DataAccessor for storage, TypeHelper to
 * turn an item type name into a node type ID, and TransformPSObjects to turn stored IBaseItem
 * objects into RDBaseItem pipeline objects. Set and Remove refuse the four root items via
 * IsIdRootItem, and New checks that the requested type is an allowed child of the parent's node
 * type before saving. Outcomes are reported through WriteCommandDetail on success and WriteWarning
 * on failure rather than through terminating errors.
 */
using System;
using System.Management.Automation;

using CloudAdminCommon.Access;
using CloudAdminPSModule.Helper;

namespace CloudAdminPSModule
{
    /// <summary>
    /// Represents all items (base element for all entries).
    /// </summary>
    public class CmdLetBaseItem
    {
        #region Helper
        /// <summary>
        /// Checks, if ID is root item id (root items aren't allowed to use).
        /// </summary>
        /// <param name="id">ID to check</param>
        /// <returns>True, if ID corresponds to root item otherwise false</returns>
        private static bool IsIdRootItem(Guid id)
        {
            // Compares against the four root IDs on ConnectionManager (credentials, connections,
            // applications, favorites); any other ID, including Guid.Empty, yields false.
            if (id == ConnectionManager.ID_CREDENTIALS_ROOT)
                return true;

            if (id == ConnectionManager.ID_CONNECTIONS_ROOT)
                return true;

            if (id == ConnectionManager.ID_APPLICATIONS_ROOT)
                return true;

            if (id == ConnectionManager.ID_FAVORITES_ROOT)
                return true;

            return false;
        }
        #endregion

        #region Cmdlets
        /// <summary>
        /// Get-RDBaseItemId.
        /// Returns an item ID.
        /// </summary>
		[Cmdlet(VerbsCommon.Get, "RDBaseItemId")]
		public class RDBaseItemIdGetCommand : PSCmdlet
		{
			[Parameter(Mandatory = true, ValueFromPipeline = true)]
			public string ItemPath = string.Empty;

			protected override void ProcessRecord()
			{
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // The path string is passed unchanged to GetBaseItemByName with a null first
                // argument.
                CloudAdminAPI.Interfaces.IBaseItem currentItem = DataAccessor.GetBaseItemByName(null, ItemPath);
				if (currentItem == null)
				{
					// When no item matches, Guid.Empty is written instead of nothing, so each
					// input yields exactly one output value.
					WriteObject(Guid.Empty, true);
					return;
				}

				WriteObject(currentItem.ItemId, true);
			}
		}

        /// <summary>
        /// Get-RDBaseItemChilds.
        /// Returns child item objects of given parent object.
        /// </summary>
		[Cmdlet(VerbsCommon.Get, "RDBaseItemChilds")]
		public class RDBaseItemChildsGetCommand : PSCmdlet
		{
			[Parameter(Mandatory = false, ValueFromPipeline = true)]
            public Guid ParentItemId = Guid.Empty;

            [Parameter]
            public string ItemType = string.Empty;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public PSDataObjects.RDBaseItem ParentItem;

            protected override void ProcessRecord()
			{
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // A supplied RDBaseItem overrides any ParentItemId value, so piping the output of
                // Get-RDBaseItem lists that item's children.
                if (ParentItem != null)
                    ParentItemId = ParentItem.ItemId;

                System.Collections.Generic.List<CloudAdminAPI.Interfaces.IBaseItem> theItems = null;

				// Children are fetched before the type filter is resolved; a null list ends the
				// cmdlet without output or warning.
				theItems = DataAccessor.BaseItemGetChilds(ParentItemId);
				if (theItems == null)
					return;

                CloudAdminAPI.Interfaces.IBaseItem currentItem = DataAccessor.BaseItemGet(ParentItemId);
                Guid tempGuid = Guid.Empty;
                // The parent item is looked up only so TypeHelper can decide which folder node
                // type "folder" means under this parent; the image ID it returns through tempGuid
                // is not used here.
                Guid typeId = TypeHelper.GetNodeTypeByString(ItemType, currentItem, ref tempGuid);

                foreach (CloudAdminAPI.Interfaces.IBaseItem item in theItems)
				{
					if (item != null)
					{
                        // An empty typeId disables the filter. This covers both an omitted
                        // ItemType and a name TypeHelper does not recognize, so -ItemType "foo"
                        // returns every non-null child.
                        if (!typeId.Equals(Guid.Empty)) {
                            if (!item.NodeTypeId.Equals(typeId))
                                continue;
                        }
                        PSDataObjects.RDBaseItem rdItem = TransformPSObjects.GetRDBaseItem(item);
						WriteObject(rdItem, true);
					}
				}
			}

		}

        /// <summary>
        /// Remove-RDBaseItem.
        /// Removes a specific item of whichever type from the server by a given item ID.
        /// </summary>
		[Cmdlet(VerbsCommon.Remove, "RDBaseItem")]
        public class RDBaseItemRemoveCommand : PSCmdlet
        {
            [Parameter(ParameterSetName = "ItemId", Mandatory = true, ValueFromPipeline = true)]
            public Guid ItemId;

            protected override void ProcessRecord()
            {
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // Root items are never removed; the check runs before any call to the data layer.
                if (IsIdRootItem(ItemId))
                {
                    WriteWarning(string.Format(Properties.Resources.RootItemNotAllowed, ItemId.ToString()));
                    return;
                }

                // BaseItemRemove reports success as a bool; a failure produces only a warning, so
                // the pipeline continues with the next piped ID.
                if (DataAccessor.BaseItemRemove(ItemId)) {
                    WriteCommandDetail(string.Format(Properties.Resources.ItemRemoveSuccessful, ItemId.ToString()));
                }
                else {
                    WriteWarning(string.Format(Properties.Resources.ItemRemoveFailed, ItemId.ToString()));
                }
            }
        }

        /// <summary>
        /// Get-RDBaseItem.
        /// Gets an item.
        /// </summary>
        [Cmdlet(VerbsCommon.Get, "RDBaseItem")]
        public class RDBaseItemGetCommand : PSCmdlet
        {
            [Parameter(Mandatory = true, ValueFromPipeline = true)]
            public Guid ItemId;

            protected override void ProcessRecord()
            {
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // The "_Read_" right is checked for the requested ID before the item is fetched;
                // without it only a warning is written.
                if (!DataAccessor.SecurityItemIsAllowedForIdent(ItemId, "_Read_")) {
                    WriteWarning(Properties.Resources.NoSecurityRights);
                    return;
                }

                CloudAdminAPI.Interfaces.IBaseItem thisItem = DataAccessor.BaseItemGet(ItemId);
                WriteObject(TransformPSObjects.GetRDBaseItem(thisItem), true);
            }
        }

        /// <summary>
        /// Set-RDBaseItem.
        /// Updates a specific item of whichever type.
        /// </summary>
        [Cmdlet(VerbsCommon.Set, "RDBaseItem")]
        public class RDBaseItemSetCommand : PSCmdlet
        {
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public Guid ItemId = Guid.Empty;

            [Parameter]
            public Guid ImageId = Guid.Empty;

            [Parameter]
            public string Text;

            [Parameter]
            public string Description = string.Empty;

            [Parameter]
            public string ExternalId = string.Empty;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public PSDataObjects.RDBaseItem BaseItem;

            protected override void ProcessRecord()
            {
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // Set works in two modes: ItemId plus individual field parameters, or a whole
                // RDBaseItem object. With neither supplied there is nothing to update.
                if (Guid.Empty.Equals(ItemId) && (BaseItem == null))
                {
                    WriteWarning(Properties.Resources.NoIdOrItemSetFailed);
                    return;
                }

                CloudAdminAPI.Interfaces.IBaseItem itembase = null;

                if (BaseItem == null)
                {
                    // ID mode applies only parameters actually bound on the command line, checked
                    // via MyInvocation.BoundParameters. So -Text "" clears the text, while
                    // omitting -Text leaves it unchanged.
                    itembase = DataAccessor.BaseItemGet(ItemId);
                    if (itembase == null) {
                        WriteWarning(Properties.Resources.ItemNotFoundSetFailed);
                        return;
                    }

                    if (MyInvocation.BoundParameters.ContainsKey("ImageId"))
                        itembase.ImageId = ImageId;

                    if (MyInvocation.BoundParameters.ContainsKey("Text"))
                        itembase.Text = Text;

                    if (MyInvocation.BoundParameters.ContainsKey("Description"))
                        itembase.Description = Description;

                    if (MyInvocation.BoundParameters.ContainsKey("ExternalId"))
                        itembase.ExternalId = ExternalId;
                }
                else
                {
                    // Object mode refetches the stored item by the object's ItemId and copies all
                    // four editable fields from the object, empty or null values included. Any
                    // ItemId or field parameters are ignored.
                    itembase = DataAccessor.BaseItemGet(BaseItem.ItemId);
                    if (itembase == null) {
                        WriteWarning(Properties.Resources.ItemNotFoundSetFailed);
                        return;
                    }

                    itembase.ImageId = BaseItem.ImageId;
                    itembase.Text = BaseItem.Text;
                    itembase.Description = BaseItem.Description;
                    itembase.ExternalId = BaseItem.ExternalId;
                }

                // The root check uses the ID of the fetched item, so it covers both modes. It runs
                // after the in-memory edits but before anything is saved.
                if (IsIdRootItem(itembase.ItemId))
                {
                    WriteWarning(string.Format(Properties.Resources.RootItemNotAllowed, itembase.ItemId.ToString()));
                    return;
                }

                // BaseItemSet writes the modified item back; its result only selects between a
                // detail message and a warning.
                if (DataAccessor.BaseItemSet(itembase)) {
                    WriteCommandDetail(string.Format(Properties.Resources.ItemUpdateSuccessful, itembase.ItemId.ToString()));
                }
                else {
                    WriteWarning(string.Format(Properties.Resources.ItemUpdateFailed, itembase.ItemId.ToString()));
                }
            }
        }

        /// <summary>
        /// New-RDBaseItem.
        /// Creates a specific item of whichever type.
        /// </summary>
		[Cmdlet(VerbsCommon.New, "RDBaseItem")]
		public class RDBaseItemNewCommand : PSCmdlet
		{
			[Parameter(Mandatory = false, ValueFromPipeline = true)]
			public Guid ParentItemId = Guid.Empty;

			[Parameter]
			public Guid ImageId = Guid.Empty;

			[Parameter(Mandatory = true)]
			public string Text;

			[Parameter]
			public string Description = string.Empty;

			[Parameter]
			public string ExternalId = string.Empty;

			[Parameter(Mandatory = true)]
			public string ItemType;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public PSDataObjects.RDBaseItem ParentItem;

            protected override void ProcessRecord()
			{
                if (CmdLetEnvironment.Connected == false) {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // As in Get-RDBaseItemChilds, a supplied RDBaseItem parent overrides ParentItemId;
                // after that a non-empty parent ID is required.
                if (ParentItem != null)
                    ParentItemId = ParentItem.ItemId;

                if (Guid.Empty.Equals(ParentItemId))
				{
					WriteWarning(Properties.Resources.NoParentIdNewFailed);
					return;
				}

                CloudAdminAPI.Interfaces.IBaseItem currentItem = DataAccessor.BaseItemGet(ParentItemId);
                if (currentItem == null) {
					WriteWarning(Properties.Resources.ItemNotFoundSetFailed);
					return;
				}

				Guid tempGuid = Guid.Empty;
				// tempGuid receives the default image for the requested type and is used below
				// when -ImageId is not given.
				Guid typeId = TypeHelper.GetNodeTypeByString(ItemType, currentItem, ref tempGuid);

				// A non-empty name that TypeHelper cannot map gives an empty typeId and stops
				// here. This includes "folder" under a parent whose node type is none of the four
				// folder types.
				if (typeId.Equals(Guid.Empty) && (!string.IsNullOrEmpty(ItemType)))
				{
					WriteWarning(Properties.Resources.NoValidItemType);
					return;
				}

				var parentNodeType = CloudAdminAPI.Access.NodeTypesAccessor.GetNodeType(currentItem.NodeTypeId);

				bool checkChildType = false;
				// The new type must appear among the Childs relations of the parent's node type.
				// For example, "connection" is only accepted under a parent whose node type lists
				// the Connection node type as a child.
				foreach (CloudAdminAPI.Interfaces.INodeRelation checkType in parentNodeType.Childs)
				{
					if (checkType.NodeTypeId == typeId)
						checkChildType = true;
				}

				if (!checkChildType)
				{
					WriteWarning(Properties.Resources.NoValidChildItemType);
					return;
				}

				CloudAdminAPI.DataObjects.BaseItem newItem = new CloudAdminAPI.DataObjects.BaseItem();

				newItem.ParentItemId = ParentItemId;
				newItem.NodeTypeId = typeId;
				// The new item gets a fresh random ID before it is saved, so BaseItemSet receives
				// an ID not yet stored.
				newItem.ItemId = Guid.NewGuid();

				if (MyInvocation.BoundParameters.ContainsKey("Text"))
					newItem.Text = Text;

				// An explicit -ImageId wins; otherwise the default image chosen by TypeHelper for
				// the item type is used.
				if (MyInvocation.BoundParameters.ContainsKey("ImageId"))
					newItem.ImageId = ImageId;
				else
					newItem.ImageId = tempGuid;

				if (MyInvocation.BoundParameters.ContainsKey("Description"))
					newItem.Description = Description;

				if (MyInvocation.BoundParameters.ContainsKey("ExternalId"))
					newItem.ExternalId = ExternalId;

				// Make item private when in personal environment
				if (EnvironmentAccessor.CurrentEnvironment.EnvironmentType == CloudAdminCommon.Config.EnvironmentTypes.Personal)
					newItem.Private = true;

				if (DataAccessor.BaseItemSet(newItem))
				{
					WriteCommandDetail(string.Format(Properties.Resources.ItemNewSuccessful, newItem.Text));
				}
				else
				{
					WriteWarning(string.Format(Properties.Resources.ItemNewFailed, newItem.Text));
				}
				// The new item is written to the pipeline whether or not the save succeeded, so
				// the output alone does not show that it was stored.
				WriteObject(TransformPSObjects.GetRDBaseItem(newItem));
			}
		}

		#endregion
	}
}
