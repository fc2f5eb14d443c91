namespace prileno.vRDCommonLib.Controls.FolderProperties
{
    /// <summary>
    /// Creates new credentials (private or public) and gives their id, 0 when none were created.
    /// </summary>
    public delegate int FolderControlNew_CredentialDelegate(bool initPrivate);

    /// <summary>
    /// Edits the credentials; true when they were changed.
    /// </summary>
    public delegate bool FolderControlEdit_CredentialDelegate(int credentialsId);
}
