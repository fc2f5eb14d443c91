using System.ComponentModel;
using System.Windows.Forms;

namespace prileno.vCCAPI.Common
{
    /// <summary>
    /// Interface of the vCC desktop window. It will be used from the plugins.
    /// </summary>
    public interface IDesktop
    {
        /// <summary>
        /// Gets the desktop window.
        /// </summary>
        Form DesktopWindow { get; }

        /// <summary>
        /// Gets the container of the docked windows.
        /// </summary>
        ContainerControl DockContainerControl { get; }

        /// <summary>
        /// Gets the manager of the docked windows.
        /// </summary>
        Component SandDockManager { get; }

        /// <summary>
        /// Gets the manager of the bars and menus.
        /// </summary>
        Component DotNetBarManager { get; }

        /// <summary>
        /// Gets if the expert mode is on.
        /// </summary>
        bool ExpertMode { get; }

        /// <summary>
        /// Sets the title of the desktop window.
        /// </summary>
        void SetTitle(string title);

        /// <summary>
        /// Shows or hides the tree of the topics.
        /// </summary>
        void ShowTreeviewControl(bool show);

        /// <summary>
        /// Selects the topic of the given type.
        /// </summary>
        void ChangeTopic(TopicTypes topicType);

        /// <summary>
        /// Refreshes the tree of a topic.
        /// </summary>
        void RefreshTreeView(TopicTypes topicType);

        /// <summary>
        /// Refreshes the tree of a topic, with or without its user interface.
        /// </summary>
        void RefreshTreeView(TopicTypes topicType, bool withoutUIRefresh);

        /// <summary>
        /// Refreshes the tree of a topic below a node.
        /// </summary>
        void RefreshTreeView(TopicTypes topicType, TreeNode startNode);

        /// <summary>
        /// Closes the desktop.
        /// </summary>
        void ExitApplication();

        void SetProgressBarVisible(bool visible);

        void SetProgressBarText(string text);

        void SetProgressBarPercentage(int percentage);

        void SaveProgressBarText();

        void RestoreProgressBarText();
    }

    /// <summary>
    /// A tab page that gets the window messages of the desktop.
    /// </summary>
    public interface IDesktopWndProc
    {
        void _WndProc(ref Message m);
    }
}
