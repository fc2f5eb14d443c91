namespace CloudAdminUI.Properties {
    
    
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
                    resourceMan = new global::System.Resources.ResourceManager("CloudAdminUI.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string ButtonLogin {
            get {
                return ResourceManager.GetString("ButtonLogin");
            }
        }
        
        public static string DialogAuthorization_LocalAccountInfo_WrongFormat {
            get {
                return ResourceManager.GetString("DialogAuthorization_LocalAccountInfo_WrongFormat");
            }
        }
        
        public static string DialogSecurityGroups_ButtonAddADUser {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddADUser");
            }
        }
        
        public static string DialogSecurityGroups_ButtonAddInternalUsername {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddInternalUsername");
            }
        }
        
        public static string DialogSecurityGroups_ButtonAddLocalAccount {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddLocalAccount");
            }
        }
        
        public static string DialogSecurityGroups_ButtonAddSecurityGroup {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonAddSecurityGroup");
            }
        }
        
        public static string DialogSecurityGroups_ButtonCopy {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonCopy");
            }
        }
        
        public static string DialogSecurityGroups_ButtonDetails {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonDetails");
            }
        }
        
        public static string DialogSecurityGroups_ButtonRename {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ButtonRename");
            }
        }
        
        public static string DialogSecurityGroups_ColumnDescription {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ColumnDescription");
            }
        }
        
        public static string DialogSecurityGroups_ColumnName {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_ColumnName");
            }
        }
        
        public static string DialogSecurityGroups_DeleteGroup {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_DeleteGroup");
            }
        }
        
        public static string DialogSecurityGroups_DeleteGroupUser {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_DeleteGroupUser");
            }
        }
        
        public static string DialogSecurityGroups_DeleteLastGroupUser {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_DeleteLastGroupUser");
            }
        }
        
        public static string DialogSecurityGroups_GroupNameAlreadyExists {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_GroupNameAlreadyExists");
            }
        }
        
        public static string DialogSecurityGroups_Title {
            get {
                return ResourceManager.GetString("DialogSecurityGroups_Title");
            }
        }
        
        public static string LoginType_UsernamePassword {
            get {
                return ResourceManager.GetString("LoginType_UsernamePassword");
            }
        }
        
        public static string LoginType_WindowsAccount {
            get {
                return ResourceManager.GetString("LoginType_WindowsAccount");
            }
        }
        
        public static string Login_ChangePassword {
            get {
                return ResourceManager.GetString("Login_ChangePassword");
            }
        }
        
        public static string Login_ConnectOffline {
            get {
                return ResourceManager.GetString("Login_ConnectOffline");
            }
        }
        
        public static string Login_Domain {
            get {
                return ResourceManager.GetString("Login_Domain");
            }
        }
        
        public static string Login_Environment {
            get {
                return ResourceManager.GetString("Login_Environment");
            }
        }
        
        public static string Login_Failed_Header {
            get {
                return ResourceManager.GetString("Login_Failed_Header");
            }
        }
        
        public static string Login_Failed_WrongPassword {
            get {
                return ResourceManager.GetString("Login_Failed_WrongPassword");
            }
        }
        
        public static string Login_Header {
            get {
                return ResourceManager.GetString("Login_Header");
            }
        }
        
        public static string Login_Integrated {
            get {
                return ResourceManager.GetString("Login_Integrated");
            }
        }
        
        public static string Login_LoginType {
            get {
                return ResourceManager.GetString("Login_LoginType");
            }
        }
        
        public static string Login_Password {
            get {
                return ResourceManager.GetString("Login_Password");
            }
        }
        
        public static string Login_Username {
            get {
                return ResourceManager.GetString("Login_Username");
            }
        }
        
        public static string Navigation_CollapseAll {
            get {
                return ResourceManager.GetString("Navigation_CollapseAll");
            }
        }
        
        public static string Navigation_ExpandAll {
            get {
                return ResourceManager.GetString("Navigation_ExpandAll");
            }
        }
        
        public static string Navigation_Watermark_Search {
            get {
                return ResourceManager.GetString("Navigation_Watermark_Search");
            }
        }
        
        public static string OfflineStart_ContinueOfflineExitDetails {
            get {
                return ResourceManager.GetString("OfflineStart_ContinueOfflineExitDetails");
            }
        }
        
        public static string OfflineStart_ContinueOfflineExitTitle {
            get {
                return ResourceManager.GetString("OfflineStart_ContinueOfflineExitTitle");
            }
        }
        
        public static string UserAdministration_Column_Username {
            get {
                return ResourceManager.GetString("UserAdministration_Column_Username");
            }
        }
        
        public static string UserAdministration_Delete {
            get {
                return ResourceManager.GetString("UserAdministration_Delete");
            }
        }
        
        public static string UserAdministration_DeleteDetails {
            get {
                return ResourceManager.GetString("UserAdministration_DeleteDetails");
            }
        }
        
        public static string UserAdministration_DeleteTitle {
            get {
                return ResourceManager.GetString("UserAdministration_DeleteTitle");
            }
        }
        
        public static string UserAdministration_Group_InternalUser {
            get {
                return ResourceManager.GetString("UserAdministration_Group_InternalUser");
            }
        }
        
        public static string UserAdministration_Group_LocalAccount {
            get {
                return ResourceManager.GetString("UserAdministration_Group_LocalAccount");
            }
        }
        
        public static string UserAdministration_Group_WindowsAccount {
            get {
                return ResourceManager.GetString("UserAdministration_Group_WindowsAccount");
            }
        }
        
        public static string UserAdministration_Info {
            get {
                return ResourceManager.GetString("UserAdministration_Info");
            }
        }
        
        public static string UserAdministration_ResetPassword {
            get {
                return ResourceManager.GetString("UserAdministration_ResetPassword");
            }
        }
        
        public static string UserAdministration_ResetPasswordDetails {
            get {
                return ResourceManager.GetString("UserAdministration_ResetPasswordDetails");
            }
        }
        
        public static string UserAdministration_ResetPasswordTitle {
            get {
                return ResourceManager.GetString("UserAdministration_ResetPasswordTitle");
            }
        }
        
        public static string UserAdministration_Title {
            get {
                return ResourceManager.GetString("UserAdministration_Title");
            }
        }
    }
}
