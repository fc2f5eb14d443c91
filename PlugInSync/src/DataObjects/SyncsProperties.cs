/*
 * Holds the settings for syncing connections from an Active Directory source or from a CSV file,
 * and a record for one connection read from CSV. ActiveDirectoryProperties checks equality field
 * by field and copies itself with a shallow clone. CsvProperties is marked serializable and
 * carries its own settings, default delimiter and compare-field enum.
 */
using System;
using CloudAdminAPI.DataObjects;
using System.Xml.Serialization;
using System.ComponentModel;
using CloudAdminCommon.Helper;

namespace PlugInSync.DataObjects
{
    /// <summary>
    /// Equals and Clone are its only custom behaviour; the other fields are plain data.
    /// </summary>
    public class ActiveDirectoryProperties : ICloneable
    {
        public string OU = String.Empty;
        public string ExcludeOU = String.Empty;
        public Guid CredentialsId = Guid.Empty;
        public ADSyncType SyncType;        
        public SyncOptions.SyncDeleteOptions DeleteOption;
        public SyncField CompareField;
        public bool IncludeStructure = true;
        public bool SyncDeactivatedObjects = true;
        public SyncNameMapping NameMapping;
        public bool ImportOnly;       
        public bool FlatSync;
        public ConnectionProtocols Protocol;
        public DateTime LastSync = DateTime.MinValue;

        public override bool Equals(object obj)
        {
            // The type test returns false for null and for unrelated types, but accepts derived
            // types.
            if (!(obj is ActiveDirectoryProperties))
                return false;

            ActiveDirectoryProperties objA = (ActiveDirectoryProperties)obj;

            // Every field is compared with its own Equals, so the first difference returns false
            // at once.
            if (!OU.Equals(objA.OU))
                return false;

            if (!SyncType.Equals(objA.SyncType))
                return false;

            if (!ExcludeOU.Equals(objA.ExcludeOU))
                return false;

            if (!CredentialsId.Equals(objA.CredentialsId))
                return false;         

            if (!DeleteOption.Equals(objA.DeleteOption))
                return false;
           
            if (!CompareField.Equals(objA.CompareField))
                return false;           
            
            if (!SyncDeactivatedObjects.Equals(objA.SyncDeactivatedObjects))
                return false;

            if (!IncludeStructure.Equals(objA.IncludeStructure))
                return false;

            if (!ImportOnly.Equals(objA.ImportOnly))
                return false;

            if (!FlatSync.Equals(objA.FlatSync))
                return false;

            if (!NameMapping.Equals(objA.NameMapping))
                return false;         

            if (!Protocol.Equals(objA.Protocol))
                return false;

            // LastSync takes part in equality, so two settings that differ only in their last sync
            // time are unequal.
            if (!LastSync.Equals(objA.LastSync))
                return false;

            return true;            
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
       
        /// <summary>
        /// MemberwiseClone makes a shallow copy, but every field is a string, Guid, DateTime, bool
        /// or enum, so changing a field on the clone leaves the source unchanged.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }
      
        public enum ADSyncType 
        {
            OU, 
            Group,
            Query
        }

         /// <summary>
         /// Gives the choices for CompareField: objectSid or Name.
         /// </summary>
         public enum SyncField
         {
             objectSid,
             Name,            
         }

        public enum SyncNameMapping
        {
            NameName, 
            NameFQDN,
            FQDNFQDN,
            NameDescName,
            NameDescFQDN
        }
    }
    
    [Serializable()]
    public class CsvProperties
    {
        /// <summary>
        /// Both the path and the delimiter can be changed; the delimiter defaults to a semicolon.
        /// </summary>
        public string SourceFile = String.Empty;
        public char Delimiter = ';';
        public CloudAdminCommon.Helper.SyncOptions.SyncDeleteOptions DeleteOption;
        public SyncField CompareField;
        public bool ImportOnly;
        public bool MessageImport;
        public DateTime LastSync = DateTime.MinValue;

        /// <summary>
        /// This nested enum is a separate type from ActiveDirectoryProperties.SyncField and offers
        /// only Name.
        /// </summary>
        public enum SyncField
        {
            Name
        }
    }   
  

    /// <summary>
    /// This class stores the values read from a CSV file. 
    /// </summary>
    public class CsvConnection
    {       
        public string Name = String.Empty;
        public string Destination = String.Empty;
        public string Folder = String.Empty;
        public string Description = String.Empty;
        /// <summary>
        /// Port is an int with no default set, so it stays zero unless a value is assigned.
        /// </summary>
        public int Port;
        public string ExternalId = String.Empty;
        public Guid ImageId = Guid.Empty;
        public string Url = String.Empty;
        public string MACAddress = String.Empty;
        public string IpAddress = String.Empty;
        public ConnectionProtocols Protocol;
    }
}
