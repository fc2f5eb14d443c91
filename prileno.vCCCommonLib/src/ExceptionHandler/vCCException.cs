/*
 * Defines an error type that carries a type, a source and a detail text besides the message and
 * inner exception, and offers LogError for reporting errors. Every LogError overload forwards to
 * the six-argument one, filling in an empty detail, a null exception and no message box where they
 * are not given. That method composes one text and writes it to the trace listeners, then to the
 * trace log when one is set and active, then to the database error log. Only after that, and only
 * when showMsgBox is set, does it show a message box.
 */
using System;
using System.Diagnostics;
using System.Windows.Forms;
using prileno.CommonLib.ExceptionHandler;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Database;

namespace prileno.vCCCommonLib.ExceptionHandler
{
    /// <summary>
    /// An error of the program with its source and a detail text. LogError writes an error to
    /// the trace log and the debug output and, when asked, shows it to the user.
    /// </summary>
    public class vCCException : Exception
    {
        #region Constructor

        /// <summary>
        /// Without an inner exception, so InnerException stays null.
        /// </summary>
        public vCCException(CustomExceptionType exceptionType, vCCExceptionSource exceptionSource, string messageString, string detail)
            : this(exceptionType, null, exceptionSource, messageString, detail)
        {
        }

        /// <summary>
        /// The message and inner exception go to the base Exception, so Message and InnerException
        /// come from there.
        /// </summary>
        public vCCException(CustomExceptionType exceptionType, Exception exception, vCCExceptionSource exceptionSource, string messageString, string detail)
            : base(messageString, exception)
        {
            ExceptionType = exceptionType;
            ExceptionSource = exceptionSource;
            Detail = detail;
        }

        #endregion

        public CustomExceptionType ExceptionType { get; private set; }
        public vCCExceptionSource ExceptionSource { get; private set; }
        /// <summary>
        /// Kept apart from Message; when a vCCException is passed to LogError as the exception,
        /// this text is the part appended to the message box.
        /// </summary>
        public string Detail { get; private set; }

        /// <summary>
        /// The message as the caption of its report.
        /// </summary>
        public string Title
        {
            get { return Message; }
        }

        #region LogError

        /// <summary>
        /// The shorter overloads only fill in the missing arguments: an empty detail, a null
        /// exception and showMsgBox false.
        /// </summary>
        public static void LogError(vCCExceptionType exceptionType, vCCExceptionSource exceptionSource, string messageString)
        {
            LogError(exceptionType, null, exceptionSource, messageString, string.Empty, false);
        }

        public static void LogError(vCCExceptionType exceptionType, vCCExceptionSource exceptionSource, string messageString, bool showMsgBox)
        {
            LogError(exceptionType, null, exceptionSource, messageString, string.Empty, showMsgBox);
        }

        public static void LogError(vCCExceptionType exceptionType, vCCExceptionSource exceptionSource, string messageString, string detail)
        {
            LogError(exceptionType, null, exceptionSource, messageString, detail, false);
        }

        public static void LogError(vCCExceptionType exceptionType, vCCExceptionSource exceptionSource, string messageString, string detail, bool showMsgBox)
        {
            LogError(exceptionType, null, exceptionSource, messageString, detail, showMsgBox);
        }

        public static void LogError(vCCExceptionType exceptionType, Exception exception, vCCExceptionSource exceptionSource, string messageString)
        {
            LogError(exceptionType, exception, exceptionSource, messageString, string.Empty, false);
        }

        public static void LogError(vCCExceptionType exceptionType, Exception exception, vCCExceptionSource exceptionSource, string messageString, bool showMsgBox)
        {
            LogError(exceptionType, exception, exceptionSource, messageString, string.Empty, showMsgBox);
        }

        public static void LogError(vCCExceptionType exceptionType, Exception exception, vCCExceptionSource exceptionSource, string messageString, string detail)
        {
            LogError(exceptionType, exception, exceptionSource, messageString, detail, false);
        }

        public static void LogError(vCCExceptionType exceptionType, Exception exception, vCCExceptionSource exceptionSource, string messageString, string detail, bool showMsgBox)
        {
            // Example: type Error, source vCC, message "No valid tab page" and detail "X" give
            // "Error [vCC] No valid tab page - X". The exception's ToString, with its stack trace,
            // follows on a new line.
            string text = exceptionType + " [" + exceptionSource + "] " + messageString;
            if (!string.IsNullOrEmpty(detail))
            {
                text += " - " + detail;
            }
            if (exception != null)
            {
                text += Environment.NewLine + exception;
            }
            Trace.WriteLine(text);
            // The trace log is written only when an accessor instance exists and its tracing is
            // on; Trace.WriteLine above runs in every case.
            if (TraceLogAccessor.TraceLog != null && TraceLogAccessor.TraceLog.TraceActivated)
            {
                TraceLogAccessor.TraceLog.LogTrace(text);
            }
            // The database row gets the source name, the bare message and the detail, with the
            // exception text added on a new line when there is one; the type is not part of this
            // call.
            LogsDb.InsertErrorLog(exceptionSource.ToString(), messageString, exception == null ? detail : detail + Environment.NewLine + exception);
            // The box comes after all logging, so the error is already recorded while the modal
            // box waits for the user.
            if (showMsgBox)
            {
                string shown = string.IsNullOrEmpty(detail) ? messageString : messageString + Environment.NewLine + Environment.NewLine + detail;
                // An inner vCCException adds its own Detail and any other exception adds its
                // Message, each after a blank line.
                vCCException inner = exception as vCCException;
                if (inner != null)
                {
                    shown += Environment.NewLine + Environment.NewLine + inner.Detail;
                }
                else if (exception != null)
                {
                    shown += Environment.NewLine + Environment.NewLine + exception.Message;
                }
                // The caption is the source name. Information and Warning get their own icons, and
                // every other type gets the error icon.
                MessageBox.Show(shown, exceptionSource.ToString(), MessageBoxButtons.OK,
                    exceptionType == vCCExceptionType.Information ? MessageBoxIcon.Information
                    : exceptionType == vCCExceptionType.Warning ? MessageBoxIcon.Warning : MessageBoxIcon.Error);
            }
        }

        #endregion
    }
}
