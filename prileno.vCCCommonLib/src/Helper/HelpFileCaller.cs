using System.IO;
using System.Windows.Forms;

namespace prileno.vCCCommonLib.Helper
{
    /// <summary>
    /// Opens the program's help file (vCCHelp.chm beside the program) at a topic or page.
    /// </summary>
    public static class HelpFileCaller
    {
        public static string HelpFile
        {
            get { return Path.Combine(Application.StartupPath, "vCCHelp.chm"); }
        }

        public static void OpenHelpTopic(long topicId)
        {
            Help.ShowHelp(null, HelpFile, HelpNavigator.TopicId, topicId.ToString());
        }

        /// <summary>
        /// Opens a page of the help file; an empty page opens its contents.
        /// </summary>
        public static void OpenHelpPage(string page)
        {
            if (string.IsNullOrEmpty(page))
            {
                Help.ShowHelp(null, HelpFile, HelpNavigator.TableOfContents);
            }
            else
            {
                Help.ShowHelp(null, HelpFile, HelpNavigator.Topic, page);
            }
        }
    }

    /// <summary>
    /// Button looks shared by the dialogs.
    /// </summary>
    public static class CustomButtonStyles
    {
        /// <summary>
        /// The colour the green (confirming) buttons of the dialogs take.
        /// </summary>
        public static System.Drawing.Color GreenButtonColor { get; private set; } = System.Drawing.SystemColors.Control;

        public static void SetGreenButtonStyle()
        {
            GreenButtonColor = System.Drawing.Color.FromArgb(92, 184, 92);
        }
    }
}
