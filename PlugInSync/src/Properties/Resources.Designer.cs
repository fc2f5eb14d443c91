namespace PlugInSync.Properties {
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public partial class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("PlugInSync.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string Error_CSV_Import {
            get {
                return ResourceManager.GetString("Error_CSV_Import");
            }
        }
        
        public static string FileNotSpecified {
            get {
                return ResourceManager.GetString("FileNotSpecified");
            }
        }
        
        public static string OUNotSpecified {
            get {
                return ResourceManager.GetString("OUNotSpecified");
            }
        }
        
        public static string Properties_ADSyncType {
            get {
                return ResourceManager.GetString("Properties_ADSyncType");
            }
        }
        
        public static string Properties_Credentials {
            get {
                return ResourceManager.GetString("Properties_Credentials");
            }
        }
        
        public static string Properties_FlatSync {
            get {
                return ResourceManager.GetString("Properties_FlatSync");
            }
        }
        
        public static string Properties_Group {
            get {
                return ResourceManager.GetString("Properties_Group");
            }
        }
        
        public static string Properties_OU {
            get {
                return ResourceManager.GetString("Properties_OU");
            }
        }
        
        public static string Properties_OUExcludes {
            get {
                return ResourceManager.GetString("Properties_OUExcludes");
            }
        }
        
        public static string Properties_Options {
            get {
                return ResourceManager.GetString("Properties_Options");
            }
        }
        
        public static string Properties_Protocol {
            get {
                return ResourceManager.GetString("Properties_Protocol");
            }
        }
        
        public static string Properties_Query {
            get {
                return ResourceManager.GetString("Properties_Query");
            }
        }
        
        public static string Properties_Source {
            get {
                return ResourceManager.GetString("Properties_Source");
            }
        }
        
        public static string Properties_SyncMapping {
            get {
                return ResourceManager.GetString("Properties_SyncMapping");
            }
        }
        
        public static string Properties_SyncMapping_FQDNFQDN {
            get {
                return ResourceManager.GetString("Properties_SyncMapping_FQDNFQDN");
            }
        }
        
        public static string Properties_SyncMapping_NameDescFQDN {
            get {
                return ResourceManager.GetString("Properties_SyncMapping_NameDescFQDN");
            }
        }
        
        public static string Properties_SyncMapping_NameDescName {
            get {
                return ResourceManager.GetString("Properties_SyncMapping_NameDescName");
            }
        }
        
        public static string Properties_SyncMapping_NameFQDN {
            get {
                return ResourceManager.GetString("Properties_SyncMapping_NameFQDN");
            }
        }
        
        public static string Properties_SyncMapping_NameName {
            get {
                return ResourceManager.GetString("Properties_SyncMapping_NameName");
            }
        }
        
        public static string Properties_SyncType_Group {
            get {
                return ResourceManager.GetString("Properties_SyncType_Group");
            }
        }
        
        public static string Properties_SyncType_OU {
            get {
                return ResourceManager.GetString("Properties_SyncType_OU");
            }
        }
        
        public static string Properties_SynchField {
            get {
                return ResourceManager.GetString("Properties_SynchField");
            }
        }
        
        public static string RunSyncAreYouSure {
            get {
                return ResourceManager.GetString("RunSyncAreYouSure");
            }
        }
        
        public static string RunSyncTitle {
            get {
                return ResourceManager.GetString("RunSyncTitle");
            }
        }
        
        public static string SyncErrorReadingCreds {
            get {
                return ResourceManager.GetString("SyncErrorReadingCreds");
            }
        }
        
        public static string SyncErrorReadingFromAD {
            get {
                return ResourceManager.GetString("SyncErrorReadingFromAD");
            }
        }
        
        public static string SyncExcludeOU_Title {
            get {
                return ResourceManager.GetString("SyncExcludeOU_Title");
            }
        }
        
        public static string Sync_SaveFailedDetails {
            get {
                return ResourceManager.GetString("Sync_SaveFailedDetails");
            }
        }
        
        public static string Sync_SaveFailedTitle {
            get {
                return ResourceManager.GetString("Sync_SaveFailedTitle");
            }
        }
    }
}
