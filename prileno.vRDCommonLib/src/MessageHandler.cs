using System;
using System.Windows.Forms;
using prileno.vCCCommonLib.ExceptionHandler;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// Kind of a message; the lower-case spellings some callers use are aliases.
    /// </summary>
    public enum MessageTypes
    {
        Information,
        Info = Information,
        Warning,
        warning = Warning,
        Error,
        error = Error,
        Question,
        question = Question
    }

    /// <summary>
    /// Shows the module's messages and writes errors to the trace log.
    /// </summary>
    public static class MessageHandler
    {
        public static DialogResult ShowMessage(string text, MessageTypes type)
        {
            return ShowMessage(text, type, string.Empty, null, false, true, MessageBoxButtons.OK);
        }

        /// <summary>
        /// Shows the message and logs it if bShow is set (the callers that pass one flag).
        /// </summary>
        public static DialogResult ShowMessage(string text, MessageTypes type, Exception ex, bool bShow)
        {
            return ShowMessage(text, type, string.Empty, ex, bShow, bShow, MessageBoxButtons.OK);
        }

        public static DialogResult ShowMessage(string text, MessageTypes type, string detail, bool bShow)
        {
            return ShowMessage(text, type, detail, null, bShow, bShow, MessageBoxButtons.OK);
        }

        /// <summary>
        /// Logs the error if bLogError is set; shows the message only if bShow is set.
        /// </summary>
        public static DialogResult ShowMessage(string text, MessageTypes type, Exception ex, bool bLogError, bool bShow = false)
        {
            return ShowMessage(text, type, string.Empty, ex, bLogError, bShow, MessageBoxButtons.OK);
        }

        public static DialogResult ShowMessage(string text, MessageTypes type, string detail, bool bLogError, bool bShow = false)
        {
            return ShowMessage(text, type, detail, null, bLogError, bShow, MessageBoxButtons.OK);
        }

        /// <summary>
        /// Asks with the given buttons and gives the answer.
        /// </summary>
        public static DialogResult ShowMessage(string text, MessageTypes type, string detail, bool bLogError, MessageBoxButtons buttons)
        {
            return ShowMessage(text, type, detail, null, bLogError, true, buttons);
        }

        /// <summary>
        /// Shows the message with its detail (such as a command's output) if bShow is set; logs it
        /// if bLogError is set.
        /// </summary>
        public static DialogResult ShowMessage(string text, MessageTypes type, string detail, Exception ex, bool bShow, bool bLogError)
        {
            return ShowMessage(text, type, detail, ex, bLogError, bShow, MessageBoxButtons.OK);
        }

        private static DialogResult ShowMessage(string text, MessageTypes type, string detail, Exception ex, bool bLogError, bool bShow, MessageBoxButtons buttons)
        {
            if (bLogError)
                vCCException.LogError(type == MessageTypes.Error ? vCCExceptionType.Error : vCCExceptionType.Warning, ex, vCCExceptionSource.vRD, text, detail);
            if (!bShow)
                return DialogResult.None;
            string shown = text;
            if (!string.IsNullOrEmpty(detail))
                shown += Environment.NewLine + Environment.NewLine + detail;
            if (ex != null)
                shown += Environment.NewLine + Environment.NewLine + ex.Message;
            MessageBoxIcon icon = type == MessageTypes.Error ? MessageBoxIcon.Error : type == MessageTypes.Warning ? MessageBoxIcon.Warning
                                : type == MessageTypes.Question ? MessageBoxIcon.Question : MessageBoxIcon.Information;
            return MessageBox.Show(shown, Application.ProductName, buttons, icon);
        }
    }
}
