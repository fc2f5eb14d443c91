/*
 * Bundles cached items, configuration keys, preferences, assigned group ids and a parent-child
 * table into one serialisable object. The dictionary is marked XmlIgnore and travels through
 * CachedParentChildPairs instead, as a flat array of alternating keys and values.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using prileno.vCCCommonLib.Security;

namespace prileno.vRDCommonLib.Params
{
    /// <summary>
    /// What the database store keeps for working offline: the cached items, the configuration and
    /// preferences, and the security tables.
    /// </summary>
    [Serializable]
    public class OfflineData
    {
        public List<ConnectionParams> CachedConnections;
        public List<CredentialsParams> CachedCredentials;
        public List<ExternalAppParams> CachedExternalApps;
        public List<FolderParams> CachedFolders;
        public List<IconParams> CachedIcons;
        public List<ConfigKeyParams> CachedConfigKeys;
        public List<ConfigKeyParams> CachedPreferences;
        public List<int> CachedAssignedGroups;

        /// <summary>
        /// XmlSerializer cannot write a Dictionary, so this field is left out and rebuilt by the
        /// setter below.
        /// </summary>
        [XmlIgnore]
        public Dictionary<SecurityDataItem, SecurityDataItem> CachedParentChildTable;

        /// <summary>
        /// CachedParentChildTable for the XML file: each item followed by its parent.
        /// </summary>
        public SecurityDataItem[] CachedParentChildPairs
        {
            get
            {
                // Example: the table {A→P, B→Q} gives [A, P, B, Q], and a null table gives an
                // empty array.
                List<SecurityDataItem> pairs = new List<SecurityDataItem>();
                if (CachedParentChildTable != null)
                {
                    foreach (KeyValuePair<SecurityDataItem, SecurityDataItem> pair in CachedParentChildTable)
                    {
                        pairs.Add(pair.Key);
                        pairs.Add(pair.Value);
                    }
                }
                return pairs.ToArray();
            }
            set
            {
                // Replaces the whole table. An odd last item has no partner and is dropped, and a
                // repeated key keeps its later value.
                CachedParentChildTable = new Dictionary<SecurityDataItem, SecurityDataItem>();
                for (int i = 0; i + 1 < value.Length; i += 2)
                    CachedParentChildTable[value[i]] = value[i + 1];
            }
        }
    }
}
