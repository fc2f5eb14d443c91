/*
 * Implements Get-RDPropertiesCredential and Set-RDPropertiesCredential, which read and update an
 * item's credential properties stored as an XML string. Both require CmdLetEnvironment.Connected,
 * look the item up by id and stop with a message unless it exists and its node type is Credential.
 * Get deserializes the XML into CredentialsProperties and writes a converted object, or writes an
 * empty CredentialsProperties when nothing is stored. Set loads the same XML, overwrites only the
 * fields whose parameters were bound, serializes the result and saves it through
 * DataAccessor.PropertiesSet.
 */
using System;
using System.Management.Automation;

using CloudAdminAPI.Access;
using prileno.vSIT2;
using CloudAdminAPI.Interfaces;
using CloudAdminCommon.Access;
using CloudAdminPSModule.Helper;
using CloudAdminCommon.DataObjects;
using CloudAdminPSModule.PSDataObjects;
using CloudAdminPSModule.Properties;
using CommonHelper.Helper;

namespace CloudAdminPSModule
{
    public class CmdLetPropertiesCredentials
    {
        #region Commands

        [Cmdlet("Get", "RDPropertiesCredential")]
        public class GetRDPropertiesCredentialCommand : PSCmdlet
        {
            [Parameter(Mandatory = true, ValueFromPipeline = true)]
            public Guid ItemId;

            #region Methods

            protected override void ProcessRecord()
            {
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Resources.NoEnvironmentConnected);
                    return;
                }

                IBaseItem itemToModify = DataAccessor.BaseItemGet(this.ItemId);

                if (itemToModify == null)
                {
                    // A missing item or a non-credential item is reported as a string output
                    // object, not a warning, so the message appears in the pipeline next to real
                    // results.
                    base.WriteObject(string.Format(Resources.ItemNotExists, ItemId), true);
                    return;
                }

                if (itemToModify.NodeTypeId != CloudAdminAPI.BaseIds.NodeTypeIds.Credential)
                {
                    base.WriteObject(string.Format(Resources.ItemNoCredential, this.ItemId), true);
                    return;
                }

                string rootXmlString = DataAccessor.PropertiesGet(this.ItemId, CloudAdminAPI.BaseIds.NodeTypeIds.Credential, CloudAdminAPI.BaseIds.NodeRolePropertyIds.CredentialProperties);

                // With nothing stored, the empty object is written directly, without the
                // TransformPSObjects conversion used for stored data.
                if (string.IsNullOrEmpty(rootXmlString))
                {
                    base.WriteObject(new CredentialsProperties(), true);
                    return;
                }

                var credViewItem = (CredentialsProperties)SerializerFunctions.GetObjectFromXmlString(typeof(CredentialsProperties), rootXmlString);

                base.WriteObject(TransformPSObjects.GetRDCredProps(credViewItem), true);
                return;
            }
            #endregion
        }

        [Cmdlet("Set", "RDPropertiesCredential")]
        public class SetRDPropertiesCredentialCommand : PSCmdlet
        {
            /// <summary>
            /// Neither parameter is mandatory, but one of them must be supplied; when both are
            /// given, Item's id is used.
            /// </summary>
            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public Guid ItemId;

            [Parameter(Mandatory = false, ValueFromPipeline = true)]
            public RDBaseItem Item;

            /// <summary>
            /// AlwaysPromptForPassword and UseLocalComputer are bool parameters, not switches, so
            /// they need an explicit value, for example -UseLocalComputer $false; because only
            /// bound values are applied, false can be set on purpose.
            /// </summary>
            [Parameter]
            public bool AlwaysPromptForPassword;

            [Parameter]
            public string Domain;

            [Parameter]
            public string Password;

            [Parameter]
            public bool UseLocalComputer;

            [Parameter]
            public string Username;

            protected override void ProcessRecord()
            {
                if (!CmdLetEnvironment.Connected)
                {
                    WriteWarning(Resources.NoEnvironmentConnected);
                    return;
                }

                // Check parameters

                if (Guid.Empty.Equals(this.ItemId) && this.Item == null)
                {
                    WriteWarning(Resources.NoIdOrItemSetFailed);
                    return;
                }

                // Item takes precedence: its ItemId replaces any bound ItemId before the lookup.
                if (Item != null)
                {
                    this.ItemId = Item.ItemId;
                }

                IBaseItem itemToModify = DataAccessor.BaseItemGet(this.ItemId);

                if (itemToModify == null)
                {
                    base.WriteObject(string.Format(Resources.ItemNotExists, ItemId), true);
                    return;
                }

                if (itemToModify.NodeTypeId != CloudAdminAPI.BaseIds.NodeTypeIds.Credential)
                {
                    base.WriteObject(string.Format(Resources.ItemNoCredential, this.ItemId), true);
                    return;
                }

                // Get properties if necessary

                string rootXmlString = DataAccessor.PropertiesGet(this.ItemId, CloudAdminAPI.BaseIds.NodeTypeIds.Credential, CloudAdminAPI.BaseIds.NodeRolePropertyIds.CredentialProperties);

                // Editing the stored properties, not a new object, means every unbound parameter
                // keeps its saved value; when nothing is stored, editing starts from defaults.
                CredentialsProperties newProps = null;

                if (string.IsNullOrEmpty(rootXmlString))
                {
                    newProps = new CredentialsProperties();
                }
                else
                {
                    newProps = (CredentialsProperties)SerializerFunctions.GetObjectFromXmlString(typeof(CredentialsProperties), rootXmlString);
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("AlwaysPromptForPassword"))
                {
                    newProps.AlwaysPromptForPassword = this.AlwaysPromptForPassword;
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("Domain"))
                {
                    newProps.Domain = this.Domain;
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("Password"))
                {
                    // The value saved is what vSecureIT2.SetClearTextPassword returns for the
                    // given text, not the text itself.
                    newProps.Password = vSecureIT2.SetClearTextPassword(this.Password);
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("UseLocalComputer"))
                {
                    newProps.UseLocalComputer = this.UseLocalComputer;
                }

                if (this.MyInvocation.BoundParameters.ContainsKey("Username"))
                {
                    newProps.Username = this.Username;
                }

                // Update properties

                string newXmlData = SerializerFunctions.GetXmlStringForObject(typeof(CredentialsProperties), newProps);

                var data = new CloudAdminAPI.DataObjects.PropertiesItemData();

                data.ItemId = ItemId;
                data.PropertiesId = CloudAdminAPI.BaseIds.NodeRolePropertyIds.CredentialProperties;
                data.UserId = Guid.Empty;
                data.XmlData = newXmlData;

                // Success is recorded with WriteCommandDetail and failure as a warning, so neither
                // outcome writes an output object.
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
