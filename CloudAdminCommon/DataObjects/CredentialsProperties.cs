namespace CloudAdminCommon.DataObjects
{
    /// <summary>
    /// Properties of a credential item; Password holds the password encrypted by vSecureIT2.
    /// </summary>
    public class CredentialsProperties
    {
        public string Username = string.Empty;
        public string Domain = string.Empty;
        public byte[] Password;
        public bool AlwaysPromptForPassword;
        public bool UseLocalComputer;
    }
}
