namespace PlugInVMware.Properties {
    
    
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
                    resourceMan = new global::System.Resources.ResourceManager("PlugInVMware.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string Connection_MenuExtension_SendCtrlAltDel {
            get {
                return ResourceManager.GetString("Connection_MenuExtension_SendCtrlAltDel");
            }
        }
        
        public static string CredsWithPasswordPromptSpecified {
            get {
                return ResourceManager.GetString("CredsWithPasswordPromptSpecified");
            }
        }
        
        public static string MenuItem_EsxPause {
            get {
                return ResourceManager.GetString("MenuItem_EsxPause");
            }
        }
        
        public static string MenuItem_EsxReboot {
            get {
                return ResourceManager.GetString("MenuItem_EsxReboot");
            }
        }
        
        public static string MenuItem_EsxReset {
            get {
                return ResourceManager.GetString("MenuItem_EsxReset");
            }
        }
        
        public static string MenuItem_EsxShutdown {
            get {
                return ResourceManager.GetString("MenuItem_EsxShutdown");
            }
        }
        
        public static string MenuItem_EsxStart {
            get {
                return ResourceManager.GetString("MenuItem_EsxStart");
            }
        }
        
        public static string MenuItem_EsxStop {
            get {
                return ResourceManager.GetString("MenuItem_EsxStop");
            }
        }
        
        public static string NoCredsSpecified {
            get {
                return ResourceManager.GetString("NoCredsSpecified");
            }
        }
        
        public static string NoEsxHostSpecified {
            get {
                return ResourceManager.GetString("NoEsxHostSpecified");
            }
        }
        
        public static string NoHyperVHostSpecified {
            get {
                return ResourceManager.GetString("NoHyperVHostSpecified");
            }
        }
        
        public static string NoValidEsxServer {
            get {
                return ResourceManager.GetString("NoValidEsxServer");
            }
        }
        
        public static string SyncTitle_NotPossible {
            get {
                return ResourceManager.GetString("SyncTitle_NotPossible");
            }
        }
        
        public static string Sync_Error {
            get {
                return ResourceManager.GetString("Sync_Error");
            }
        }
    }
}
