namespace prileno.vCCAPI.Wizard
{
    /// <summary>
    /// A page of a wizard dialog.
    /// </summary>
    public interface IWizardUserControl
    {
        /// <summary>
        /// Gets the title shown in the header of the wizard.
        /// </summary>
        string HeaderTitle { get; }

        /// <summary>
        /// Gets the description shown in the header of the wizard.
        /// </summary>
        string HeaderDescription { get; }

        /// <summary>
        /// Gets if the page is a welcome page without header.
        /// </summary>
        bool WelcomePage { get; }

        /// <summary>
        /// Checks the input of the page before the wizard goes on.
        /// </summary>
        /// <returns>true if the input is valid</returns>
        bool ValidateDetails();
    }

    /// <summary>
    /// A wizard page that is told when it is shown.
    /// </summary>
    public interface IWizardUserControlActivated
    {
        void UserControlActivated();
    }

    /// <summary>
    /// A wizard page that is told when it is shown completely.
    /// </summary>
    public interface IWizardUserControlActivateFinished
    {
        void UserControlActivateFinished();
    }

    /// <summary>
    /// A wizard page that gets its wizard dialog.
    /// </summary>
    public interface IWizardUserControlAccessParent
    {
        IDialogWizardTemplate WizardTemplate { get; set; }
    }

    /// <summary>
    /// A wizard page with its own text in the navigation.
    /// </summary>
    public interface IWizardUserControlNavigation
    {
        string NavigationText { get; }
    }

    /// <summary>
    /// A wizard page that is asked before the wizard closes.
    /// </summary>
    public interface IWizardClosing
    {
        /// <returns>false keeps the wizard open</returns>
        bool WizardClosing();
    }

    /// <summary>
    /// The wizard dialog that shows the pages.
    /// </summary>
    public interface IDialogWizardTemplate
    {
    }
}
