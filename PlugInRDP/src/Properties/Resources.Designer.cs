namespace PlugInRDP.Properties {
    
    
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
                    resourceMan = new global::System.Resources.ResourceManager("PlugInRDP.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static string LocalResources_CustomizeDevicesResources {
            get {
                return ResourceManager.GetString("LocalResources_CustomizeDevicesResources");
            }
        }
        
        public static string Properties_LocalResources_AudioPlayback {
            get {
                return ResourceManager.GetString("Properties_LocalResources_AudioPlayback");
            }
        }
        
        public static string Properties_LocalResources_AudioRecording {
            get {
                return ResourceManager.GetString("Properties_LocalResources_AudioRecording");
            }
        }
        
        public static string Properties_LocalResources_AudioRecording_DoNotRecord {
            get {
                return ResourceManager.GetString("Properties_LocalResources_AudioRecording_DoNotRecord");
            }
        }
        
        public static string Properties_LocalResources_AudioRecording_RecordFromThisComputer {
            get {
                return ResourceManager.GetString("Properties_LocalResources_AudioRecording_RecordFromThisComputer");
            }
        }
        
        public static string Properties_LocalResources_AudioSettings {
            get {
                return ResourceManager.GetString("Properties_LocalResources_AudioSettings");
            }
        }
        
        public static string Properties_LocalResources_Clipboard {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Clipboard");
            }
        }
        
        public static string Properties_LocalResources_Keyboard {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Keyboard");
            }
        }
        
        public static string Properties_LocalResources_KeyboardCombinations {
            get {
                return ResourceManager.GetString("Properties_LocalResources_KeyboardCombinations");
            }
        }
        
        public static string Properties_LocalResources_Keyboard_ApplyLocally {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Keyboard_ApplyLocally");
            }
        }
        
        public static string Properties_LocalResources_Keyboard_ApplyRemote {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Keyboard_ApplyRemote");
            }
        }
        
        public static string Properties_LocalResources_Keyboard_OnlyInFullScreen {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Keyboard_OnlyInFullScreen");
            }
        }
        
        public static string Properties_LocalResources_LocalDrives {
            get {
                return ResourceManager.GetString("Properties_LocalResources_LocalDrives");
            }
        }
        
        public static string Properties_LocalResources_LocalDrives2 {
            get {
                return ResourceManager.GetString("Properties_LocalResources_LocalDrives2");
            }
        }
        
        public static string Properties_LocalResources_LocalDrivesLater {
            get {
                return ResourceManager.GetString("Properties_LocalResources_LocalDrivesLater");
            }
        }
        
        public static string Properties_LocalResources_PlugAndPlay {
            get {
                return ResourceManager.GetString("Properties_LocalResources_PlugAndPlay");
            }
        }
        
        public static string Properties_LocalResources_Printer {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Printer");
            }
        }
        
        public static string Properties_LocalResources_RedirectTheFollowing {
            get {
                return ResourceManager.GetString("Properties_LocalResources_RedirectTheFollowing");
            }
        }
        
        public static string Properties_LocalResources_RemoteAudio_None {
            get {
                return ResourceManager.GetString("Properties_LocalResources_RemoteAudio_None");
            }
        }
        
        public static string Properties_LocalResources_RemoteAudio_PlayOnServer {
            get {
                return ResourceManager.GetString("Properties_LocalResources_RemoteAudio_PlayOnServer");
            }
        }
        
        public static string Properties_LocalResources_RemoteAudio_Redirect {
            get {
                return ResourceManager.GetString("Properties_LocalResources_RemoteAudio_Redirect");
            }
        }
        
        public static string Properties_LocalResources_Serial {
            get {
                return ResourceManager.GetString("Properties_LocalResources_Serial");
            }
        }
        
        public static string Properties_LocalResources_SmartCard {
            get {
                return ResourceManager.GetString("Properties_LocalResources_SmartCard");
            }
        }
    }
}
