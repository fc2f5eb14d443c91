using System.Collections.Generic;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Params;
using prileno.vRDControls.DockControls;
using prileno.vRDControls.TabPages;
using RDClients;
using Xunit;

namespace prileno.vRDControls.Tests
{
    public class ConnectionTests
    {
        [Fact]
        public void Connect_OpensTheSessionInTheWorkspaceAndDisconnectLeavesItDisconnected()
        {
            RemoteDesktopModule.Initialize();
            ConnectionParams connection = new ConnectionParams();
            connection.Id = QuickConnectControl.QUICKCONNECT_ID;
            connection.GeneralParams.ServerName = "host-a";
            connection.GeneralParams.ConnectionName = "host-a";
            MenuHandler.OnConnectToServer(connection, new ConnectionOptions { SetProtocol = true, Protocol = ConnectionProtocol.RDP, SetPlace = true, Place = ConnectionPlace.TabView });

            Assert.True(MenuHandler.IsConnectionOpened(QuickConnectControl.QUICKCONNECT_ID));
            Assert.True(Assert.Single(TerminalServer.EnumerateSessions("host-a")).Active);

            MenuHandler.OnDisconnectFromServer(QuickConnectControl.QUICKCONNECT_ID);
            Assert.False(MenuHandler.IsConnectionOpened(QuickConnectControl.QUICKCONNECT_ID));
            Assert.False(Assert.Single(TerminalServer.EnumerateSessions("host-a")).Active);
        }
    }
}
