namespace CloudAdminResources {
    
    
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
                    resourceMan = new global::System.Resources.ResourceManager("CloudAdminCommon.CloudAdminResources.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string ButtonAdd {
            get {
                return ResourceManager.GetString("ButtonAdd");
            }
        }
        
        public static string ButtonAddWithDots {
            get {
                return ResourceManager.GetString("ButtonAddWithDots");
            }
        }
        
        public static string ButtonBrowse {
            get {
                return ResourceManager.GetString("ButtonBrowse");
            }
        }
        
        public static string ButtonCancel {
            get {
                return ResourceManager.GetString("ButtonCancel");
            }
        }
        
        public static string ButtonClose {
            get {
                return ResourceManager.GetString("ButtonClose");
            }
        }
        
        public static string ButtonOK {
            get {
                return ResourceManager.GetString("ButtonOK");
            }
        }
        
        public static string ButtonRemove {
            get {
                return ResourceManager.GetString("ButtonRemove");
            }
        }
        
        public static string Button_CommandLineSync {
            get {
                return ResourceManager.GetString("Button_CommandLineSync");
            }
        }
        
        public static string Error {
            get {
                return ResourceManager.GetString("Error");
            }
        }
        
        public static string Information {
            get {
                return ResourceManager.GetString("Information");
            }
        }
        
        public static string Sync_DeleteOptionDelete {
            get {
                return ResourceManager.GetString("Sync_DeleteOptionDelete");
            }
        }
        
        public static string Sync_DeleteOptionIgnore {
            get {
                return ResourceManager.GetString("Sync_DeleteOptionIgnore");
            }
        }
        
        public static string Sync_DeleteOptionShowDeleteIcon {
            get {
                return ResourceManager.GetString("Sync_DeleteOptionShowDeleteIcon");
            }
        }
        
        public static string Sync_DeleteOptions {
            get {
                return ResourceManager.GetString("Sync_DeleteOptions");
            }
        }
        
        public static string Sync_Freeware_NotAllowed {
            get {
                return ResourceManager.GetString("Sync_Freeware_NotAllowed");
            }
        }
        
        public static string Sync_SyncDeactivatedObjects {
            get {
                return ResourceManager.GetString("Sync_SyncDeactivatedObjects");
            }
        }
        
        public static string Sync_SynchNow {
            get {
                return ResourceManager.GetString("Sync_SynchNow");
            }
        }
        
        public static string Sync_SynchSubFolders {
            get {
                return ResourceManager.GetString("Sync_SynchSubFolders");
            }
        }
        
        public static string Warning {
            get {
                return ResourceManager.GetString("Warning");
            }
        }
    }
}
