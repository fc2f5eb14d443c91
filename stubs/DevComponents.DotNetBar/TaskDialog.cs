// Stand-in for DevComponents DotNetBar (a commercial control library that no registry serves): its task dialog as a plain message box.
using System;
using System.Windows.Forms;

namespace DevComponents.DotNetBar
{
    /// <summary>Shows a task dialog as a message box: the header above the text, the buttons and icon it asks for.</summary>
    public static class TaskDialog
    {
        public static eTaskDialogResult Show(TaskDialogInfo info)
        {
            return Show(null, info);
        }

        public static eTaskDialogResult Show(IWin32Window owner, TaskDialogInfo info)
        {
            eTaskDialogButton buttons = info.DialogButtons;
            bool yesNo = (buttons & (eTaskDialogButton.Yes | eTaskDialogButton.No)) != 0;
            bool cancel = (buttons & eTaskDialogButton.Cancel) != 0;
            // Any Yes or No flag shows both Yes and No and drops OK, and only four button sets are
            // possible, unlike DotNetBar, which shows just the buttons the flags ask for.
            MessageBoxButtons boxButtons = yesNo ? (cancel ? MessageBoxButtons.YesNoCancel : MessageBoxButtons.YesNo)
                : cancel ? MessageBoxButtons.OKCancel : MessageBoxButtons.OK;
            MessageBoxIcon icon = info.TaskDialogIcon == eTaskDialogIcon.Exclamation ? MessageBoxIcon.Exclamation
                : info.TaskDialogIcon == eTaskDialogIcon.SecurityShieldQuestion ? MessageBoxIcon.Question : MessageBoxIcon.Information;
            string text = string.IsNullOrEmpty(info.Header) ? info.Text : info.Header + Environment.NewLine + Environment.NewLine + info.Text;
            switch (MessageBox.Show(owner, text, info.Title, boxButtons, icon))
            {
                case DialogResult.Yes: return eTaskDialogResult.Yes;
                case DialogResult.No: return eTaskDialogResult.No;
                case DialogResult.Cancel: return eTaskDialogResult.Cancel;
                default: return eTaskDialogResult.Ok;
            }
        }
    }

    /// <summary>What a task dialog shows.</summary>
    public class TaskDialogInfo
    {
        public TaskDialogInfo(string title, eTaskDialogIcon taskDialogIcon, string header, string text, eTaskDialogButton dialogButtons)
        {
            Title = title;
            TaskDialogIcon = taskDialogIcon;
            Header = header;
            Text = text;
            DialogButtons = dialogButtons;
        }

        public string Title { get; set; }
        public eTaskDialogIcon TaskDialogIcon { get; set; }
        public string Header { get; set; }
        public string Text { get; set; }
        public eTaskDialogButton DialogButtons { get; set; }
    }

    public enum eTaskDialogIcon { Information, Exclamation, SecurityShieldQuestion }
    [Flags] public enum eTaskDialogButton { Ok = 1, OK = Ok, Yes = 2, No = 4, Cancel = 8 }
    public enum eTaskDialogResult { None, Ok, Yes, No, Cancel }
}
