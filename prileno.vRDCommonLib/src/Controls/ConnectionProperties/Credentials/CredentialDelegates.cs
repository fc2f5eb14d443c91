namespace prileno.vRDCommonLib.Controls.ConnectionProperties.Credentials
{
    /// <summary>
    /// Creates new credentials (private or public) and gives their id, 0 when none were created.
    /// </summary>
    public delegate int ConnectionControlNew_CredentialDelegate(bool initPrivate);

    /// <summary>
    /// Edits the credentials; true when they were changed.
    /// </summary>
    public delegate bool ConnectionControlEdit_CredentialDelegate(int credentialsId);
}
