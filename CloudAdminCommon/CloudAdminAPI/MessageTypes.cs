namespace CloudAdminAPI.Access
{
    /// <summary>
    /// Kinds of message.
    /// </summary>
    public enum MessageTypes
    {
        Information,
        Error
    }
}
