/*
 * Two PowerShell cmdlets, nested in a container class, read and write the external-application
 * settings that are stored as XML against an item. Get-RDPropertiesExtApp checks the connection,
 * loads the item by id and rejects anything that is not an application node. It then turns the
 * stored XML into an ExtAppProperties object, or outputs a fresh default object when nothing is
 * stored. Set-RDPropertiesExtApp takes its id from ItemId or Item and runs the same checks. It
 * then either uses a supplied Props object as it is, or reads the stored settings and overlays
 * only the parameters the caller actually bound, and saves the result back as XML under the
 * ExtAppProperties property id.
 */
using System;
using System.Management.Automation;
using CloudAdminAPI;
using CloudAdminAPI.DataObjects;
using CloudAdminCommon.DataObjects;
using CloudAdminCommon.Access;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon;
using CommonHelper.Helper;
using CloudAdminPSModule.PSDataObjects;

namespace CloudAdminPSModule
{
    #region CmdLets

    /// <summary> 
    /// CmdLet class for item functions
    /// </summary> 
    public class CmdLetPropertiesExtApp
    {
        /// <summary>
        /// The outer class holds no state; it only groups the nested cmdlet classes, which
        /// PowerShell finds through their Cmdlet attributes.
        /// </summary>
        public CmdLetPropertiesExtApp()
        {
        }
        #region GetRDPropertiesExtAppCommand

        /// <summary>
        /// CmdLet class for get item properties
        /// </summary>
        [System.Management.Automation.Cmdlet(VerbsCommon.Get, "RDPropertiesExtApp")]
        public class GetRDPropertiesExtAppCommand : System.Management.Automation.PSCmdlet
        {
            /// <summary>
            /// Mandatory
            /// </summary>
            [Parameter(Mandatory = true, ValueFromPipeline = true)]
            public Guid ItemId;

            /// <summary>
            /// ProcessRecord-Function
            /// </summary>
            protected override void ProcessRecord()
            {
                IBaseItem userBaseItem;
                ExtAppProperties extAppProps;
                string strXml;
                // check connection
                if (!CmdLetEnvironment.Connected)
                {
                    // Without a connection, DataAccessor must not be called, so the record ends
                    // with a warning and no output object.
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }

                // A null result means the id is unknown; this is reported as a plain string on the
                // output stream rather than as an error record.
                userBaseItem = DataAccessor.BaseItemGet(ItemId);
                if (userBaseItem == null)
                {
                    WriteObject(string.Format(Properties.Resources.ItemNotExists, ItemId), true);
                    return;
                }
                // Only application nodes carry external-application properties, so any other node
                // type is rejected before any properties read.
                if (userBaseItem.NodeTypeId != BaseIds.NodeTypeIds.Application)
                {
                    WriteObject(string.Format(Properties.Resources.ItemNoExtApp, ItemId), true);
                    return;
                }

                //read external application properties
                strXml = DataAccessor.PropertiesGet(ItemId, BaseIds.NodeTypeIds.Application, BaseIds.NodeRolePropertyIds.ExtAppProperties);
                // No stored XML is not treated as a failure: a default instance is written, so the
                // caller always receives a properties object for a valid application.
                if (string.IsNullOrEmpty(strXml))
                {
                    WriteObject(new ExtAppProperties(), true);
                    return;
                }
                // Rebuilds the typed object from the stored XML using the type-based serializer
                // helper; the same helper and type are used when the Set cmdlet writes the XML.
                extAppProps = (ExtAppProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ExtAppProperties), strXml);

                //output
                WriteObject(extAppProps, true);
            }
        }

        #endregion

        #region SetRDPropertiesExtAppCommand

        /// <summary>
        /// CmdLet class for set external application properties
        /// </summary>
        [System.Management.Automation.Cmdlet(VerbsCommon.Set, "RDPropertiesExtApp")]
        public class SetRDPropertiesExtAppCommand : System.Management.Automation.PSCmdlet
        {
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public Guid ItemId;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public RDBaseItem Item;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public ExtAppProperties Props;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public string Filename;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public string WorkingDir;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public string Arguments;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public bool WaitForExit;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public bool TryToIntegrate;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public bool StartAsShellProcess;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public int MaxWaitTimeExit;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public int MinWaitTimeIntegrate;
            /// <summary>
            /// Not mandatory
            /// </summary>
            [Parameter]
            public int MaxWaitTimeIntegrate;
            /// <summary>
            /// ProcessRecord-Function
            /// </summary>
            protected override void ProcessRecord()
            {
                IBaseItem userBaseItem;
                ExtAppProperties props;
                string getXml, setXml;
                PropertiesItemData propItemData;
                // ItemId is a struct field, so when it is not bound it stays Guid.Empty; this
                // local is compared against it to detect that case.
                Guid Empty = Guid.Empty;
                // check connection
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Properties.Resources.NoEnvironmentConnected);
                    return;
                }
                // Both sources of the id are missing, for example when only -Filename is given, so
                // there is nothing to update.
                if (Empty.Equals(ItemId)&&Item == null)
                {
                    WriteWarning(Properties.Resources.NoIdOrItemSetFailed);
                    return;
                }
                // When both -Item and -ItemId are given, the item's id wins and overwrites ItemId
                // for the rest of the record.
                if (Item != null)
                {
                    ItemId = Item.ItemId;
                }
                userBaseItem = DataAccessor.BaseItemGet(ItemId);
                if (userBaseItem == null)
                {
                    WriteObject(string.Format(Properties.Resources.ItemNotExists, ItemId), true);
                    return;
                }
                if (userBaseItem.NodeTypeId != BaseIds.NodeTypeIds.Application)
                {
                    WriteObject(string.Format(Properties.Resources.ItemNoExtApp, ItemId), true);
                    return;
                }

                //build a new properties object if necessary
                props = this.Props;
                // A supplied Props object replaces the stored settings as a whole, and the
                // individual parameters such as -Filename are then ignored. Only without Props are
                // the stored settings read and merged.
                if (Props == null)
                {
                    // This read passes PropertiesUsageTypes.Default explicitly, unlike the Get
                    // cmdlet's call, which passes no usage type.
                    getXml = DataAccessor.PropertiesGet(ItemId, BaseIds.NodeTypeIds.Application, BaseIds.NodeRolePropertyIds.ExtAppProperties, PropertiesUsageTypes.Default);
                    // With nothing stored, the merge starts from a default object, so unbound
                    // fields keep ExtAppProperties' own defaults.
                    if (string.IsNullOrEmpty(getXml))
                    {
                        //set default
                        props = new ExtAppProperties();
                    }
                    else
                    {
                        //get current
                        props = (ExtAppProperties)SerializerFunctions.GetObjectFromXmlString(typeof(ExtAppProperties), getXml);
                    }
                    // BoundParameters separates an omitted parameter from one given with its
                    // default value, because the bool and int fields read false or 0 either way.
                    // For example, -WaitForExit:$false sets the value to false, while leaving the
                    // parameter out keeps the stored value.
                    if (this.MyInvocation.BoundParameters.ContainsKey("Arguments"))
                    {
                        props.Arguments = this.Arguments;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("Filename"))
                    {
                        props.Filename = this.Filename;
                    }
                    // The wait-time integers are copied exactly as given; no range check is made
                    // on them here.
                    if (this.MyInvocation.BoundParameters.ContainsKey("MaxWaitTimeExit"))
                    {
                        props.MaxWaitTimeExit = this.MaxWaitTimeExit;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("MaxWaitTimeIntegrate"))
                    {
                        props.MaxWaitTimeIntegrate = this.MaxWaitTimeIntegrate;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("MinWaitTimeIntegrate"))
                    {
                        props.MinWaitTimeIntegrate = this.MinWaitTimeIntegrate;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("StartAsShellProcess"))
                    {
                        props.StartAsShellProcess = this.StartAsShellProcess;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("TryToIntegrate"))
                    {
                        props.TryToIntegrate = this.TryToIntegrate;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("WaitForExit"))
                    {
                        props.WaitForExit = this.WaitForExit;
                    }
                    if (this.MyInvocation.BoundParameters.ContainsKey("WorkingDir"))
                    {
                        props.WorkingDir = this.WorkingDir;
                    }
                    // From here on props holds the merged object, so serialization below handles
                    // both paths the same way.
                }

                //prepare for setting
                setXml = SerializerFunctions.GetXmlStringForObject(typeof(ExtAppProperties), props);
                // If serialization yields nothing, the record stops before PropertiesSet, so the
                // stored properties stay unchanged.
                if (string.IsNullOrEmpty(setXml))
                {
                    WriteObject(Properties.Resources.TransformObjectFailed, true);
                    return;
                }

                // Builds the write request: the item, the ExtAppProperties slot and the merged
                // XML, with UserId set to Guid.Empty.
                propItemData = new PropertiesItemData();
                propItemData.ItemId = ItemId;
                propItemData.PropertiesId = BaseIds.NodeRolePropertyIds.ExtAppProperties;
                propItemData.UserId = Guid.Empty;
                propItemData.XmlData = setXml;
                // On success, only a command-detail line is written and no object goes to the
                // pipeline; on failure, a warning names the item id.
                if (DataAccessor.PropertiesSet(propItemData))
                {
                    WriteCommandDetail(string.Format(Properties.Resources.PropertiesUpdateSuccessful, ItemId.ToString()));
                }
                else
                {
                    WriteWarning(string.Format(Properties.Resources.PropertiesUpdateFailed, ItemId.ToString()));
                }

            }
        }
       #endregion  
    }
    #endregion
}
