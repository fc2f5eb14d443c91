namespace PlugInSSHTelnet.Properties {
    
    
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
                    resourceMan = new global::System.Resources.ResourceManager("PlugInSSHTelnet.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string ComboBox_None_Text {
            get {
                return ResourceManager.GetString("ComboBox_None_Text");
            }
        }
        
        public static string Properties_AppendLogfile {
            get {
                return ResourceManager.GetString("Properties_AppendLogfile");
            }
        }
        
        public static string Properties_Compression {
            get {
                return ResourceManager.GetString("Properties_Compression");
            }
        }
        
        public static string Properties_ConfigurePutty {
            get {
                return ResourceManager.GetString("Properties_ConfigurePutty");
            }
        }
        
        public static string Properties_General_Caption {
            get {
                return ResourceManager.GetString("Properties_General_Caption");
            }
        }
        
        public static string Properties_Log_Caption {
            get {
                return ResourceManager.GetString("Properties_Log_Caption");
            }
        }
        
        public static string Properties_Logfile {
            get {
                return ResourceManager.GetString("Properties_Logfile");
            }
        }
        
        public static string Properties_Port {
            get {
                return ResourceManager.GetString("Properties_Port");
            }
        }
        
        public static string Properties_PuttyStore {
            get {
                return ResourceManager.GetString("Properties_PuttyStore");
            }
        }
        
        public static string Properties_Putty_Caption {
            get {
                return ResourceManager.GetString("Properties_Putty_Caption");
            }
        }
        
        public static string Properties_Session {
            get {
                return ResourceManager.GetString("Properties_Session");
            }
        }
        
        public static string PuttyStoreCheckAll {
            get {
                return ResourceManager.GetString("PuttyStoreCheckAll");
            }
        }
        
        public static string PuttyStoreCopyOverwrite {
            get {
                return ResourceManager.GetString("PuttyStoreCopyOverwrite");
            }
        }
        
        public static string PuttyStoreCopyOverwriteDetails {
            get {
                return ResourceManager.GetString("PuttyStoreCopyOverwriteDetails");
            }
        }
        
        public static string PuttyStoreCopySuccessful {
            get {
                return ResourceManager.GetString("PuttyStoreCopySuccessful");
            }
        }
        
        public static string PuttyStoreCopySuccessfulDetails {
            get {
                return ResourceManager.GetString("PuttyStoreCopySuccessfulDetails");
            }
        }
        
        public static string PuttyStoreCopyToDatastore {
            get {
                return ResourceManager.GetString("PuttyStoreCopyToDatastore");
            }
        }
        
        public static string PuttyStoreCopyToRegistry {
            get {
                return ResourceManager.GetString("PuttyStoreCopyToRegistry");
            }
        }
        
        public static string PuttyStoreDatasource {
            get {
                return ResourceManager.GetString("PuttyStoreDatasource");
            }
        }
        
        public static string PuttyStoreInfo {
            get {
                return ResourceManager.GetString("PuttyStoreInfo");
            }
        }
        
        public static string PuttyStoreRegistry {
            get {
                return ResourceManager.GetString("PuttyStoreRegistry");
            }
        }
        
        public static string PuttyStoreRemoveFailed {
            get {
                return ResourceManager.GetString("PuttyStoreRemoveFailed");
            }
        }
        
        public static string PuttyStoreSaveFailed {
            get {
                return ResourceManager.GetString("PuttyStoreSaveFailed");
            }
        }
        
        public static string PuttyStoreTitle {
            get {
                return ResourceManager.GetString("PuttyStoreTitle");
            }
        }
        
        public static string PuttyStoreUncheckAll {
            get {
                return ResourceManager.GetString("PuttyStoreUncheckAll");
            }
        }
    }
}
