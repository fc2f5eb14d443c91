namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Settings of the user that outlive the session: the login window and the last login.
    /// </summary>
    public class Profile
    {
        public Helper.WindowProperties LoginWindow;
        public string LastLoginDomain = string.Empty;
        public int LastLoginType;
        public string LastLoginUsername = string.Empty;
        public bool LastLoginIntegrated;
    }

    public static class ProfileAccessor
    {
        public static Profile Profile = new Profile();
    }
}
