using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using CloudAdminAPI.DataObjects;
using CloudAdminCommon.Config;
using CloudAdminCommon.DataObjects;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// An environment in file mode: its settings and everything stored in it, kept in one XML file.
    /// </summary>
    public class EnvironmentData
    {
        public string EnvironmentName = string.Empty;
        public EnvironmentTypes EnvironmentType = EnvironmentTypes.Personal;
        public string LicenseKey = string.Empty;
        public List<BaseItem> Items = new List<BaseItem>();
        public List<PropertiesItemData> Properties = new List<PropertiesItemData>();
        public List<ConsoleUser> Users = new List<ConsoleUser>();
        public List<LogItem> Logs = new List<LogItem>();
        public EnvironmentProtectionTypes EnvironmentProtection = EnvironmentProtectionTypes.WINDOWS_ACCOUNT;
        /// <summary>Hash of the password of a password-protected environment.</summary>
        public string PasswordHash = string.Empty;
        public List<CloudAdminAPI.Security.SecurityGroup> SecurityGroups = new List<CloudAdminAPI.Security.SecurityGroup>();
        public List<CloudAdminAPI.Security.SecurityGroupAssignments> SecurityAssignments = new List<CloudAdminAPI.Security.SecurityGroupAssignments>();
    }

    /// <summary>
    /// Opens and saves the environment files, one per environment, named after the environment, in the
    /// folder CloudAdmin/Environments of the user's application data.
    /// </summary>
    public static class EnvironmentAccessor
    {
        /// <summary>
        /// The environment opened last.
        /// </summary>
        public static EnvironmentData CurrentEnvironment { get; private set; } = new EnvironmentData();

        public static string GetEnvironmentFile(string environmentName)
        {
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CloudAdmin", "Environments", environmentName + ".xml");
        }

        /// <summary>
        /// Opens the environment; false when its file is missing or can't be read.
        /// </summary>
        public static bool Load(string environmentName)
        {
            string file = GetEnvironmentFile(environmentName);
            if (string.IsNullOrEmpty(environmentName) || !File.Exists(file))
                return false;
            try
            {
                using (var stream = File.OpenRead(file))
                    CurrentEnvironment = (EnvironmentData)new XmlSerializer(typeof(EnvironmentData)).Deserialize(stream);
                CurrentEnvironment.EnvironmentName = environmentName;
                return true;
            }
            catch (Exception ex)
            {
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, file, ex);
                return false;
            }
        }

        /// <summary>
        /// Writes the current environment back to its file.
        /// </summary>
        public static bool Save()
        {
            string file = GetEnvironmentFile(CurrentEnvironment.EnvironmentName);
            try
            {
                using (var stream = File.Create(file))
                    new XmlSerializer(typeof(EnvironmentData)).Serialize(stream, CurrentEnvironment);
                return true;
            }
            catch (Exception ex)
            {
                MessagesAccessor.Messages.AddMessage(null, CloudAdminAPI.Access.MessageTypes.Error, file, ex);
                return false;
            }
        }
    }
}
