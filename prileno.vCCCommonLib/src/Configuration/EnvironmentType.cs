using System;

namespace prileno.vCCCommonLib.Configuration
{
    /// <summary>
    /// Enum for Factory-Environment -->Protection types
    /// Environment types as an enum
    /// </summary>
    public enum EnvironmentType
    {
        /// <summary>
        /// The numeric values may be stored in configuration or compared as numbers, so existing
        /// values must not be renumbered.
        /// </summary>
        Database = 0,
        File = 1,
        FileWin = 2,
        FilePwd = 3,
        FileStd = 4
    }

    /// <summary>
    /// Environment protection as enum; 
    /// </summary>
    public enum EnvironmentProtection
    {
        /// <summary>
        /// Numbering starts at 1, so zero is not a defined protection value.
        /// </summary>
        WindowsSID = 1,
        Password = 2,
        Standard = 3,

        // names the other parts use
        LocalPassword = Password
    }
}
