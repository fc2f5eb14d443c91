/*
 * Declares the contracts between hosting forms and two kinds of plug-in. A properties dialog saves
 * its item through Save. A client control in a connection tab reports connection state and
 * requests back to its host through events. The host drives the control with Connect, Reconnect,
 * Disconnect and FullScreen.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using CloudAdminCommon.DataObjects;

namespace CloudAdminCommon.Interfaces
{
    /// <summary>
    /// The properties dialog, saving the item it edits.
    /// </summary>
    public interface ICustomPropertiesDialogSave
    {
        bool Save(bool close, bool showMessages);
    }

    /// <summary>
    /// Carries only the sender, so a host that handles several client controls tells them apart by
    /// this argument.
    /// </summary>
    public delegate void ClientEventHandlerDelegate(object sender);

    /// <summary>
    /// A client control that a connection tab hosts.
    /// </summary>
    public interface IClientControl
    {
        event ClientEventHandlerDelegate OnConnected;
        event ClientEventHandlerDelegate OnDisconnected;
        event ClientEventHandlerDelegate OnRequestLeaveFullScreen;
        event ClientEventHandlerDelegate OnRequestGoFullScreen;
        event ClientEventHandlerDelegate OnRequestContainerMinimize;
        event ClientEventHandlerDelegate OnConfirmClose;
        /// <summary>
        /// Gets the connection and its credentials together in one call.
        /// </summary>
        bool Connect(ConnectionParameter connection, CredentialsParameter credentials);
        bool Reconnect();
        void Disconnect();
        void FullScreen();
        int DesktopWidth { get; }
        int DesktopHeight { get; }
        bool SizeAdjusted { get; }
        List<ToolStripItem> AdministrationToolbarMenuItems { get; }
        List<ToolStripItem> AdministrationContextMenuItems { get; }
    }
}
