/*
 * Holds the start-up options and fills them from the command-line array in ReadArguments. Each
 * argument is lowercased and searched for every known option text; a match writes the text left
 * after removing that option's prefix into a public field, or switches a flag on. Options that are
 * absent leave their defaults: empty strings, false and 0. A later argument for the same option
 * overwrites an earlier one, so the last one wins. The caller reads the fields once ReadArguments
 * has returned, and false means the /? help box was shown.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// Klasse für die Command-Line-Parameter
    /// </summary>
    public class CmdLineArguments
    {
        /// <summary>
        /// Pfad für die Tracefile
        /// </summary>
        public string TraceFile = string.Empty;
        /// <summary>
        /// Pfad für die Installfile
        /// </summary>
        public string InstallFile = string.Empty;
        /// <summary>
        /// Instanzname, der beim Start geladen werden soll
        /// </summary>
        public string StartInstance = string.Empty;
        /// <summary>
        /// Pfad zur Konfigurationsdatei
        /// </summary>
        public string ConfigFile = string.Empty;
        /// <summary>
        /// Pfad zur Profilfile
        /// </summary>
        public string ProfileFile = string.Empty;
        /// <summary>
        /// Pfad zur der Einstellungsdatei
        /// </summary>
        public string SettingsFile = string.Empty;
        /// <summary>
        /// PassThroughoption: überschreibt die PassTrough-Einstellung
        /// </summary>
        public string PassThrough = string.Empty;
        /// <summary>
        /// Benutzername zur automatischen Anmeldung
        /// </summary>
        public string LoginUsername = string.Empty;
        /// <summary>
        /// Passwort zur automatischen Anmeldung
        /// </summary>
        public string LoginPassword = string.Empty;
        /// <summary>
        /// Domain zur automatischen Anmeldung
        /// </summary>
        public string LoginDomain = string.Empty;
        /// <summary>
        /// IntegratedOption zur automatischen Anmeldung
        /// </summary>
        public string LoginIntegrated = string.Empty;
        /// <summary>
        /// Direkte Datenbankverbindung
        /// </summary>
        public string DCS = string.Empty;
        /// <summary>
        /// Automatische Verbindung zur Datenbank
        /// </summary>
        public bool LoginSubmit;

        /// <summary>
        /// Set from /cloneid:, and the value keeps its original case.
        /// </summary>
        public string CloneId = string.Empty;

        /// <summary>
        /// Set from /clonename:, and the value keeps its original case.
        /// </summary>
        public string CloneName = string.Empty;

        /// <summary>
        /// Set by /tni. Like every flag here, ReadArguments only ever switches it on and never back
        /// to false, so calling it twice keeps earlier flags.
        /// </summary>
        public bool TreeNodeInfo;

        /// <summary>
        /// Set by any argument containing /noenv.
        /// </summary>
        public bool NoEnvironmentSwitch;

        public bool CheckVersion;

        /// <summary>
        /// Set by /novideo.
        /// </summary>
        public bool NoVideoRecording;

        /// <summary>
        /// Set by /upgradesilent.
        /// </summary>
        public bool UpgradeSilent;

        /// <summary>
        /// Set by /onlyoneinstance.
        /// </summary>
        public bool OnlyOneInstance;

        /// <summary>
        /// From /sqlcmdtimeout:. It stays 0 when the option is missing or its value is not a valid
        /// Int32.
        /// </summary>
        public int SqlCmdTimeOut;

        /// <summary>
        /// Auslesen der CommandLine-Strings
        /// </summary>
        /// <param name="args"></param>
        public bool ReadArguments(string[] args)
        {
            // A null array succeeds with all defaults kept. An empty array runs the loop zero
            // times and also returns true.
            if (args == null) return true;
            // No else-if chain is used, so each argument is tested against every option and one
            // argument can set several fields. A value containing another option's text, such as a
            // path with /tni in it, also triggers that option.
            foreach (string arg in args)
            {
                if (arg.ToLower().IndexOf("/trace:") >= 0)
                {
                    // Unlike the other options, the whole value is lowercased and every occurrence
                    // of the prefix is removed, so "/TRACE:C:\Logs\A.log" becomes "c:\logs\a.log".
                    TraceFile = arg.ToLower().Replace("/trace:", String.Empty);
                }
                if (arg.ToLower().IndexOf("/createdb:") >= 0)
                {
                    // The index found in the lowercased copy is applied to the original argument,
                    // and only the prefix is cut out. The value keeps its case and any text before
                    // the prefix stays, so "x/createdb:Db.sql" gives "xDb.sql".
                    InstallFile = arg.Remove(arg.ToLower().IndexOf("/createdb:"), "/createdb:".Length);
                }
                if (arg.ToLower().IndexOf("/instance:") >= 0)
                {
                    // "/Instance:Prod" gives "Prod". A second /instance: argument replaces the
                    // first.
                    StartInstance = arg.Remove(arg.ToLower().IndexOf("/instance:"), "/instance:".Length);
                }
                if (arg.ToLower().IndexOf("/passthrough:") >= 0)
                {
                    PassThrough = arg.Remove(arg.ToLower().IndexOf("/passthrough:"), "/passthrough:".Length);
                }
                if (arg.ToLower().IndexOf("/loginusername:") >= 0)
                {
                    LoginUsername = arg.Remove(arg.ToLower().IndexOf("/loginusername:"), "/loginusername:".Length);
                }
                if (arg.ToLower().IndexOf("/loginpassword:") >= 0)
                {
                    LoginPassword = arg.Remove(arg.ToLower().IndexOf("/loginpassword:"), "/loginpassword:".Length);
                }
                if (arg.ToLower().IndexOf("/logindomain:") >= 0)
                {
                    LoginDomain = arg.Remove(arg.ToLower().IndexOf("/logindomain:"), "/logindomain:".Length);
                }
                if (arg.ToLower().IndexOf("/loginintegrated:") >= 0)
                {
                    LoginIntegrated = arg.Remove(arg.ToLower().IndexOf("/loginintegrated:"), "/loginintegrated:".Length);
                }
                if (arg.ToLower().IndexOf("/dcs:") >= 0)
                {
                    DCS = arg.Remove(arg.ToLower().IndexOf("/dcs:"), "/dcs:".Length);
                }
                // /loginsubmit has no value part, so its presence alone sets the flag.
                if (arg.ToLower().IndexOf("/loginsubmit") >= 0)
                {
                    LoginSubmit = true;
                }
                if (arg.ToLower().IndexOf("/cloneid:") >= 0)
                {
                    CloneId = arg.Remove(arg.ToLower().IndexOf("/cloneid:"), "/cloneid:".Length);
                }
                if (arg.ToLower().IndexOf("/clonename:") >= 0)
                {
                    CloneName = arg.Remove(arg.ToLower().IndexOf("/clonename:"), "/clonename:".Length);
                }
                if (arg.ToLower().IndexOf("/sqlcmdtimeout:") >= 0)
                {
                    try
                    {
                        // Convert.ToInt32 throws FormatException for empty or non-numeric text and
                        // OverflowException for values outside Int32. The catch swallows both, so
                        // parsing goes on and the field keeps its prior value: "/sqlcmdtimeout:90"
                        // gives 90, while "/sqlcmdtimeout:abc" leaves 0.
                        SqlCmdTimeOut = Convert.ToInt32(arg.Remove(arg.ToLower().IndexOf("/sqlcmdtimeout:"), "/sqlcmdtimeout:".Length));
                    }
                    catch (Exception) { }
                }
                if (arg.ToLower().IndexOf("/configfile:") >= 0)
                {
                    ConfigFile = arg.Remove(arg.ToLower().IndexOf("/configfile:"), "/configfile:".Length);
                }
                if (arg.ToLower().IndexOf("/profilefile:") >= 0)
                {
                    ProfileFile = arg.Remove(arg.ToLower().IndexOf("/profilefile:"), "/profilefile:".Length);
                }
                if (arg.ToLower().IndexOf("/settingsfile:") >= 0)
                {
                    SettingsFile = arg.Remove(arg.ToLower().IndexOf("/settingsfile:"), "/settingsfile:".Length);
                }
                // This is a substring test, so longer words beginning with /noenv match as well.
                if (arg.ToLower().IndexOf("/noenv") >= 0)
                {
                    NoEnvironmentSwitch = true;
                }
                if (arg.ToLower().IndexOf("/novideo") >= 0)
                {
                    NoVideoRecording = true;
                }
                if (arg.ToLower().IndexOf("/onlyoneinstance") >= 0)
                {
                    OnlyOneInstance = true;
                }
                if (arg.ToLower().IndexOf("/upgradesilent") >= 0)
                {
                    UpgradeSilent = true;
                }
                if (arg.ToLower().IndexOf("/tni") >= 0)
                {
                    TreeNodeInfo = true;
                }
                // /? is checked last in the loop. By then, options in the same argument and in all
                // earlier arguments are already stored.
                if (arg.ToLower().IndexOf("/?") >= 0)
                {
                    // Shows a modal Windows Forms box captioned with Application.ProductName, and
                    // it blocks until the user closes it.
                    MessageBox.Show("Command line options:" + Environment.NewLine + Environment.NewLine +
                        "/instance:<InstanceName>       Starts the program with the given environment" + Environment.NewLine +
                        "/profilefile:<Profilefile>     Open the specified 'profile file'" + Environment.NewLine +
                        "/configfile:<Configfile>       Open the specified 'environment configuration file'" + Environment.NewLine +
                        "/settingsfile:<Settingsfile>   Open the specified 'application settings file'" + Environment.NewLine +
                        "/dcs:<connection string>       Open the specified database with the given database connection string" + Environment.NewLine +
                        "/noenv                         Prevents launch of environment wizard" + Environment.NewLine +
                        "/novideo                       Prevents recording of videos" + Environment.NewLine +
                        "/upgradesilent                 If upgrade of file datasource is necressary upgrade silent" + Environment.NewLine +
                        "/loginusername:<username>      Set 'username' in login dialog" + Environment.NewLine +
                        "/loginpassword:<password>      Set 'password' in login dialog" + Environment.NewLine +
                        "/logindomain:<domain>          Set 'domain' in login dialog" + Environment.NewLine +
                        "/loginintegrated:<true/false>  Set option 'Integrated' in login dialog" + Environment.NewLine +
                        "/loginsubmit                   Submit the login informations to automatically log in" + Environment.NewLine +
                        "/passthrough:<true/false>      Starts the application and overrides 'Pass-through' setting", Application.ProductName);

                    // Returning here leaves every argument after the one containing /? unread.
                    return false;
                }
            }
            // Reached only when no argument contained /?, after all arguments have been processed.
            return true;
        }
    }
}
