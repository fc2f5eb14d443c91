using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using CloudAdminAPI.DataObjects;
using CloudAdminCommon.Config;
using CloudAdminCommon.DataObjects;
using prileno.vCCCommonLib.Configuration;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// What the program doesn't hold of an environment (an instance of the program's configuration), kept
    /// in one XML file: the environment's type and protection, the properties its store has no place for,
    /// internal users, security groups and the logs.
    /// </summary>
    public class EnvironmentData
    {
        public string EnvironmentName = string.Empty;
        public EnvironmentTypes EnvironmentType = EnvironmentTypes.Personal;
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
    /// folder CloudAdmin of the program's configuration folder.
    /// </summary>
    public static class EnvironmentAccessor
    {
        /// <summary>
        /// The environment opened last.
        /// </summary>
        public static EnvironmentData CurrentEnvironment { get; private set; } = new EnvironmentData();

        public static string GetEnvironmentFile(string environmentName)
        {
            return Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "CloudAdmin", environmentName + ".xml");
        }

        /// <summary>
        /// Opens the environment (a new one when it has no file yet); false when its file can't be read.
        /// </summary>
        public static bool Load(string environmentName)
        {
            string file = GetEnvironmentFile(environmentName);
            try
            {
                if (!File.Exists(file))
                    CurrentEnvironment = new EnvironmentData();
                else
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
                Directory.CreateDirectory(Path.GetDirectoryName(file));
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
