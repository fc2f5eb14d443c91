using System;

namespace prileno.vCCCommonLib.Factory
{
    /// <summary>
    /// The values of one user setting (UserSettingTypes); what each holds is up to the setting.
    /// </summary>
    public class UserSetting
    {
        public bool UserSettingExists { get; set; }
        public int UserSetting1 { get; set; }
        public int UserSetting2 { get; set; }
        public int UserSetting3 { get; set; }
        public string UserSetting4 { get; set; } = string.Empty;
        public DateTime UserSetting5 { get; set; }
    }
}
