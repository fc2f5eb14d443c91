namespace prileno.vCCAPI.Preferences
{
    /// <summary>
    /// A page of the preferences dialog.
    /// </summary>
    public interface IPreferencesTabPage
    {
        string Title { get; }

        bool LoadPreferences();

        bool SavePreferences();

        bool HasChanged();
    }

    /// <summary>
    /// A preferences page with its own help topic.
    /// </summary>
    public interface IPreferencesTabPageHelpTopic
    {
        int HelpTopicId { get; }
    }
}
