/*
 * Two PowerShell cmdlets read and write the connection settings of a connection item, which are
 * kept as XML under the item's ConnectionProperties property id. Each cmdlet first requires a
 * connected environment, then looks the item up and stops if it is missing or is not a connection.
 * Get turns the stored XML into a ConnectionProperties object, or returns a default one if nothing
 * is stored. Set either takes a whole object from the caller, or reads the current one and
 * overlays only the parameters that were bound. It then serializes the result and writes it back
 * as shared properties. Lookup failures go to the output stream and store failures to the warning
 * stream.
 */
using System;
using System.Management.Automation;

using CloudAdminAPI.Access;
using prileno.vSIT2;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;

using CloudAdminCommon.DataObjects;
using CloudAdminPSModule.PSDataObjects;
using CloudAdminPSModule.Properties;
using CommonHelper.Helper;

namespace CloudAdminPSModule
{
    /// <summary>
    /// Cmdlets for reading and writing the ConnectionProperties XML stored on connection items.
    /// </summary>
    public class CmdLetPropertiesConnection
    {
        #region Commands

        /// <summary>
        /// ProcessRecord runs once for each Guid piped in, so a list of ids yields one result
        /// object per id, in input order.
        /// </summary>
        [Cmdlet("Get", "RDPropertiesConnection")]
        public class GetRDPropertiesConnectionCommand : PSCmdlet
        {
            [Parameter(Mandatory = true, ValueFromPipeline = true)]
            public Guid ItemId;

            #region Methods

            protected override void ProcessRecord()
            {
                // Every DataAccessor call below depends on an open environment, so this check must
                // stay ahead of the item lookup.
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Resources.NoEnvironmentConnected);
                    return;
                }

                IBaseItem itemToModify = DataAccessor.BaseItemGet(this.ItemId);

                if (itemToModify == null)
                {
                    // A missing or wrong-type item is written as a string object to the output,
                    // not as a warning, so callers receive mixed output types.
                    base.WriteObject(string.Format(Resources.ItemNotExists, ItemId), true);
                    return;
                }

                if (itemToModify.NodeTypeId != CloudAdminAPI.BaseIds.NodeTypeIds.Connection)
                {
                    base.WriteObject(string.Format(Resources.ItemNoConnection, this.ItemId), true);
                    return;
                }

                // The stored text is read only after the node type is confirmed, so this property
                // id is only ever read from connection items.
                string rootXmlString = DataAccessor.PropertiesGet(this.ItemId, CloudAdminAPI.BaseIds.NodeTypeIds.Connection, CloudAdminAPI.BaseIds.NodeRolePropertyIds.ConnectionProperties);

                // When no properties are stored, a default ConnectionProperties is returned
                // instead of null.
                if (string.IsNullOrEmpty(rootXmlString))
                {
                    base.WriteObject(new ConnectionProperties(), true);
                    return;
                }

                var connViewItem = (ConnectionProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ConnectionProperties), rootXmlString);

                base.WriteObject(connViewItem, true);
                return;
            }
            #endregion
        }

        /// <summary>
        /// The item can be given as ItemId or ParentItem, and a whole settings object as Props. All
        /// three accept pipeline input, so PowerShell binds a piped value by its type.
        /// </summary>
        [Cmdlet("Set", "RDPropertiesConnection")]
        public class SetRDPropertiesConnectionCommand : PSCmdlet
        {
            /// <summary>
            /// If this is not bound it stays Guid.Empty, and the parameter check below treats that
            /// value as "no id given".
            /// </summary>
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public Guid ItemId;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public RDBaseItem ParentItem;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public ConnectionProperties Props;

            [Parameter]
            public string Destination;

            [Parameter]
            public string Protocol;

            [Parameter]
            public string IpAddress;

            [Parameter]
            public string MacAddress;

            [Parameter]
            public string Url;

            [Parameter]
            public Guid PreStartAppId;

            [Parameter]
            public Guid PostStartAppId;

            /// <summary>
            /// The steps run in order: check the connection and parameters, resolve and validate
            /// the item, build the new settings, serialize them, then store them. Any early return
            /// leaves the stored XML unchanged.
            /// </summary>
            protected override void ProcessRecord()
            {
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Resources.NoEnvironmentConnected);
                    return;
                }

                // Check parameters

                if (Guid.Empty.Equals(this.ItemId) && this.ParentItem == null)
                {
                    WriteWarning(Resources.NoIdOrItemSetFailed);
                    return;
                }

                // ParentItem takes precedence over an explicit ItemId when both are supplied.
                if (ParentItem != null)
                {
                    this.ItemId = ParentItem.ItemId;
                }

                IBaseItem itemToModify = DataAccessor.BaseItemGet(this.ItemId);

                if (itemToModify == null)
                {
                    base.WriteObject(string.Format(Resources.ItemNotExists, ItemId), true);
                    return;
                }

                if (itemToModify.NodeTypeId != CloudAdminAPI.BaseIds.NodeTypeIds.Connection)
                {
                    base.WriteObject(string.Format(Resources.ItemNoConnection, this.ItemId), true);
                    return;
                }

                // Get properties if necessary

                ConnectionProperties newProps = this.Props;

                // The individual parameters are applied only when Props is not supplied; a piped
                // Props object is saved as it is and Destination, Url and the others are ignored.
                if (this.Props == null)
                {
                    // The current settings are read first, so a partial update keeps every value
                    // the caller did not name. For example, passing only -Url leaves Destination,
                    // Protocol and the addresses as stored.
                    string rootXmlString = DataAccessor.PropertiesGet(this.ItemId, CloudAdminAPI.BaseIds.NodeTypeIds.Connection, CloudAdminAPI.BaseIds.NodeRolePropertyIds.ConnectionProperties, CloudAdminAPI.DataObjects.PropertiesUsageTypes.Undefined);

                    if (string.IsNullOrEmpty(rootXmlString))
                    {
                        newProps = new ConnectionProperties();
                    }
                    else
                    {
                        newProps = (ConnectionProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ConnectionProperties), rootXmlString);
                    }

                    // BoundParameters is checked rather than the field value, so an explicitly
                    // passed empty string or $null clears the stored value, while leaving the
                    // parameter out keeps it.
                    if (this.MyInvocation.BoundParameters.ContainsKey("Destination"))
                    {
                        newProps.Destination = this.Destination;
                    }

                    // Matching is case-sensitive, and an unknown protocol name is ignored
                    // silently, keeping the stored value.
                    if (this.MyInvocation.BoundParameters.ContainsKey("Protocol"))
                    {
                        try
                        {
                            // Enum.Parse also accepts a numeric string such as "2", and stores
                            // that number even when no member of the enum has it.
                            newProps.Protocol = (CloudAdminAPI.DataObjects.ConnectionProtocols)Enum.Parse(
                                typeof(CloudAdminAPI.DataObjects.ConnectionProtocols), this.Protocol);
                        }
                        catch (Exception)
                        {
                        }
                    }

                    if (this.MyInvocation.BoundParameters.ContainsKey("IpAddress"))
                    {
                        newProps.IpAddress = this.IpAddress;
                    }

                    if (this.MyInvocation.BoundParameters.ContainsKey("MacAddress"))
                    {
                        newProps.MacAddress = this.MacAddress;
                    }

                    if (this.MyInvocation.BoundParameters.ContainsKey("Url"))
                    {
                        newProps.Url = this.Url;
                    }
                }

                // Update properties

                string newXmlData = SerializerFunctions.GetXmlStringForObject(typeof(ConnectionProperties), newProps);

                // An empty serialization result stops the update before anything is stored.
                if (string.IsNullOrEmpty(newXmlData))
                {
                    base.WriteObject(Resources.TransformObjectFailed, true);
                    return;
                }

                // The record identifies the item and property slot, with UserId left empty, and
                // carries the complete new XML, which replaces what was stored.
                var data = new CloudAdminAPI.DataObjects.PropertiesItemData();

                data.ItemId = ItemId;
                data.PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.ConnectionProperties;
                // Guid.Empty as UserId writes the shared properties rather than per-user ones.
                data.UserId = Guid.Empty;
                data.XmlData = newXmlData;

                // A failed store update only raises a warning and throws nothing, so scripts must
                // watch the warning stream. Success goes to the command detail log, not the
                // output, so a successful call emits no object.
                if (DataAccessor.PropertiesSet(data))
                {
                    WriteCommandDetail(string.Format(Resources.PropertiesUpdateSuccessful, ItemId.ToString()));
                }
                else
                {
                    base.WriteWarning(string.Format(Resources.PropertiesUpdateFailed, ItemId.ToString()));
                }
            }

            #endregion
        }
    }
}
