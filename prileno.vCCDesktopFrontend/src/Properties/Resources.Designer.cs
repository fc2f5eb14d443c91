namespace prileno.vCCDesktopFrontend.Properties {
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("prileno.vCCDesktopFrontend.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        internal static string DialogSecurityGroups_ButtonAddADUser {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddADUser");
            }
        }
        
        internal static string DialogSecurityGroups_ButtonAddInternalUsername {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddInternalUsername");
            }
        }
        
        internal static string DialogSecurityGroups_ButtonAddLocalAccount {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddLocalAccount");
            }
        }
        
        internal static string DialogSecurityGroups_ButtonAddSecurityGroup {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddSecurityGroup");
            }
        }
        
        internal static string DialogSecurityGroups_ButtonDetails {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonDetails");
            }
        }
        
        internal static string DialogSecurityGroups_ButtonRename {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonRename");
            }
        }
        
        internal static string DialogSecurityGroups_ColumnDescription {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ColumnDescription");
            }
        }
        
        internal static string DialogSecurityGroups_ColumnName {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ColumnName");
            }
        }
        
        internal static string DialogSecurityGroups_GroupNameAlreadyExists {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_GroupNameAlreadyExists");
            }
        }
        
        internal static string DialogSecurityGroups_Title {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_Title");
            }
        }
    }
}
