/*
 * Collects session messages as plain text lines. MessagesAccessor holds one shared MessageHandler
 * that any caller can add to. Each AddMessage call appends one line that starts with the enum name
 * of the message type.
 */
using System;
using System.Collections.Generic;
using CloudAdminAPI.Access;

namespace CloudAdminCommon.Access
{
    /// <summary>
    /// Collects the messages of a session.
    /// </summary>
    public class MessageHandler
    {
        public List<string> Messages { get; } = new List<string>();

        public void AddMessage(object owner, MessageTypes type, string text, Exception ex = null)
        {
            // The exception's message follows the text after a space. For example, type Error,
            // text "Save failed" and an exception give "Error: Save failed " plus ex.Message.
            Messages.Add(type + ": " + text + (ex == null ? string.Empty : " " + ex.Message));
        }

        public void AddMessage(object owner, MessageTypes type, string title, string text)
        {
            Messages.Add(type + ": " + title + ": " + text);
        }
    }

    /// <summary>
    /// The message handler of the session.
    /// </summary>
    public static class MessagesAccessor
    {
        /// <summary>
        /// A public static field, so every caller adds to the same list unless the field is
        /// assigned a new handler.
        /// </summary>
        public static MessageHandler Messages = new MessageHandler();
    }
}
