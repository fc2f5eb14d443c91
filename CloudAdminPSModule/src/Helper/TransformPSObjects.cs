/*
 * Static field-by-field copies between the module's PowerShell data objects and the data objects
 * of CloudAdminCommon and CloudAdminAPI. The cmdlets use them to hand stored items and users to
 * the pipeline. Each method builds a new target object and assigns members one at a time without
 * validation. Each expects a non-null argument, since it reads the argument's members directly.
 */
using CloudAdminPSModule.PSDataObjects;
using CloudAdminCommon.DataObjects;
using CloudAdminAPI.Interfaces;
using CloudAdminAPI.DataObjects;


namespace CloudAdminPSModule.Helper
{
    /// <summary>
    /// PowerShell data object transformations.
    /// </summary>
    public class TransformPSObjects
    {
        #region Public methods

        /// <summary>
        /// Returns credential properties as object.
        /// </summary>
        /// <param name="orgProps">Credential properties</param>
        /// <returns>Credential properties as object</returns>
        public static RDCredentialsProperties GetRDCredProps(CloudAdminCommon.DataObjects.CredentialsProperties orgProps)
        {
            // Only Username, Domain, AlwaysPromptForPassword and UseLocalComputer are copied; the
            // Password field of the new RDCredentialsProperties keeps its default.
            RDCredentialsProperties theProps = new RDCredentialsProperties();
            theProps.AlwaysPromptForPassword = orgProps.AlwaysPromptForPassword;
            theProps.Domain = orgProps.Domain;
            theProps.UseLocalComputer = orgProps.UseLocalComputer;
            theProps.Username = orgProps.Username;

            return theProps;
        }

        /// <summary>
        /// Returns object as credential properties.
        /// </summary>
        /// <param name="orgProps">Credential properties object</param>
        /// <returns>Credential properties</returns>
        public static CloudAdminCommon.DataObjects.CredentialsProperties GetCredProps(RDCredentialsProperties orgProps)
        {
            // Mirror of GetRDCredProps over the same four fields, producing a new
            // CredentialsProperties instance.
            CloudAdminCommon.DataObjects.CredentialsProperties theProps = new CloudAdminCommon.DataObjects.CredentialsProperties();
            theProps.AlwaysPromptForPassword = orgProps.AlwaysPromptForPassword;
            theProps.Domain = orgProps.Domain;
            theProps.UseLocalComputer = orgProps.UseLocalComputer;
            theProps.Username = orgProps.Username;

            return theProps;
        }

        /// <summary>
        /// Returns base item as object.
        /// </summary>
        /// <param name="baseItem">Base item</param>
        /// <returns>Base item as object</returns>
        public static RDBaseItem GetRDBaseItem(IBaseItem baseItem)
        {
            // NodeTypeId is exposed as ItemTypeId, from which RDBaseItem derives its readable
            // ItemType. Sort and Sequence are not set, so they keep their defaults of true and 0.
            RDBaseItem rdBaseItem = new RDBaseItem();

            rdBaseItem.ItemId = baseItem.ItemId;
            rdBaseItem.ParentItemId = baseItem.ParentItemId;
            rdBaseItem.UserId = baseItem.UserId;
            rdBaseItem.ItemTypeId = baseItem.NodeTypeId;
            rdBaseItem.ImageId = baseItem.ImageId;
            rdBaseItem.Text = baseItem.Text;
            rdBaseItem.Description = baseItem.Description;
            rdBaseItem.Private = baseItem.Private;
			rdBaseItem.ExternalId = baseItem.ExternalId;

            return rdBaseItem;
        }

        /// <summary>
        /// Returns object as base item.
        /// </summary>
        /// <param name="rdBaseItem">Base item object</param>
        /// <returns>Base item</returns>
        public static BaseItem GetBaseItem(RDBaseItem rdBaseItem)
        {
            // Inverse of GetRDBaseItem, producing a concrete BaseItem: ItemTypeId maps back to
            // NodeTypeId, and the RDBaseItem's Sort and Sequence are not read.
            BaseItem baseItem = new BaseItem();

            baseItem.ItemId = rdBaseItem.ItemId;
            baseItem.ParentItemId = rdBaseItem.ParentItemId;
            baseItem.UserId = rdBaseItem.UserId;
            baseItem.NodeTypeId = rdBaseItem.ItemTypeId;
            baseItem.ImageId = rdBaseItem.ImageId;
            baseItem.Text = rdBaseItem.Text;
            baseItem.Description = rdBaseItem.Description;
            baseItem.Private = rdBaseItem.Private;
            baseItem.ExternalId = rdBaseItem.ExternalId;

            return baseItem;
        }

        /// <summary>
        /// Returns user as object.
        /// </summary>
        /// <param name="user">User</param>
        /// <returns>User as object</returns>
        public static RDUser GetRDUser(ConsoleUser user)
        {
            // Copies the four identity fields that Get-RDUser filters on.
            RDUser rdUser = new RDUser();

            rdUser.Domain = user.Domain;
            rdUser.Id = user.Id;
            rdUser.Sid = user.Sid;
            rdUser.Username = user.Username;

            return rdUser;
        }

        #endregion

    }
}
