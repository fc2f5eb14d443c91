/*
 * Persists connections, credentials, folders, external apps, history, server logs and icons
 * through named stored procedures, and keeps an in-memory cache and the shared SecurityAccessor
 * parent map in step with each write. Most instance methods build commands on m_DbProvider, which
 * exists only between OpenConnection and the final CloseConnection, so callers must open first. A
 * few methods fetch their own provider from GetDbProvider and close it themselves. Reads try the
 * cache first, and with caching on, the first list call for an item kind loads that whole kind at
 * once. Backup and restore move every table through an encrypted XML file, and the offline methods
 * save the cache to disk and load it back.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using Microsoft.Win32;
using System.Xml;
using System.Xml.Serialization;
using System.Windows.Forms;
using prileno.vCCAPI.Helper;
using prileno.vCCCommonLib.Configuration;
using prileno.vCCCommonLib.ExceptionHandler;
using prileno.vCCCommonLib.Factory;
using prileno.vCCCommonLib.Security;
using prileno.vRDCommonLib;
using prileno.vRDCommonLib.Helper;
using prileno.vRDCommonLib.Interfaces;
using prileno.vRDCommonLib.Params;
using prileno.CommonLib.Provider.Database;
using prileno.vCCAPI.Modules;
using prileno.vCCCommonLib.Database;
using System.IO;
using prileno.vRDCommonLib.Properties;
using prileno.vCCCommonLib.Factory.Preferences;
using prileno.vCCAPI;
using prileno.vCCAPI.User;
using prileno.vCCCommonLib.User;
using prileno.vSIT2;

namespace prileno.vRDCommonLib.Providers
{
	/// <summary>
	/// Every method works on one shared command object: it sets a command name, adds parameters and
	/// executes. Two commands must therefore never be built at the same time on m_DbProvider.
	/// Methods that can run in the middle of another command, such as GetFolder and the item-based
	/// GetCredentialsUsedByHost, clear parameters and data first for that reason.
	/// </summary>
	public class SQLStoreProvider : IStoreProvider
	{
		/// <summary>
		/// Result of CheckConsistency. It holds one count per item kind, and each count is read
		/// from its own result set of the consistency-check procedure.
		/// </summary>
		public class DatabaseConsistencyParams
		{
			public int HiddenConnectionFolders;

			public int HiddenCredFolders;

			public int HiddenAppFolders;

			public int HiddenConnections;

			public int HiddenCreds;

			public int HiddenExtApps;

			/// <summary>
			/// Sum of all six counts. For example, 2 hidden connections plus 1 hidden credential
			/// and nothing else gives 3, and a result of 0 means the check reported nothing hidden.
			/// </summary>
			public int AllHiddenItemCount
			{
				get
				{
					return HiddenAppFolders + HiddenConnectionFolders + HiddenConnections + HiddenCredFolders + HiddenCreds + HiddenExtApps;
				}
			}
		}

		/// <summary>
		/// Shared command object. It is assigned only in OpenConnection and set to null by the last
		/// CloseConnection. Methods that use it without opening depend on a caller having opened a
		/// connection first; otherwise the first call on it throws a NullReferenceException.
		/// </summary>
		private IDbProvider m_DbProvider;

		private string m_UserFullName;

		private string m_UserFullNameNT4;

		/// <summary>
		/// Nesting depth of OpenConnection calls. A value of 0 means no provider is held. Each open
		/// adds one, and only the close that finds the count at 1 or below releases the provider.
		/// </summary>
		private int m_ConnCount;

		/// <summary>
		/// Cache of loaded items and icons, together with the "all loaded" flags. When cp.Caching
		/// is false, the list methods query the database on every call and do not store their
		/// results.
		/// </summary>
		private CacheProvider cp;

		/// <summary>
		/// Write-only switch for GetSubCredentials. While it is true, every call reloads all
		/// credentials and returns every one of them, whatever parent is asked for. It stays set
		/// until a caller sets it back to false.
		/// </summary>
		private bool m_GetAllCredentialsForPwdChange;

		public bool GetAllCredentialsForPwdChange
		{
			set
			{
				m_GetAllCredentialsForPwdChange = value;
			}
		}

		/// <summary>
		/// Exposes the same cache instance that this provider reads and writes, so changes made
		/// through it are seen by every method here.
		/// </summary>
		public CacheProvider CacheProvider
		{
			get
			{
				return cp;
			}
		}

		/// <summary>
		/// Builds the provider for the current login and loads the parent map straight away, so
		/// constructing one already queries the database. A failure there is shown and logged, not
		/// thrown.
		/// </summary>
		public SQLStoreProvider()
		{
			// NT identities keep the name as given. Other logins are lower-cased so lookups by
			// name match, and they keep a separate NT4-style name.
			if (((vCCCommonLib.User.vCCIdentity)vCCUser.GetUserIdentity()).vCCAuthType == vCCCommonLib.User.vCCAuthType.NT)
			{
				m_UserFullName = vCCUser.GetUserIdentity().FullName;
				m_UserFullNameNT4 = m_UserFullName;
			}
			else
			{
				m_UserFullName = vCCUser.GetUserIdentity().FullName.ToLower();
				m_UserFullNameNT4 = vCCUser.GetUserIdentity().FullNameNT4;
			}
			// The cache starts empty. ClearCache later empties this same instance and reloads the
			// parent map; it never creates a new cache.
			cp = new CacheProvider();
			// The parent/child table must be loaded before security checks that walk up the tree.
			ReadIndexTable();
		}

		/// <summary>
		/// Unrecognized type strings map to Badarg.
		/// </summary>
		private static ObjectTypes GetObjectTypeFromvRDType(string type)
		{
			ObjectTypes result = ObjectTypes.Badarg;
			// Matching is exact and case-sensitive. For example, "folder" or a string with a
			// trailing space falls through and returns Badarg.
			switch (type)
			{
			case "Connection":
				result = ObjectTypes.vRDConnection;
				break;
			case "Credential":
				result = ObjectTypes.vRDCredential;
				break;
			case "CredentialPrivate":
				result = ObjectTypes.vRDCredentialPrivate;
				break;
			case "ExternalApp":
				result = ObjectTypes.vRDExternalApp;
				break;
			// The plain "Folder" string stands for a connection folder. Credential folders and app
			// folders have their own strings.
			case "Folder":
				result = ObjectTypes.vRDFolderConn;
				break;
			case "CredFolder":
				result = ObjectTypes.vRDFolderCred;
				break;
			case "AppFolder":
				result = ObjectTypes.vRDFolderApp;
				break;
			}
			return result;
		}

		/// <summary>
		/// Maps a folder kind to its security object type. It is used when loading security for
		/// folders and when filtering folders for the offline snapshot. Any kind not listed gives
		/// Badarg.
		/// </summary>
		private static ObjectTypes GetObjectTypeFromvRDFolderType(FolderTypes type)
		{
			ObjectTypes result = ObjectTypes.Badarg;
			switch (type)
			{
			case FolderTypes.ConnectionFolder:
				result = ObjectTypes.vRDFolderConn;
				break;
			case FolderTypes.CredFolder:
				result = ObjectTypes.vRDFolderCred;
				break;
			case FolderTypes.AppFolder:
				result = ObjectTypes.vRDFolderApp;
				break;
			}
			return result;
		}

		/// <summary>
		/// Rebuilds the shared item-to-parent map from the index table. Errors are reported and
		/// leave the map partly filled. The connection is always released.
		/// </summary>
		public void ReadIndexTable()
		{
			// The map is static on SecurityAccessor. Clearing it therefore affects every security
			// check in the process until the loop below has refilled it.
			SecurityAccessor.ParentChildTable.Clear();
			try
			{
				// If the caller already holds a connection, this only raises the count, and the
				// finally below only lowers it again, so the caller's provider stays open
				// afterwards.
				OpenConnection();
				m_DbProvider.SetCommand("vRDReadIndexTable");
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// Only the first result set is read. Each row carries an item Id and type, plus
				// its parent Id and type.
				DataRowCollection rows = dataSet.Tables[0].Rows;
				foreach (DataRow item in rows)
				{
					int itemId = CommonLib.Helper.Helper.GetIntFromDataRow(item, "Id");
					int parentItemId = CommonLib.Helper.Helper.GetIntFromDataRow(item, "ParentItemId");
					string itemType = CommonLib.Helper.Helper.GetStringFromDataRow(item, "Type");
					string parentType = CommonLib.Helper.Helper.GetStringFromDataRow(item, "ParentType");
					// The child key's type comes from the Type string, so a row with an unknown
					// type becomes a Badarg key and is still added. If its parent type is also
					// unknown, none of the fallbacks below match and the parent stays Badarg.
					SecurityDataItem key = new SecurityDataItem(itemId, GetObjectTypeFromvRDType(itemType));
					// The first row for an item wins; later duplicates are ignored.
					if (SecurityAccessor.ParentChildTable.ContainsKey(key))
					{
						continue;
					}
					SecurityDataItem securityDataItem = new SecurityDataItem(parentItemId, GetObjectTypeFromvRDType(parentType));
					// A parent whose type is unknown, such as a root entry, is taken to be the
					// root folder kind that matches the child. For example, a connection whose
					// parent type is unknown gets a connection-folder parent.
					if (securityDataItem.ObjectType == ObjectTypes.Badarg)
					{
						if (key.ObjectType == ObjectTypes.vRDConnection || key.ObjectType == ObjectTypes.vRDFolderConn)
						{
							securityDataItem.ObjectType = ObjectTypes.vRDFolderConn;
						}
						if (key.ObjectType == ObjectTypes.vRDCredentialPrivate || key.ObjectType == ObjectTypes.vRDCredential || key.ObjectType == ObjectTypes.vRDFolderCred)
						{
							securityDataItem.ObjectType = ObjectTypes.vRDFolderCred;
						}
						if (key.ObjectType == ObjectTypes.vRDExternalApp || key.ObjectType == ObjectTypes.vRDFolderApp)
						{
							securityDataItem.ObjectType = ObjectTypes.vRDFolderApp;
						}
					}
					SecurityAccessor.ParentChildTable.Add(key, securityDataItem);
				}
			}
			catch (Exception ex)
			{
				// The error is shown and logged but does not reach the caller. The constructor and
				// ClearCache therefore carry on with whatever rows were added before the failure.
				MessageHandler.ShowMessage(Resources.MessageBox_ReadIndexTable_Error, MessageTypes.Error, ex, bLogError: true, bShow: true);
			}
			finally
			{
				CloseConnection();
			}
		}

		/// <summary>
		/// Changing this changes the user name sent with every later command, including the owner
		/// name of new private items. The NT4 name is not touched.
		/// </summary>
		public string UserFullName
		{
			get
			{
				return m_UserFullName;
			}
			set
			{
				m_UserFullName = value;
			}
		}

		/// <summary>
		/// Reference-counted: only the first open gets a provider. Nested callers share it until
		/// the count falls back to one.
		/// </summary>
		public SPResult OpenConnection()
		{
			// Nested open: the provider already held is reused and no new one is fetched. For
			// example, ReadIndexTable called inside an opened section takes the count from 1 to 2
			// and then back to 1.
			if (m_ConnCount > 0)
			{
				m_ConnCount++;
				return SPResult.Ok;
			}
			// A provider is fetched only when the count is 0, so each outermost open starts with a
			// new provider.
			m_DbProvider = GetDbProvider.GetProvider();
			m_ConnCount++;
			return SPResult.Ok;
		}

		/// <summary>
		/// Only the last close releases the provider. Calling close more often than open still
		/// resets the count to zero rather than going negative.
		/// </summary>
		public SPResult CloseConnection()
		{
			// Example: after two opens the count is 2. The first close drops it to 1 and returns
			// here; the second close reaches the release path below and resets the count to 0.
			if (m_ConnCount > 1)
			{
				m_ConnCount--;
				return SPResult.Ok;
			}
			// In offline mode the provider is never told to close, but it is still dropped.
			if (!GetXmlConfiguration.OfflineMode)
			{
				m_DbProvider.CloseConnection();
			}
			m_DbProvider = null;
			m_ConnCount = 0;
			return SPResult.Ok;
		}

		/// <summary>
		/// Sends root folder names and the user to vRDInitialize. Offline mode skips this entirely.
		/// </summary>
		public void Initialize(FolderParams rootFolderParams, FolderParams rootCredFolderParams, FolderParams rootAppFolderParams)
		{
			// Offline there is no server, so no root folders or user rows are created.
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			// Opens and closes its own connection, so it can be called when nothing is open.
			OpenConnection();
			m_DbProvider.SetCommand("vRDInitialize");
			// The user is sent in both forms. For NT logins the two values are the same string.
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			m_DbProvider.AddParameter("@UserNT4", DbType.String, 255, m_UserFullNameNT4);
			// These are the three root folder names, one for each tree: connections, credentials
			// and apps. Only the Name of each FolderParams is sent.
			m_DbProvider.AddParameter("@Name", DbType.String, 255, rootFolderParams.Name);
			m_DbProvider.AddParameter("@CredName", DbType.String, 255, rootCredFolderParams.Name);
			m_DbProvider.AddParameter("@AppName", DbType.String, 255, rootAppFolderParams.Name);
			m_DbProvider.ExecuteNonQuery();
			CloseConnection();
		}

		/// <summary>
		/// Shared by the add paths. The parameter names must match vRDAddNewConnection.
		/// </summary>
		private void AddNewConnectionCommonParams(ConnectionParams connParams)
		{
			// Only adds parameters. The caller must call SetCommand first, and afterwards add
			// @ParentItemId, @Private, @OwnerName, @UserN, @Default and @NewItemID, as
			// AddNewConnection and SetDefaultConnection do.
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, connParams.LastUpdateBy);
			// General fields come first, with names and server names limited to 255 characters and
			// the external identifier to 100.
			m_DbProvider.AddParameter("@ConnectionName", DbType.String, 255, connParams.GeneralParams.ConnectionName);
			m_DbProvider.AddParameter("@ServerName", DbType.String, 255, connParams.GeneralParams.ServerName);
			m_DbProvider.AddParameter("@ExternalIdent", DbType.String, 100, connParams.GeneralParams.ExternalIdent);
			m_DbProvider.AddParameter("@MACAddress", DbType.String, 255, connParams.GeneralParams.MACAddress);
			m_DbProvider.AddParameter("@MgmtBoardUrl", DbType.String, 255, connParams.GeneralParams.MgmtBoardUrl);
			// Sent as large text, so a long description is not held to a fixed size like the
			// 255-character fields.
			m_DbProvider.AddParameterLargeText("@Description", connParams.GeneralParams.Description);
			m_DbProvider.AddParameter("@ConnectionPlace", DbType.Int32, 4, connParams.GeneralParams.ConnectionPlace);
			m_DbProvider.AddParameter("@AutoSize", DbType.Boolean, 1, connParams.GeneralParams.AutoSize);
			m_DbProvider.AddParameter("@ResolutionX", DbType.Int32, 4, connParams.GeneralParams.ResolutionX);
			m_DbProvider.AddParameter("@ResolutionY", DbType.Int32, 4, connParams.GeneralParams.ResolutionY);
			m_DbProvider.AddParameter("@DefaultProtocol", DbType.Int32, 4, connParams.GeneralParams.DefaultProtocol);
			m_DbProvider.AddParameter("@IconId", DbType.String, 50, connParams.GeneralParams.IconId.ToString());
			m_DbProvider.AddParameter("@PreExtAppId", DbType.Int32, 4, connParams.GeneralParams.PreExtAppId);
			m_DbProvider.AddParameter("@PostExtAppId", DbType.Int32, 4, connParams.GeneralParams.PostExtAppId);
			m_DbProvider.AddParameter("@Monitor", DbType.Int32, 4, connParams.GeneralParams.Monitor);
			m_DbProvider.AddParameter("@TabColorStyle", DbType.Int32, 4, connParams.GeneralParams.TabColorStyle);
			m_DbProvider.AddParameter("@TabColor", DbType.String, 20, connParams.GeneralParams.TabColor);
			// Only the default credential Id is stored with the connection row. The chosen usage
			// and the personal credential are written afterwards by SetCredPlace, once the new Id
			// is known.
			m_DbProvider.AddParameter("@DefaultCredId", DbType.Int32, 4, connParams.CredentialsParams.DefaultCredId);
			// Ports for each protocol are strings of up to 10 characters. The VNC proxy port and
			// the external-app port are the exceptions; they are sent as Int32.
			m_DbProvider.AddParameter("@Port", DbType.String, 10, connParams.RDPParams.Port);
			// On/off settings go as Boolean parameters and come back through GetBooleanFromDataRow
			// on the column of the same name.
			m_DbProvider.AddParameter("@Console", DbType.Boolean, 1, connParams.RDPParams.Console);
			m_DbProvider.AddParameter("@Compression", DbType.Boolean, 1, connParams.RDPParams.Compression);
			m_DbProvider.AddParameter("@UseMultimon", DbType.Boolean, 1, connParams.RDPParams.UseMultimon);
			m_DbProvider.AddParameter("@DisableCredSspSupport", DbType.Boolean, 1, connParams.RDPParams.DisableCredSspSupport);
			m_DbProvider.AddParameter("@DisplayConnBar", DbType.Boolean, 4, connParams.RDPParams.DisplayConnectionBar);
			m_DbProvider.AddParameter("@ClipBoard", DbType.Boolean, 1, connParams.RDPParams.ClipBoard);
			m_DbProvider.AddParameter("@Printer", DbType.Boolean, 1, connParams.RDPParams.Printer);
			m_DbProvider.AddParameter("@Serial", DbType.Boolean, 1, connParams.RDPParams.Serial);
			m_DbProvider.AddParameter("@LocalDrives", DbType.Boolean, 1, connParams.RDPParams.LocalDrives);
			m_DbProvider.AddParameter("@PlugAndPlayDevices", DbType.Boolean, 1, connParams.RDPParams.PlugAndPlayDevices);
			m_DbProvider.AddParameter("@SmartCard", DbType.Boolean, 1, connParams.RDPParams.SmartCard);
			m_DbProvider.AddParameter("@DesktopBackground", DbType.Boolean, 1, connParams.RDPParams.DesktopBackground);
			m_DbProvider.AddParameter("@WindowDrag", DbType.Boolean, 1, connParams.RDPParams.WindowDrag);
			m_DbProvider.AddParameter("@Themes", DbType.Boolean, 1, connParams.RDPParams.Themes);
			m_DbProvider.AddParameter("@BitmapCaching", DbType.Boolean, 1, connParams.RDPParams.BitmapCaching);
			m_DbProvider.AddParameter("@ReconnectIfDropped", DbType.Boolean, 1, connParams.RDPParams.ReconnectIfDropped);
			m_DbProvider.AddParameter("@DirectX", DbType.Boolean, 1, connParams.RDPParams.DirectX);
			m_DbProvider.AddParameter("@DesktopComposition", DbType.Boolean, 1, connParams.RDPParams.EnableDesktopComposition);
			m_DbProvider.AddParameter("@SmartSizing", DbType.Boolean, 1, connParams.RDPParams.SmartSizing);
			m_DbProvider.AddParameter("@FontSmoothing", DbType.Boolean, 1, connParams.RDPParams.EnableFontSmoothing);
			// Enum-valued settings are sent as Int32, and GetConnectionParamsFromDataRow casts
			// them back to their enum types from the same columns.
			m_DbProvider.AddParameter("@RemoteAudio", DbType.Int32, 4, connParams.RDPParams.RemoteAudioPlayback);
			m_DbProvider.AddParameter("@RemoteAudioRecording", DbType.Int32, 4, connParams.RDPParams.RemoteAudioRecording);
			m_DbProvider.AddParameter("@KeyboardMode", DbType.Int32, 4, connParams.RDPParams.KeyboardMode);
			m_DbProvider.AddParameter("@RDPColorDepth", DbType.Int32, 4, connParams.RDPParams.ColorDepth);
			m_DbProvider.AddParameter("@TSGUsageMethod", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGUsageMethod);
			m_DbProvider.AddParameter("@TSGServerName", DbType.String, 255, connParams.RDPAdvancedParams.TSGServerName);
			m_DbProvider.AddParameter("@TSGBypass", DbType.Boolean, 1, connParams.RDPAdvancedParams.TSGBypass);
			m_DbProvider.AddParameter("@TSGCredId", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGCredentialsId);
			m_DbProvider.AddParameter("@TSGCredMode", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGCredMode);
			m_DbProvider.AddParameter("@AuthenticationLevel", DbType.Int32, 4, connParams.RDPAdvancedParams.AuthenticationLevel);
			m_DbProvider.AddParameter("@UseStartProgram", DbType.Boolean, 1, connParams.RDPAdvancedParams.UseStartProgram);
			m_DbProvider.AddParameter("@StartProgram", DbType.String, 255, connParams.RDPAdvancedParams.StartProgram);
			m_DbProvider.AddParameter("@WorkDir", DbType.String, 255, connParams.RDPAdvancedParams.WorkDir);
			// Parameter names here must match the column names read back in
			// GetConnectionParamsFromDataRow; for example, @ICAPort is read back from the ICAPort
			// column. SetConnection keeps its own copy of this list.
			m_DbProvider.AddParameter("@ICAPort", DbType.String, 10, connParams.ICAParams.Port);
			m_DbProvider.AddParameter("@ICAEncryption", DbType.Int32, 4, connParams.ICAParams.Encryption);
			m_DbProvider.AddParameter("@ICALocalDrives", DbType.Boolean, 1, connParams.ICAParams.LocalDrives);
			m_DbProvider.AddParameter("@ICAPrinter", DbType.Boolean, 1, connParams.ICAParams.Printer);
			m_DbProvider.AddParameter("@ICALPTPort", DbType.Boolean, 1, connParams.ICAParams.LPTPort);
			m_DbProvider.AddParameter("@ICACOMPort", DbType.Boolean, 1, connParams.ICAParams.COMPort);
			m_DbProvider.AddParameter("@ICASmartSizing", DbType.Boolean, 1, connParams.ICAParams.SmartSizing);
			m_DbProvider.AddParameter("@ICACompression", DbType.Boolean, 1, connParams.ICAParams.Compression);
			m_DbProvider.AddParameter("@ICABitmapCaching", DbType.Boolean, 1, connParams.ICAParams.BitmapCaching);
			m_DbProvider.AddParameter("@ICAQueue", DbType.Boolean, 1, connParams.ICAParams.Queue);
			m_DbProvider.AddParameter("@ICASessionReliability", DbType.Boolean, 1, connParams.ICAParams.SessionReliability);
			m_DbProvider.AddParameter("@ICARemoteAudio", DbType.Int32, 4, connParams.ICAParams.RemoteAudio);
			m_DbProvider.AddParameter("@ICAColorDepth", DbType.Int32, 4, connParams.ICAParams.ColorDepth);
			m_DbProvider.AddParameter("@VNCPort", DbType.String, 10, connParams.VNCParams.Port);
			m_DbProvider.AddParameter("@VNCAuthentication", DbType.Int32, 4, connParams.VNCParams.Authentication);
			m_DbProvider.AddParameter("@VNCEncoding", DbType.Int32, 4, connParams.VNCParams.Encoding);
			m_DbProvider.AddParameter("@VNCCopyRect", DbType.Boolean, 1, connParams.VNCParams.CopyRect);
			m_DbProvider.AddParameter("@VNCSharedConnection", DbType.Boolean, 1, connParams.VNCParams.SharedConnection);
			m_DbProvider.AddParameter("@VNCViewOnly", DbType.Boolean, 1, connParams.VNCParams.ViewOnly);
			m_DbProvider.AddParameter("@VNCCursor", DbType.Int32, 4, connParams.VNCParams.Cursor);
			m_DbProvider.AddParameter("@VNCCursorShape", DbType.Int32, 4, connParams.VNCParams.CursorShape);
			m_DbProvider.AddParameter("@VNCAutoSizeMode", DbType.Int32, 4, connParams.VNCParams.AutoSizeMode);
			m_DbProvider.AddParameter("@VNCCustomCompression", DbType.Boolean, 1, connParams.VNCParams.CustomCompression);
			m_DbProvider.AddParameter("@VNCCustomCompressionValue", DbType.Int32, 4, connParams.VNCParams.CustomCompressionValue);
			m_DbProvider.AddParameter("@VNCJPEGCompression", DbType.Boolean, 1, connParams.VNCParams.JPEGCompression);
			m_DbProvider.AddParameter("@VNCJPEGCompressionValue", DbType.Int32, 4, connParams.VNCParams.JPEGCompressionValue);
			m_DbProvider.AddParameter("@VNCEnable8BitColor", DbType.Boolean, 1, connParams.VNCParams.Enable8BitColor);
			m_DbProvider.AddParameter("@VNCEmulate3Button", DbType.Boolean, 1, connParams.VNCParams.Emulate3Button);
			m_DbProvider.AddParameter("@VNCSwapButtons", DbType.Boolean, 1, connParams.VNCParams.SwapButtons);
			m_DbProvider.AddParameter("@VNCClipboard", DbType.Boolean, 1, connParams.VNCParams.Clipboard);
			m_DbProvider.AddParameter("@VNCProxyType", DbType.Int32, 4, connParams.VNCParams.ProxyType);
			m_DbProvider.AddParameter("@VNCProxyIP", DbType.String, 100, connParams.VNCParams.ProxyIP);
			m_DbProvider.AddParameter("@VNCProxyPort", DbType.Int32, 4, connParams.VNCParams.ProxyPort);
			m_DbProvider.AddParameter("@VNCProxyCredId", DbType.Int32, 4, connParams.VNCParams.ProxyCredentialsId);
			m_DbProvider.AddParameter("@VNCDSMKeyStorage", DbType.Int32, 4, connParams.VNCParams.DSMKeyStorage);
			// The key path and the key hex value are each limited to 50 characters.
			m_DbProvider.AddParameter("@VNCDSMKeyPath", DbType.String, 50, connParams.VNCParams.DSMKeyPath);
			m_DbProvider.AddParameter("@VNCDSMKeyHex", DbType.String, 50, connParams.VNCParams.DSMKeyHex);
			m_DbProvider.AddParameter("@SSHPuTTYSession", DbType.String, 255, connParams.SSHParams.PuTTYSession);
			m_DbProvider.AddParameter("@SSHPort", DbType.String, 10, connParams.SSHParams.Port);
			m_DbProvider.AddParameter("@SSHCompression", DbType.Boolean, 1, connParams.SSHParams.Compression);
			m_DbProvider.AddParameter("@TelnetPuTTYSession", DbType.String, 255, connParams.TelnetParams.PuTTYSession);
			m_DbProvider.AddParameter("@TelnetPort", DbType.String, 10, connParams.TelnetParams.Port);
			// Last parameter of the shared block. The caller adds the item-specific parameters
			// after this.
			m_DbProvider.AddParameter("@ExtAppId", DbType.Int32, 4, connParams.ExtAppParams.ExternalAppId);
			m_DbProvider.AddParameter("@ExtAppPort", DbType.Int32, 4, connParams.ExtAppParams.Port);
		}

		/// <summary>
		/// Inserts an external app and then updates the parent map, security and cache. A null
		/// output Id gives 0, and 0 is still recorded as the Id.
		/// </summary>
		public int AddNewExternalApplication(int parentItemId, ExternalAppParams exAppParams)
		{
			int result = 0;
			// Uses the provider the caller opened. Unlike the Set methods it has no offline check,
			// so it always attempts the database write.
			m_DbProvider.SetCommand("vRDAddNewExternalApplication");
			// InputOutput: the current Id is sent in, and the stored Id is read back.
			m_DbProvider.AddParameter("@NewItemId", DbType.Int32, 4, exAppParams.Id, ParameterDirection.InputOutput);
			m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
			m_DbProvider.AddParameter("@DisplayName", DbType.String, 255, exAppParams.DisplayName);
			m_DbProvider.AddParameter("@FileName", DbType.String, 500, exAppParams.FileName);
			m_DbProvider.AddParameter("@Arguments", DbType.String, 255, exAppParams.Arguments);
			m_DbProvider.AddParameter("@ImageId", DbType.String, 40, exAppParams.ImageId);
			m_DbProvider.AddParameter("@WaitForExit", DbType.Boolean, 1, exAppParams.WaitForExit);
			m_DbProvider.AddParameter("@TryToIntegrate", DbType.Boolean, 1, exAppParams.TryToIntegrate);
			m_DbProvider.AddParameter("@UseShellExecute", DbType.Boolean, 1, exAppParams.UseShellExecute);
			m_DbProvider.AddParameter("@MinimumWaitIntegrate", DbType.Int32, 4, exAppParams.MinimumWaitIntegrate);
			m_DbProvider.AddParameter("@MaximumWaitIntegrate", DbType.Int32, 4, exAppParams.MaximumWaitIntegrate);
			m_DbProvider.AddParameter("@MaximumWaitExit", DbType.Int32, 1, exAppParams.MaximumWaitExit);
			m_DbProvider.AddParameter("@WorkDir", DbType.String, 255, exAppParams.WorkDir);
			// The current user is sent as @Username here, whereas the folder and connection
			// procedures call it @UserN.
			m_DbProvider.AddParameter("@Username", DbType.String, 255, m_UserFullName);
			m_DbProvider.ExecuteNonQuery();
			// A DBNull output leaves result at 0. Any other value is converted with
			// Convert.ToInt32.
			if (m_DbProvider.GetOutputParameter("@NewItemId") != DBNull.Value)
			{
				result = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemId"));
			}
			// The new Id and the parent are written back into the caller's object, so the cache
			// entry below and any later calls use the database Id.
			exAppParams.Id = result;
			exAppParams.ParentId = parentItemId;
			// New apps are always recorded under an app-folder parent.
			SecurityDataItem key = new SecurityDataItem(result, ObjectTypes.vRDExternalApp);
			// If the key is already present, for example when 0 came back for two inserts, the
			// existing parent entry is kept and not overwritten.
			if (!SecurityAccessor.ParentChildTable.ContainsKey(key))
			{
				SecurityAccessor.ParentChildTable.Add(key, new SecurityDataItem(parentItemId, ObjectTypes.vRDFolderApp));
			}
			// A null security list leaves the item's assignments untouched. An empty list goes
			// through SetSecurityOfItem, which removes every existing assignment.
			if (exAppParams.SecurityParams != null)
			{
				SetSecurityOfItem(result, ObjectTypes.vRDExternalApp, exAppParams.SecurityParams, exAppParams.DisplayName);
			}
			// The app is cached last, after its Id and parent are set, so the cache key matches
			// the database row.
			cp.SetExternalAppInCache(exAppParams);
			return result;
		}

		public int AddNewCredential(int parentItemId, CredentialsParams credsParams)
		{
			int result = 0;
			m_DbProvider.SetCommand("vRDAddNewCredential");
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, credsParams.LastUpdateBy);
			m_DbProvider.AddParameter("@Name", DbType.String, 255, credsParams.Name);
			m_DbProvider.AddParameterLargeText("@Description", credsParams.Description);
			m_DbProvider.AddParameter("@UserName", DbType.String, 255, credsParams.UserName);
			m_DbProvider.AddParameter("@Domain", DbType.String, 255, credsParams.Domain);
			m_DbProvider.AddParameter("@PasswordPrompt", DbType.Boolean, 1, credsParams.PasswordPrompt);
			// UseLocalComputer and PasswordPrompt are stored as flags. PasswordPrompt also decides
			// below whether any password is sent.
			m_DbProvider.AddParameter("@UseLocalComputer", DbType.Boolean, 1, credsParams.UseLocalComputer);
			// Prompted credentials store no password. Private ones keep their bytes Base64-encoded
			// as supplied. Shared ones are decrypted to clear text and then encrypted again for
			// storage, and GetCredentialsParamsFromDataRow must read them back the same way.
			if (!credsParams.PasswordPrompt)
			{
				if (credsParams.Private)
				{
					m_DbProvider.AddParameterLargeText("@Password", Convert.ToBase64String(credsParams.Password));
				}
				else
				{
					m_DbProvider.AddParameterLargeText("@Password", vSecureIT2.Encrypt(vSecureIT2.GetClearTextPassword(credsParams.Password)));
				}
			}
			else
			{
				// Prompted credentials send an empty password, so nothing is kept for them in the
				// database.
				m_DbProvider.AddParameterLargeText("@Password", "");
			}
			m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
			m_DbProvider.AddParameter("@Private", DbType.Boolean, 1, credsParams.Private);
			// Only private credentials record an owner; shared ones get an empty owner name.
			m_DbProvider.AddParameter("@OwnerName", DbType.String, 255, credsParams.Private ? m_UserFullName : "");
			// Pure output parameter sent with no input value. The procedure fills in the new Id.
			m_DbProvider.AddParameter("@NewItemID", DbType.Int32, 4, null, ParameterDirection.Output);
			m_DbProvider.ExecuteNonQuery();
			if (m_DbProvider.GetOutputParameter("@NewItemID") != DBNull.Value)
			{
				result = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemID"));
			}
			credsParams.Id = result;
			credsParams.ParentId = parentItemId;
			// Private and shared credentials are separate object types in the security map.
			SecurityDataItem key = new SecurityDataItem(result, credsParams.Private ? ObjectTypes.vRDCredentialPrivate : ObjectTypes.vRDCredential, string.Empty);
			if (!SecurityAccessor.ParentChildTable.ContainsKey(key))
			{
				// Credentials are always recorded under a credential-folder parent.
				SecurityAccessor.ParentChildTable.Add(key, new SecurityDataItem(parentItemId, ObjectTypes.vRDFolderCred, string.Empty));
			}
			if (credsParams.SecurityParams != null)
			{
				// Security uses the same private-or-shared type as the parent-map key above.
				SetSecurityOfItem(result, credsParams.Private ? ObjectTypes.vRDCredentialPrivate : ObjectTypes.vRDCredential, credsParams.SecurityParams, credsParams.Name);
			}
			cp.SetCredentialsInCache(credsParams);
			return result;
		}

		public int AddNewFolder(int parentItemId, FolderParams folderParams)
		{
			int result = 0;
			m_DbProvider.SetCommand("vRDAddNewFolder");
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, folderParams.LastUpdateBy);
			m_DbProvider.AddParameter("@Name", DbType.String, 255, folderParams.Name);
			m_DbProvider.AddParameterLargeText("@Description", folderParams.Description);
			m_DbProvider.AddParameter("@DefaultCredId", DbType.Int32, 4, folderParams.DefaultCredId);
			// The folder kind is sent as its integer value, and GetFolderParamsFromDataRow casts
			// it back to FolderTypes.
			m_DbProvider.AddParameter("@FolderType", DbType.Int32, 4, (int)folderParams.FolderType);
			m_DbProvider.AddParameter("@ImageId", DbType.String, 40, folderParams.ImageId);
			m_DbProvider.AddParameter("@TabColorStyle", DbType.Int32, 4, folderParams.TabColorStyle);
			m_DbProvider.AddParameter("@TabColor", DbType.String, 20, folderParams.TabColor);
			// Sync settings are sent as integer enum values, with the exclude list as large text.
			m_DbProvider.AddParameter("@SynchType", DbType.Int32, 4, (int)folderParams.SyncParams.Type);
			m_DbProvider.AddParameter("@SynchMethod", DbType.Int32, 4, (int)folderParams.SyncParams.Method);
			m_DbProvider.AddParameter("@SynchCredId", DbType.Int32, 4, folderParams.SyncParams.CredId);
			m_DbProvider.AddParameter("@SynchField", DbType.String, 100, folderParams.SyncParams.Field);
			m_DbProvider.AddParameter("@SynchSource", DbType.String, 500, folderParams.SyncParams.Source);
			m_DbProvider.AddParameterLargeText("@SynchExclude", folderParams.SyncParams.Excludes);
			m_DbProvider.AddParameter("@SynchDeleteOption", DbType.Int32, 4, (int)folderParams.SyncParams.DeleteOption);
			m_DbProvider.AddParameter("@SynchStructure", DbType.Boolean, 1, folderParams.SyncParams.FolderStructure);
			m_DbProvider.AddParameter("@ExternalIdent", DbType.String, 100, folderParams.ExternalIdent);
			m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			m_DbProvider.AddParameter("@NewItemID", DbType.Int32, 4, null, ParameterDirection.Output);
			m_DbProvider.ExecuteNonQuery();
			if (m_DbProvider.GetOutputParameter("@NewItemID") != DBNull.Value)
			{
				result = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemID"));
			}
			folderParams.Id = result;
			folderParams.ParentId = parentItemId;
			// The credential-usage place is stored separately from the folder row, so it is
			// written after the new Id exists.
			SetCredPlace(result, folderParams.CredentialsUsage, folderParams.CredentialsId);
			// Any kind other than app folder or credential folder is treated as a connection
			// folder for security.
			ObjectTypes objectTypes = ObjectTypes.vRDFolderConn;
			if (folderParams.FolderType == FolderTypes.AppFolder)
			{
				objectTypes = ObjectTypes.vRDFolderApp;
			}
			else if (folderParams.FolderType == FolderTypes.CredFolder)
			{
				objectTypes = ObjectTypes.vRDFolderCred;
			}
			SecurityDataItem key = new SecurityDataItem(result, objectTypes, string.Empty);
			if (!SecurityAccessor.ParentChildTable.ContainsKey(key))
			{
				// The parent is recorded with the same type as the child. For example, a
				// credential folder created under folder 3 gets the parent (3, vRDFolderCred).
				SecurityAccessor.ParentChildTable.Add(key, new SecurityDataItem(parentItemId, objectTypes, string.Empty));
			}
			if (folderParams.SecurityParams != null)
			{
				SetSecurityOfItem(result, objectTypes, folderParams.SecurityParams, folderParams.Name);
			}
			cp.SetFolderInCache(folderParams);
			return result;
		}

		/// <summary>
		/// Inserts a shared connection using the common parameter block. It then records the
		/// connection's credential place, parent map entry, security and cache entry.
		/// </summary>
		public int AddNewConnection(int parentItemId, ConnectionParams connParams)
		{
			int result = 0;
			m_DbProvider.SetCommand("vRDAddNewConnection");
			AddNewConnectionCommonParams(connParams);
			m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
			// Regular connections are always stored as non-private here.
			m_DbProvider.AddParameter("@Private", DbType.Boolean, 1, false);
			// The owner name still follows GeneralParams.Private, even though @Private above is
			// always false.
			m_DbProvider.AddParameter("@OwnerName", DbType.String, 255, connParams.GeneralParams.Private ? m_UserFullName : "");
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			// False marks an ordinary connection; only SetDefaultConnection sends true.
			m_DbProvider.AddParameter("@Default", DbType.Boolean, 1, false);
			m_DbProvider.AddParameter("@NewItemID", DbType.Int32, 4, null, ParameterDirection.Output);
			m_DbProvider.ExecuteNonQuery();
			if (m_DbProvider.GetOutputParameter("@NewItemID") != DBNull.Value)
			{
				result = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemID"));
			}
			connParams.Id = result;
			connParams.ParentId = parentItemId;
			// Written after the insert because it needs the new Id. Offline it does nothing.
			SetCredPlace(result, connParams.CredentialsParams.CredentialsUsage, connParams.CredentialsParams.CredentialsId);
			SecurityDataItem key = new SecurityDataItem(result, ObjectTypes.vRDConnection, string.Empty);
			if (!SecurityAccessor.ParentChildTable.ContainsKey(key))
			{
				// New connections are always recorded under a connection-folder parent.
				SecurityAccessor.ParentChildTable.Add(key, new SecurityDataItem(parentItemId, ObjectTypes.vRDFolderConn, string.Empty));
			}
			if (connParams.SecurityParams != null)
			{
				SetSecurityOfItem(result, ObjectTypes.vRDConnection, connParams.SecurityParams, connParams.GeneralParams.ConnectionName);
			}
			cp.SetConnectionInCache(connParams);
			return result;
		}

		/// <summary>
		/// Reads this user's default connection from the first row of the result. An empty result
		/// gives null without a message, and any exception is shown and also gives null. The result
		/// is not cached, and no security is loaded for it.
		/// </summary>
		public ConnectionParams GetDefaultConnection()
		{
			DataSet dataSet = null;
			try
			{
				m_DbProvider.SetCommand("vRDGetDefaultConnection");
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				// Uses the caller's open provider; this method does not open one itself.
				dataSet = m_DbProvider.ExecuteDataSet();
				if (dataSet.Tables[0].Rows.Count == 0)
				{
					return null;
				}
				DataRow dr = dataSet.Tables[0].Rows[0];
				return GetConnectionParamsFromDataRow(dr);
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(Resources.MessageBox_DefaultConnectionNotFound_Error, MessageTypes.Error, exception, bLogError: true, bShow: true);
				return null;
			}
		}

		/// <summary>
		/// Stores the per-user default connection with parent -1. It is cached before any database
		/// work, so offline mode still sees it.
		/// </summary>
		public int SetDefaultConnection(ConnectionParams connParams)
		{
			// Set on the caller's object before caching, so the cached copy carries the -1 parent.
			connParams.ParentId = -1;
			cp.SetConnectionInCache(connParams);
			if (GetXmlConfiguration.OfflineMode)
			{
				// Offline, the caller's current Id is returned unchanged, because no database Id
				// can be assigned.
				return connParams.Id;
			}
			try
			{
				// Stays 0 unless the insert returns a non-null Id.
				int result = 0;
				// Id 0 is deleted first, so a new default is inserted rather than stacked on the
				// old one.
				m_DbProvider.SetCommand("vRDDeleteConnection");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, 0);
				m_DbProvider.ExecuteNonQuery();
				// Clears the delete's @Id so it is not sent to the insert procedure, which takes
				// its own parameter list.
				m_DbProvider.ClearAllParameters();
				m_DbProvider.SetCommand("vRDAddNewConnection");
				AddNewConnectionCommonParams(connParams);
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, -1);
				// The default is stored as private to the current user, and @Default is set so the
				// procedure can tell it apart from ordinary connections.
				m_DbProvider.AddParameter("@Private", DbType.Boolean, 1, true);
				m_DbProvider.AddParameter("@OwnerName", DbType.String, 255, m_UserFullName);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				m_DbProvider.AddParameter("@Default", DbType.Boolean, 1, true);
				// Output parameter. A DBNull result below leaves the returned Id at 0.
				m_DbProvider.AddParameter("@NewItemID", DbType.Int32, 4, -1, ParameterDirection.Output);
				m_DbProvider.ExecuteNonQuery();
				if (m_DbProvider.GetOutputParameter("@NewItemID") != DBNull.Value)
				{
					result = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemID"));
				}
				// Records credential usage against the new Id. The returned Id is not written back
				// into connParams here.
				SetCredPlace(result, connParams.CredentialsParams.CredentialsUsage, connParams.CredentialsParams.CredentialsId);
				return result;
			}
			catch (Exception)
			{
				// Any database failure returns 0 with no message; the cached copy stays.
				return 0;
			}
		}

		/// <summary>
		/// Update methods write the cache before the offline check, so offline edits exist only in
		/// memory and the offline snapshot.
		/// </summary>
		public void SetCredentials(int itemId, CredentialsParams credsParams)
		{
			// The edited object replaces the cached one before any database work. A later database
			// failure therefore still leaves the edit in the cache.
			cp.SetCredentialsInCache(credsParams);
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			// Uses the caller's open provider. The parameter list mirrors AddNewCredential, plus
			// @Id to select the row.
			m_DbProvider.SetCommand("vRDSetCredentials");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, credsParams.LastUpdateBy);
			m_DbProvider.AddParameter("@Name", DbType.String, 255, credsParams.Name);
			m_DbProvider.AddParameterLargeText("@Description", credsParams.Description);
			m_DbProvider.AddParameter("@UserName", DbType.String, 255, credsParams.UserName);
			m_DbProvider.AddParameter("@Domain", DbType.String, 255, credsParams.Domain);
			m_DbProvider.AddParameter("@PasswordPrompt", DbType.Boolean, 1, credsParams.PasswordPrompt);
			m_DbProvider.AddParameter("@UseLocalComputer", DbType.Boolean, 1, credsParams.UseLocalComputer);
			// Uses the same password encoding as AddNewCredential, so
			// GetCredentialsParamsFromDataRow can read the row back either way.
			if (!credsParams.PasswordPrompt)
			{
				if (credsParams.Private)
				{
					m_DbProvider.AddParameterLargeText("@Password", Convert.ToBase64String(credsParams.Password));
				}
				else
				{
					m_DbProvider.AddParameterLargeText("@Password", vSecureIT2.Encrypt(vSecureIT2.GetClearTextPassword(credsParams.Password)));
				}
			}
			else
			{
				m_DbProvider.AddParameterLargeText("@Password", string.Empty);
			}
			m_DbProvider.AddParameter("@Private", DbType.Boolean, 1, credsParams.Private);
			m_DbProvider.AddParameter("@OwnerName", DbType.String, 255, credsParams.Private ? m_UserFullName : string.Empty);
			m_DbProvider.ExecuteNonQuery();
			if (credsParams.SecurityParams != null)
			{
				// Security is written with the shared-credential type, whether or not the
				// credential is private.
				SetSecurityOfItem(itemId, ObjectTypes.vRDCredential, credsParams.SecurityParams, credsParams.DisplayName);
			}
		}

		public void SetExternalApplication(int itemId, ExternalAppParams exAppParams)
		{
			cp.SetExternalAppInCache(exAppParams);
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			m_DbProvider.SetCommand("vRDSetExternalApplication");
			// The row is chosen by exAppParams.Id. itemId is only used for the security assignment
			// below.
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, exAppParams.Id);
			m_DbProvider.AddParameter("@DisplayName", DbType.String, 255, exAppParams.DisplayName);
			m_DbProvider.AddParameter("@FileName", DbType.String, 500, exAppParams.FileName);
			m_DbProvider.AddParameter("@Arguments", DbType.String, 255, exAppParams.Arguments);
			m_DbProvider.AddParameter("@ImageId", DbType.String, 40, exAppParams.ImageId);
			m_DbProvider.AddParameter("@WaitForExit", DbType.Boolean, 1, exAppParams.WaitForExit);
			m_DbProvider.AddParameter("@TryToIntegrate", DbType.Boolean, 1, exAppParams.TryToIntegrate);
			m_DbProvider.AddParameter("@UseShellExecute", DbType.Boolean, 1, exAppParams.UseShellExecute);
			m_DbProvider.AddParameter("@MinimumWaitIntegrate", DbType.Int32, 4, exAppParams.MinimumWaitIntegrate);
			m_DbProvider.AddParameter("@MaximumWaitIntegrate", DbType.Int32, 4, exAppParams.MaximumWaitIntegrate);
			m_DbProvider.AddParameter("@MaximumWaitExit", DbType.Int32, 4, exAppParams.MaximumWaitExit);
			m_DbProvider.AddParameter("@WorkDir", DbType.String, 255, exAppParams.WorkDir);
			m_DbProvider.ExecuteNonQuery();
			if (exAppParams.SecurityParams != null)
			{
				SetSecurityOfItem(itemId, ObjectTypes.vRDExternalApp, exAppParams.SecurityParams, exAppParams.DisplayName);
			}
		}

		public void SetFolder(int itemId, FolderParams folderParams)
		{
			// The cache is updated first, as in the other Set methods.
			cp.SetFolderInCache(folderParams);
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			m_DbProvider.SetCommand("vRDSetFolder");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, folderParams.LastUpdateBy);
			m_DbProvider.AddParameter("@Name", DbType.String, 255, folderParams.Name);
			m_DbProvider.AddParameterLargeText("@Description", folderParams.Description);
			m_DbProvider.AddParameter("@DefaultCredId", DbType.Int32, 4, folderParams.DefaultCredId);
			m_DbProvider.AddParameter("@FolderType", DbType.Int32, 4, (int)folderParams.FolderType);
			m_DbProvider.AddParameter("@TabColorStyle", DbType.Int32, 4, folderParams.TabColorStyle);
			m_DbProvider.AddParameter("@TabColor", DbType.String, 20, folderParams.TabColor);
			m_DbProvider.AddParameter("@SynchType", DbType.Int32, 4, folderParams.SyncParams.Type);
			m_DbProvider.AddParameter("@SynchMethod", DbType.Int32, 4, folderParams.SyncParams.Method);
			m_DbProvider.AddParameter("@SynchCredId", DbType.Int32, 4, folderParams.SyncParams.CredId);
			m_DbProvider.AddParameter("@SynchField", DbType.String, 100, folderParams.SyncParams.Field);
			m_DbProvider.AddParameter("@SynchSource", DbType.String, 500, folderParams.SyncParams.Source);
			m_DbProvider.AddParameterLargeText("@SynchExclude", folderParams.SyncParams.Excludes);
			m_DbProvider.AddParameter("@SynchDeleteOption", DbType.Int32, 4, (int)folderParams.SyncParams.DeleteOption);
			m_DbProvider.AddParameter("@SynchStructure", DbType.Boolean, 1, folderParams.SyncParams.FolderStructure);
			m_DbProvider.AddParameter("@ExternalIdent", DbType.String, 100, folderParams.ExternalIdent);
			m_DbProvider.AddParameter("@ImageId", DbType.String, 40, folderParams.ImageId);
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			m_DbProvider.ExecuteNonQuery();
			// Credential usage is rewritten on every save, even when only the name changed.
			// Offline this line is never reached.
			SetCredPlace(itemId, folderParams.CredentialsUsage, folderParams.CredentialsId);
			if (folderParams.SecurityParams != null)
			{
				// Same kind-to-type mapping as in AddNewFolder. It is only needed when a security
				// list was supplied.
				ObjectTypes type = ObjectTypes.vRDFolderConn;
				if (folderParams.FolderType == FolderTypes.AppFolder)
				{
					type = ObjectTypes.vRDFolderApp;
				}
				else if (folderParams.FolderType == FolderTypes.CredFolder)
				{
					type = ObjectTypes.vRDFolderCred;
				}
				SetSecurityOfItem(itemId, type, folderParams.SecurityParams, folderParams.Name);
			}
		}

		/// <summary>
		/// Items identified by an Id use an empty external Id.
		/// </summary>
		private void SetSecurityOfItem(int itemId, ObjectTypes objectType, List<SecurityGroupAssignments> assignments, string name)
		{
			SetSecurityOfItem(itemId, objectType, string.Empty, assignments, name);
		}

		/// <summary>
		/// Assignments the item has but the new list lacks are deleted, then the new list is
		/// written and one change-log entry is added. An unchanged list skips all of this.
		/// </summary>
		private void SetSecurityOfItem(int itemId, ObjectTypes objectType, string externalId, List<SecurityGroupAssignments> assignments, string name)
		{
			// The current assignments are read from SecurityDb on each call, not taken from the
			// item.
			List<SecurityGroupAssignments> securityAssignmentsForItem = SecurityDb.GetSecurityAssignmentsForItem(itemId, objectType, externalId);
			if (!securityAssignmentsForItem.Equals(assignments))
			{
				foreach (SecurityGroupAssignments item in securityAssignmentsForItem)
				{
					// Each group the item has now that is missing from the new list is deleted,
					// one at a time, before the full new list is written.
					if (!assignments.Contains(item))
					{
						SecurityDb.DeleteSecurityGroupForItem(itemId, objectType, externalId, item.GroupId);
					}
				}
				SecurityDb.UpdateSecurityAssignmentsOfItem(itemId, objectType, externalId, assignments);
				// Adds one change-log entry per call. It is recorded as a security change to an
				// assignment, with the item's Id as its detail.
				ChangeLogAccessor.ChangeLog.InsertChangeLog(itemId, name, (int)objectType, externalId, TopicTypes.Assignment, ModuleTypes.vRD, ChangeLogActions.Changed, "ChangeLogActions.Security.Changed", itemId.ToString());
			}
		}

		public void SetConnection(int itemId, ConnectionParams connParams)
		{
			cp.SetConnectionInCache(connParams);
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			m_DbProvider.SetCommand("vRDSetConnection");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.AddParameter("@LastUpdateBy", DbType.String, 100, connParams.LastUpdateBy);
			m_DbProvider.AddParameter("@ConnectionName", DbType.String, 255, connParams.GeneralParams.ConnectionName);
			m_DbProvider.AddParameter("@ExternalIdent", DbType.String, 100, connParams.GeneralParams.ExternalIdent);
			m_DbProvider.AddParameter("@ServerName", DbType.String, 255, connParams.GeneralParams.ServerName);
			m_DbProvider.AddParameter("@MACAddress", DbType.String, 255, connParams.GeneralParams.MACAddress);
			m_DbProvider.AddParameter("@MgmtBoardUrl", DbType.String, 255, connParams.GeneralParams.MgmtBoardUrl);
			m_DbProvider.AddParameterLargeText("@Description", connParams.GeneralParams.Description);
			m_DbProvider.AddParameter("@ConnectionPlace", DbType.Int32, 4, connParams.GeneralParams.ConnectionPlace);
			m_DbProvider.AddParameter("@AutoSize", DbType.Boolean, 1, connParams.GeneralParams.AutoSize);
			m_DbProvider.AddParameter("@ResolutionX", DbType.Int32, 4, connParams.GeneralParams.ResolutionX);
			m_DbProvider.AddParameter("@ResolutionY", DbType.Int32, 4, connParams.GeneralParams.ResolutionY);
			m_DbProvider.AddParameter("@DefaultProtocol", DbType.Int32, 4, connParams.GeneralParams.DefaultProtocol);
			m_DbProvider.AddParameter("@IconId", DbType.String, 50, connParams.GeneralParams.IconId.ToString());
			m_DbProvider.AddParameter("@PreExtAppId", DbType.Int32, 4, connParams.GeneralParams.PreExtAppId);
			m_DbProvider.AddParameter("@PostExtAppId", DbType.Int32, 4, connParams.GeneralParams.PostExtAppId);
			m_DbProvider.AddParameter("@Monitor", DbType.Int32, 4, connParams.GeneralParams.Monitor);
			m_DbProvider.AddParameter("@TabColorStyle", DbType.Int32, 4, connParams.GeneralParams.TabColorStyle);
			m_DbProvider.AddParameter("@TabColor", DbType.String, 20, connParams.GeneralParams.TabColor);
			m_DbProvider.AddParameter("@DefaultCredId", DbType.Int32, 4, connParams.CredentialsParams.DefaultCredId);
			m_DbProvider.AddParameter("@Port", DbType.String, 10, connParams.RDPParams.Port);
			m_DbProvider.AddParameter("@Console", DbType.Boolean, 1, connParams.RDPParams.Console);
			m_DbProvider.AddParameter("@Compression", DbType.Boolean, 1, connParams.RDPParams.Compression);
			m_DbProvider.AddParameter("@UseMultimon", DbType.Boolean, 1, connParams.RDPParams.UseMultimon);
			m_DbProvider.AddParameter("@DisableCredSspSupport", DbType.Boolean, 1, connParams.RDPParams.DisableCredSspSupport);
			m_DbProvider.AddParameter("@ClipBoard", DbType.Boolean, 1, connParams.RDPParams.ClipBoard);
			m_DbProvider.AddParameter("@Printer", DbType.Boolean, 1, connParams.RDPParams.Printer);
			m_DbProvider.AddParameter("@Serial", DbType.Boolean, 1, connParams.RDPParams.Serial);
			m_DbProvider.AddParameter("@LocalDrives", DbType.Boolean, 1, connParams.RDPParams.LocalDrives);
			m_DbProvider.AddParameter("@PlugAndPlayDevices", DbType.Boolean, 1, connParams.RDPParams.PlugAndPlayDevices);
			m_DbProvider.AddParameter("@SmartCard", DbType.Boolean, 1, connParams.RDPParams.SmartCard);
			m_DbProvider.AddParameter("@DisplayConnBar", DbType.Boolean, 1, connParams.RDPParams.DisplayConnectionBar);
			m_DbProvider.AddParameter("@DesktopBackground", DbType.Boolean, 1, connParams.RDPParams.DesktopBackground);
			m_DbProvider.AddParameter("@WindowDrag", DbType.Boolean, 1, connParams.RDPParams.WindowDrag);
			m_DbProvider.AddParameter("@Themes", DbType.Boolean, 1, connParams.RDPParams.Themes);
			m_DbProvider.AddParameter("@BitmapCaching", DbType.Boolean, 1, connParams.RDPParams.BitmapCaching);
			m_DbProvider.AddParameter("@ReconnectIfDropped", DbType.Boolean, 1, connParams.RDPParams.ReconnectIfDropped);
			m_DbProvider.AddParameter("@DirectX", DbType.Boolean, 1, connParams.RDPParams.DirectX);
			m_DbProvider.AddParameter("@DesktopComposition", DbType.Boolean, 1, connParams.RDPParams.EnableDesktopComposition);
			m_DbProvider.AddParameter("@SmartSizing", DbType.Boolean, 1, connParams.RDPParams.SmartSizing);
			m_DbProvider.AddParameter("@FontSmoothing", DbType.Boolean, 1, connParams.RDPParams.EnableFontSmoothing);
			m_DbProvider.AddParameter("@RemoteAudio", DbType.Int32, 4, connParams.RDPParams.RemoteAudioPlayback);
			m_DbProvider.AddParameter("@RemoteAudioRecording", DbType.Int32, 4, connParams.RDPParams.RemoteAudioRecording);
			m_DbProvider.AddParameter("@KeyboardMode", DbType.Int32, 4, connParams.RDPParams.KeyboardMode);
			m_DbProvider.AddParameter("@RDPColorDepth", DbType.Int32, 4, connParams.RDPParams.ColorDepth);
			m_DbProvider.AddParameter("@TSGUsageMethod", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGUsageMethod);
			m_DbProvider.AddParameter("@TSGServerName", DbType.String, 255, connParams.RDPAdvancedParams.TSGServerName);
			m_DbProvider.AddParameter("@TSGBypass", DbType.Boolean, 1, connParams.RDPAdvancedParams.TSGBypass);
			m_DbProvider.AddParameter("@TSGCredId", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGCredentialsId);
			m_DbProvider.AddParameter("@TSGCredMode", DbType.Int32, 4, connParams.RDPAdvancedParams.TSGCredMode);
			m_DbProvider.AddParameter("@AuthenticationLevel", DbType.Int32, 4, connParams.RDPAdvancedParams.AuthenticationLevel);
			m_DbProvider.AddParameter("@UseStartProgram", DbType.Boolean, 1, connParams.RDPAdvancedParams.UseStartProgram);
			m_DbProvider.AddParameter("@StartProgram", DbType.String, 255, connParams.RDPAdvancedParams.StartProgram);
			m_DbProvider.AddParameter("@WorkDir", DbType.String, 255, connParams.RDPAdvancedParams.WorkDir);
			m_DbProvider.AddParameter("@ICAPort", DbType.String, 10, connParams.ICAParams.Port);
			m_DbProvider.AddParameter("@ICAEncryption", DbType.Int32, 4, connParams.ICAParams.Encryption);
			m_DbProvider.AddParameter("@ICALocalDrives", DbType.Boolean, 1, connParams.ICAParams.LocalDrives);
			m_DbProvider.AddParameter("@ICAPrinter", DbType.Boolean, 1, connParams.ICAParams.Printer);
			m_DbProvider.AddParameter("@ICALPTPort", DbType.Boolean, 1, connParams.ICAParams.LPTPort);
			m_DbProvider.AddParameter("@ICACOMPort", DbType.Boolean, 1, connParams.ICAParams.COMPort);
			m_DbProvider.AddParameter("@ICASmartSizing", DbType.Boolean, 1, connParams.ICAParams.SmartSizing);
			m_DbProvider.AddParameter("@ICACompression", DbType.Boolean, 1, connParams.ICAParams.Compression);
			m_DbProvider.AddParameter("@ICABitmapCaching", DbType.Boolean, 1, connParams.ICAParams.BitmapCaching);
			m_DbProvider.AddParameter("@ICAQueue", DbType.Boolean, 1, connParams.ICAParams.Queue);
			m_DbProvider.AddParameter("@ICASessionReliability", DbType.Boolean, 1, connParams.ICAParams.SessionReliability);
			m_DbProvider.AddParameter("@ICARemoteAudio", DbType.Int32, 4, connParams.ICAParams.RemoteAudio);
			m_DbProvider.AddParameter("@ICAColorDepth", DbType.Int32, 4, connParams.ICAParams.ColorDepth);
			m_DbProvider.AddParameter("@VNCPort", DbType.String, 10, connParams.VNCParams.Port);
			m_DbProvider.AddParameter("@VNCAuthentication", DbType.Int32, 4, connParams.VNCParams.Authentication);
			m_DbProvider.AddParameter("@VNCEncoding", DbType.Int32, 4, connParams.VNCParams.Encoding);
			m_DbProvider.AddParameter("@VNCCopyRect", DbType.Boolean, 1, connParams.VNCParams.CopyRect);
			m_DbProvider.AddParameter("@VNCSharedConnection", DbType.Boolean, 1, connParams.VNCParams.SharedConnection);
			m_DbProvider.AddParameter("@VNCViewOnly", DbType.Boolean, 1, connParams.VNCParams.ViewOnly);
			m_DbProvider.AddParameter("@VNCCursor", DbType.Int32, 4, connParams.VNCParams.Cursor);
			m_DbProvider.AddParameter("@VNCCursorShape", DbType.Int32, 4, connParams.VNCParams.CursorShape);
			m_DbProvider.AddParameter("@VNCAutoSizeMode", DbType.Int32, 4, connParams.VNCParams.AutoSizeMode);
			m_DbProvider.AddParameter("@VNCCustomCompression", DbType.Boolean, 1, connParams.VNCParams.CustomCompression);
			m_DbProvider.AddParameter("@VNCCustomCompressionValue", DbType.Int32, 4, connParams.VNCParams.CustomCompressionValue);
			m_DbProvider.AddParameter("@VNCJPEGCompression", DbType.Boolean, 1, connParams.VNCParams.JPEGCompression);
			m_DbProvider.AddParameter("@VNCJPEGCompressionValue", DbType.Int32, 4, connParams.VNCParams.JPEGCompressionValue);
			m_DbProvider.AddParameter("@VNCEnable8BitColor", DbType.Boolean, 1, connParams.VNCParams.Enable8BitColor);
			m_DbProvider.AddParameter("@VNCEmulate3Button", DbType.Boolean, 1, connParams.VNCParams.Emulate3Button);
			m_DbProvider.AddParameter("@VNCSwapButtons", DbType.Boolean, 1, connParams.VNCParams.SwapButtons);
			m_DbProvider.AddParameter("@VNCClipboard", DbType.Boolean, 1, connParams.VNCParams.Clipboard);
			m_DbProvider.AddParameter("@VNCProxyType", DbType.Int32, 4, connParams.VNCParams.ProxyType);
			m_DbProvider.AddParameter("@VNCProxyIP", DbType.String, 100, connParams.VNCParams.ProxyIP);
			m_DbProvider.AddParameter("@VNCProxyPort", DbType.Int32, 4, connParams.VNCParams.ProxyPort);
			m_DbProvider.AddParameter("@VNCProxyCredId", DbType.Int32, 4, connParams.VNCParams.ProxyCredentialsId);
			m_DbProvider.AddParameter("@VNCDSMKeyStorage", DbType.Int32, 4, connParams.VNCParams.DSMKeyStorage);
			m_DbProvider.AddParameter("@VNCDSMKeyPath", DbType.String, 50, connParams.VNCParams.DSMKeyPath);
			m_DbProvider.AddParameter("@VNCDSMKeyHex", DbType.String, 50, connParams.VNCParams.DSMKeyHex);
			m_DbProvider.AddParameter("@SSHPuTTYSession", DbType.String, 255, connParams.SSHParams.PuTTYSession);
			m_DbProvider.AddParameter("@SSHPort", DbType.String, 10, connParams.SSHParams.Port);
			m_DbProvider.AddParameter("@SSHCompression", DbType.Boolean, 1, connParams.SSHParams.Compression);
			m_DbProvider.AddParameter("@TelnetPuTTYSession", DbType.String, 255, connParams.TelnetParams.PuTTYSession);
			m_DbProvider.AddParameter("@TelnetPort", DbType.String, 10, connParams.TelnetParams.Port);
			m_DbProvider.AddParameter("@ExtAppId", DbType.Int32, 4, connParams.ExtAppParams.ExternalAppId);
			m_DbProvider.AddParameter("@ExtAppPort", DbType.Int32, 4, connParams.ExtAppParams.Port);
			m_DbProvider.AddParameter("@Private", DbType.Boolean, 1, connParams.GeneralParams.Private);
			m_DbProvider.AddParameter("@OwnerName", DbType.String, 255, connParams.GeneralParams.Private ? m_UserFullName : "");
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			m_DbProvider.ExecuteNonQuery();
			// Credential usage is saved after the row on every call, even when nothing else
			// changed.
			SetCredPlace(itemId, connParams.CredentialsParams.CredentialsUsage, connParams.CredentialsParams.CredentialsId);
			if (connParams.SecurityParams != null)
			{
				SetSecurityOfItem(itemId, ObjectTypes.vRDConnection, connParams.SecurityParams, connParams.GeneralParams.ConnectionName);
			}
		}

		/// <summary>
		/// Stores which credential an item uses for the current user: the usage kind as an integer
		/// and the personal credential Id. Offline it does nothing, so usage changes made offline
		/// exist only in the cached objects.
		/// </summary>
		public void SetCredPlace(int itemId, CredentialsUsage credUsage, int personalCredId)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				m_DbProvider.SetCommand("vRDSetCredPlace");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				m_DbProvider.AddParameter("@CredentialsUsage", DbType.Int32, 4, (int)credUsage);
				m_DbProvider.AddParameter("@CredentialsId", DbType.Int32, 4, personalCredId);
				m_DbProvider.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Stores, per user, whether an item's children are sorted alphabetically. Offline it does
		/// nothing, and the cache is not changed here.
		/// </summary>
		public void SetIndexTableSort(int itemId, bool sortAlpha)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				m_DbProvider.SetCommand("vRDSetIndexTableSort");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserName", DbType.String, 255, m_UserFullName);
				m_DbProvider.AddParameter("@SortAlpha", DbType.Boolean, 1, sortAlpha);
				m_DbProvider.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Stores an item's manual position for the current user. objectType is only used to find
		/// the item in the cache.
		/// </summary>
		public void SetIndexTableOrderNum(int itemId, int orderNum, ObjectTypes objectType)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				m_DbProvider.SetCommand("vRDSetIndexTableOrder");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@Username", DbType.String, 255, m_UserFullName);
				m_DbProvider.AddParameter("@OrderNum", DbType.Int32, 4, orderNum);
				m_DbProvider.ExecuteNonQuery();
			}
			// The cache is updated even offline, while the database write is skipped.
			if (cp.Caching)
			{
				cp.ChangeItemOrderNum(itemId, orderNum, objectType);
			}
		}

		/// <summary>
		/// Deletes the row, then removes the cache entry and the security assignments. There is no
		/// offline check, and the item's entry in the parent map is left in place.
		/// </summary>
		public void DeleteCredentials(int itemId)
		{
			m_DbProvider.SetCommand("vRDDeleteCredentials");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.ExecuteNonQuery();
			cp.RemoveCredentialsFromCache(itemId);
			SecurityAccessor.DeleteSecurityGroupAssignmentsForItem(itemId, ObjectTypes.vRDCredential);
		}

		public void DeleteFolder(int itemId)
		{
			// Same order as DeleteCredentials: database first, then cache, then security.
			m_DbProvider.SetCommand("vRDDeleteFolder");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.ExecuteNonQuery();
			cp.RemoveFolderFromCache(itemId);
			// Badarg is passed because the folder kind is not known here.
			SecurityAccessor.DeleteSecurityGroupAssignmentsForItem(itemId, ObjectTypes.Badarg);
		}

		public void DeleteExternalApplication(int itemId)
		{
			m_DbProvider.SetCommand("vRDDeleteExternalApplication");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.ExecuteNonQuery();
			m_DbProvider.CloseConnection();
			cp.RemoveExternalAppFromCache(itemId);
			SecurityAccessor.DeleteSecurityGroupAssignmentsForItem(itemId, ObjectTypes.vRDExternalApp);
		}

		/// <summary>
		/// Deletes a connection row, then its cache entry and its connection-type security
		/// assignments.
		/// </summary>
		public void DeleteConnection(int itemId)
		{
			m_DbProvider.SetCommand("vRDDeleteConnection");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
			m_DbProvider.ExecuteNonQuery();
			cp.RemoveConnectionFromCache(itemId);
			SecurityAccessor.DeleteSecurityGroupAssignmentsForItem(itemId, ObjectTypes.vRDConnection);
		}

		/// <summary>
		/// An Id of 0 or less means there is no row, and null is returned.
		/// </summary>
		private CredentialsParams GetCredentialsParamsFromDataRow(DataRow dr)
		{
			// The Id is read once here and again below. Any Id of 0 or less is taken as "no
			// credential".
			if (CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Id") <= 0)
			{
				return null;
			}
			CredentialsParams credentialsParams = new CredentialsParams();
			credentialsParams.Id = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Id");
			// ToLocalTime treats a time of unspecified kind as UTC, so stored times are returned
			// in local time.
			credentialsParams.LastUpdate = CommonLib.Helper.Helper.GetDateTimeFromDataRow(dr, "LastUpdate").ToLocalTime();
			credentialsParams.LastUpdateBy = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "LastUpdateBy");
			credentialsParams.Name = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Name");
			credentialsParams.Description = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Description");
			credentialsParams.UserName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "UserName");
			credentialsParams.Domain = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Domain");
			credentialsParams.PasswordPrompt = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "PasswordPrompt");
			credentialsParams.UseLocalComputer = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "UseLocalComputer");
			credentialsParams.Private = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Private");
			// A failed decrypt does not drop the credential. It is returned flagged with
			// DecryptionError, so the user can still see and fix it.
			try
			{
				if (!credentialsParams.PasswordPrompt)
				{
					if (credentialsParams.Private)
					{
						// Reverses the write path: for private credentials, the Base64 text is
						// decoded back to bytes.
						credentialsParams.Password = Convert.FromBase64String(CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Password"));
					}
					else
					{
						// Shared passwords are decrypted to clear text and then turned back into
						// the in-memory form with SetClearTextPassword.
						credentialsParams.Password = vSecureIT2.SetClearTextPassword(vSecureIT2.Decrypt(CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Password")));
					}
				}
			}
			catch (Exception exception)
			{
				credentialsParams.DecryptionError = true;
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_CredentialsDecrypt_Error, credentialsParams.DisplayName, credentialsParams.Id), MessageTypes.Error, exception, bLogError: true, bShow: true);
			}
			// Tree columns are optional because not every procedure returns them. A missing column
			// leaves the default of a new CredentialsParams.
			if (dr.Table.Columns.Contains("ParentItemId"))
			{
				credentialsParams.ParentId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ParentItemId");
			}
			if (dr.Table.Columns.Contains("OrderNum"))
			{
				credentialsParams.OrderNum = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "OrderNum");
			}
			if (dr.Table.Columns.Contains("SortAlpha"))
			{
				credentialsParams.SortAlpha = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SortAlpha");
			}
			return credentialsParams;
		}

		/// <summary>
		/// Checks the cache first, then calls vRDGetCredentials for this user. A database hit is
		/// cached and given its security assignments. Any failure is shown and gives null.
		/// </summary>
		public CredentialsParams GetCredentials(int itemId)
		{
			try
			{
				// Ids of 0 or less are never looked up.
				if (itemId <= 0)
				{
					return null;
				}
				CredentialsParams credentialsFromCache = cp.GetCredentialsFromCache(itemId);
				if (credentialsFromCache != null)
				{
					return credentialsFromCache;
				}
				m_DbProvider.SetCommand("vRDGetCredentials");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// An empty result makes Rows[0] throw. The catch below turns that into a not-found
				// message and null.
				DataRow dr = dataSet.Tables[0].Rows[0];
				// A row with Id 0 or less gives null, which is returned without caching.
				credentialsFromCache = GetCredentialsParamsFromDataRow(dr);
				if (credentialsFromCache != null)
				{
					cp.SetCredentialsInCache(credentialsFromCache);
					credentialsFromCache.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(credentialsFromCache.Id, credentialsFromCache.Private ? ObjectTypes.vRDCredentialPrivate : ObjectTypes.vRDCredential);
				}
				return credentialsFromCache;
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_CredentialsNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return null;
			}
		}

		/// <summary>
		/// Note: unlike GetCredentials, this looks up security as shared-credential type even for
		/// private ones.
		/// </summary>
		public CredentialsParams GetCredentialsSilent(int itemId)
		{
			try
			{
				if (itemId <= 0)
				{
					return null;
				}
				CredentialsParams credentialsFromCache = cp.GetCredentialsFromCache(itemId);
				if (credentialsFromCache != null)
				{
					return credentialsFromCache;
				}
				m_DbProvider.SetCommand("vRDGetCredentials");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				DataRow dr = dataSet.Tables[0].Rows[0];
				credentialsFromCache = GetCredentialsParamsFromDataRow(dr);
				if (credentialsFromCache != null)
				{
					cp.SetCredentialsInCache(credentialsFromCache);
					credentialsFromCache.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(credentialsFromCache.Id, ObjectTypes.vRDCredential);
				}
				return credentialsFromCache;
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_CredentialsNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return null;
			}
		}

		/// <summary>
		/// Returns true when the procedure returns any row for this folder and user. Any exception,
		/// including a missing provider, gives false with no message.
		/// </summary>
		public bool HasFolderPrivateCredsFromOtherUser(int parentItemId)
		{
			try
			{
				m_DbProvider.SetCommand("vRDGetPrivateCredsFromOtherUser");
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// Only the row count matters; the rows' contents are not read.
				if (dataSet.Tables[0].Rows.Count > 0)
				{
					return true;
				}
				return false;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>
		/// With caching on, the first call loads every credential, using -2 as the "all" marker,
		/// and fills the cache. Later calls are served from the cache. The password-change mode
		/// always reloads and returns all credentials regardless of parent.
		/// </summary>
		public List<CredentialsParams> GetSubCredentials(int parentItemId)
		{
			List<CredentialsParams> list = null;
			if (cp.Caching || m_GetAllCredentialsForPwdChange)
			{
				// The full load runs on the first call, and on every call while the
				// password-change switch is set.
				if (!cp.ReadAllSubCredentials || m_GetAllCredentialsForPwdChange)
				{
					// Set before the query. If it throws, later calls still use the partly filled
					// cache.
					cp.ReadAllSubCredentials = true;
					if (list == null)
					{
						list = new List<CredentialsParams>();
					}
					// One query returns every credential this user can see, whatever the requested
					// parent.
					m_DbProvider.SetCommand("vRDGetSubCredentials");
					m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, -2);
					m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
					DataSet dataSet = m_DbProvider.ExecuteDataSet();
					DataRowCollection rows = dataSet.Tables[0].Rows;
					foreach (DataRow item in rows)
					{
						CredentialsParams credentialsParams = GetCredentialsParamsFromDataRow(item);
						if (credentialsParams != null)
						{
							cp.SetCredentialsInCache(credentialsParams);
							// Every credential is cached, but only those under the requested
							// parent go into the returned list, or all of them in password-change
							// mode.
							if (credentialsParams.ParentId == parentItemId || m_GetAllCredentialsForPwdChange)
							{
								list.Add(credentialsParams);
							}
							// Security is attached after the item is cached. The private or shared
							// type decides which assignments are read.
							credentialsParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(credentialsParams.Id, credentialsParams.Private ? ObjectTypes.vRDCredentialPrivate : ObjectTypes.vRDCredential);
						}
					}
				}
				else
				{
					// Later calls take the parent's credentials from the cache with no database
					// access.
					list = cp.GetCredentialListFromCache(parentItemId);
				}
			}
			else
			{
				// Without caching, the procedure is asked only for the parent's own credentials,
				// and nothing is cached.
				if (list == null)
				{
					list = new List<CredentialsParams>();
				}
				m_DbProvider.SetCommand("vRDGetSubCredentials");
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				DataRowCollection rows = dataSet.Tables[0].Rows;
				foreach (DataRow item2 in rows)
				{
					CredentialsParams credentialsParams = GetCredentialsParamsFromDataRow(item2);
					if (credentialsParams != null)
					{
						list.Add(credentialsParams);
						credentialsParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(credentialsParams.Id, credentialsParams.Private ? ObjectTypes.vRDCredentialPrivate : ObjectTypes.vRDCredential);
					}
				}
			}
			return list;
		}

		/// <summary>
		/// With caching, the first call for a folder kind loads every folder of that kind, caches
		/// each one with its security and fills in inherited tab colors; later calls read the
		/// parent's folders from the cache. Without caching, only the parent's folders are read,
		/// with security but no inherited tab colors.
		/// </summary>
		public List<FolderParams> GetSubFolders(int parentItemId, FolderTypes folderType)
		{
			List<FolderParams> list = null;
			if (cp.Caching)
			{
				// Each folder kind has its own "all loaded" flag. Loading one kind does not mark
				// the others as loaded.
				if ((!cp.ReadAllSubFoldersApp && folderType == FolderTypes.AppFolder) || (!cp.ReadAllSubFoldersConn && folderType == FolderTypes.ConnectionFolder) || (!cp.ReadAllSubFoldersCred && folderType == FolderTypes.CredFolder))
				{
					if (folderType == FolderTypes.AppFolder)
					{
						cp.ReadAllSubFoldersApp = true;
					}
					if (folderType == FolderTypes.ConnectionFolder)
					{
						cp.ReadAllSubFoldersConn = true;
					}
					if (folderType == FolderTypes.CredFolder)
					{
						cp.ReadAllSubFoldersCred = true;
					}
					if (list == null)
					{
						list = new List<FolderParams>();
					}
					m_DbProvider.SetCommand("vRDGetSubFolders");
					// Drops any data left on the provider by an earlier command before this one
					// runs.
					m_DbProvider.ClearDataSet();
					// -100 asks for every folder of this kind. GetFolder treats -100 as having no
					// folder.
					m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, -100);
					m_DbProvider.AddParameter("@FolderType", DbType.Int32, 4, (int)folderType);
					m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
					// Copied because GetTabColorFromParent and GetFolder below reuse the same
					// provider and would overwrite its data set.
					DataSet dataSet = m_DbProvider.ExecuteDataSet().Copy();
					DataRowCollection rows = dataSet.Tables[0].Rows;
					foreach (DataRow item in rows)
					{
						// Reading a row can move a folder that lists itself as its parent, which
						// runs a command on the shared provider in the middle of this loop. The
						// copied data set keeps this loop's rows intact.
						FolderParams folderParams = GetFolderParamsFromDataRow(item);
						if (folderType == FolderTypes.ConnectionFolder)
						{
							// Only connection folders get an inherited tab color here, found by
							// walking up from their parent.
							folderParams.InheritedTabColor = GetTabColorFromParent(folderParams.ParentId);
						}
						// Security is read with the type that matches each folder's own kind.
						folderParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(folderParams.Id, GetObjectTypeFromvRDFolderType(folderParams.FolderType));
						cp.SetFolderInCache(folderParams);
						// Both the parent and the kind must match, so the list holds only direct
						// children of the requested kind.
						if (folderParams.ParentId == parentItemId && folderParams.FolderType == folderType)
						{
							list.Add(folderParams);
						}
					}
					// After all folders are cached, inherited tab colors are spread down from the
					// root folder 0.
					FolderParams folder = GetFolder(0);
					cp.SetInheritedFolderTabColors(0, (folder != null) ? folder.TabColor : string.Empty);
				}
				else
				{
					// Later calls for this kind are served from the cache.
					list = cp.GetFolderListFromCache(parentItemId, folderType);
				}
			}
			else
			{
				if (list == null)
				{
					list = new List<FolderParams>();
				}
				m_DbProvider.SetCommand("vRDGetSubFolders");
				m_DbProvider.ClearDataSet();
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.AddParameter("@FolderType", DbType.Int32, 4, (int)folderType);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet().Copy();
				DataRowCollection rows = dataSet.Tables[0].Rows;
				foreach (DataRow item2 in rows)
				{
					FolderParams folderParams = GetFolderParamsFromDataRow(item2);
					// Non-caching path: security is read for each folder, and nothing is cached.
					folderParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(folderParams.Id, GetObjectTypeFromvRDFolderType(folderParams.FolderType));
					list.Add(folderParams);
				}
			}
			return list;
		}

		/// <summary>
		/// Walks up the tree past folders with no color and stops at the root, where Id and
		/// ParentId are both 0. "Random" is passed on as a marker rather than a color.
		/// </summary>
		private string GetTabColorFromParent(int parentItemId)
		{
			// The walk starts at the given folder, not at the item itself. GetFolder may query the
			// database on a cache miss, which is why callers work on copied data sets.
			FolderParams folderParams = GetFolder(parentItemId);
			// Example: for a connection in folder 7 with style NoColor, whose parent 3 has another
			// style and tab color X, the result is X. The walk also stops at the root when the
			// root has NoColor, and then the root's TabColor is returned.
			while (folderParams != null && folderParams.TabColorStyle == TabColorStyle.NoColor && (folderParams.ParentId != 0 || folderParams.Id != 0))
			{
				folderParams = GetFolder(folderParams.ParentId);
			}
			if (folderParams != null)
			{
				if (folderParams.TabColorStyle == TabColorStyle.Random)
				{
					return "Random";
				}
				return folderParams.TabColor;
			}
			// A missing folder anywhere in the walk, including a failed lookup, ends with an empty
			// string.
			return string.Empty;
		}

		/// <summary>
		/// Same all-or-cache pattern as GetSubConnections, with -1 as the "all" parent on the first
		/// caching call. Apps get no inherited tab color.
		/// </summary>
		public List<ExternalAppParams> GetSubExternalApps(int parentItemId)
		{
			List<ExternalAppParams> list = null;
			if (cp.Caching)
			{
				if (!cp.ReadAllSubExternalApps)
				{
					cp.ReadAllSubExternalApps = true;
					if (list == null)
					{
						list = new List<ExternalAppParams>();
					}
					m_DbProvider.SetCommand("vRDGetSubExternalApps");
					m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, -1);
					m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
					DataSet dataSet = m_DbProvider.ExecuteDataSet();
					DataRowCollection rows = dataSet.Tables[0].Rows;
					foreach (DataRow item in rows)
					{
						// Each row becomes an app, and its security assignments are read with the
						// app type.
						ExternalAppParams externalAppParams = ReadExAppFromProvider(item);
						externalAppParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(externalAppParams.Id, ObjectTypes.vRDExternalApp);
						cp.SetExternalAppInCache(externalAppParams);
						// Every app is cached, but only direct children of the requested parent
						// are returned.
						if (externalAppParams.ParentId == parentItemId)
						{
							list.Add(externalAppParams);
						}
					}
				}
				else
				{
					list = cp.GetExternalAppListFromCache(parentItemId);
				}
			}
			else
			{
				if (list == null)
				{
					list = new List<ExternalAppParams>();
				}
				m_DbProvider.SetCommand("vRDGetSubExternalApps");
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				DataRowCollection rows = dataSet.Tables[0].Rows;
				foreach (DataRow item2 in rows)
				{
					ExternalAppParams externalAppParams = ReadExAppFromProvider(item2);
					externalAppParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(externalAppParams.Id, ObjectTypes.vRDExternalApp);
					list.Add(externalAppParams);
				}
			}
			return list;
		}

		/// <summary>
		/// Loads full connection data by calling the flag overload with false.
		/// </summary>
		public List<ConnectionParams> GetSubConnections(int parentItemId)
		{
			return GetSubConnections(parentItemId, loadStructureDataOnly: false);
		}

		/// <summary>
		/// With caching, the first call loads every connection with -1 as the "all" parent, gives
		/// each one its inherited tab color and security, and caches it; later calls read the
		/// parent's list from the cache. Without caching, only the parent's connections are read,
		/// and nothing is cached.
		/// </summary>
		public List<ConnectionParams> GetSubConnections(int parentItemId, bool loadStructureDataOnly)
		{
			List<ConnectionParams> list = null;
			if (cp.Caching)
			{
				if (!cp.ReadAllSubConnections)
				{
					cp.ReadAllSubConnections = true;
					if (list == null)
					{
						list = new List<ConnectionParams>();
					}
					m_DbProvider.SetCommand("vRDGetSubConnections");
					m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, -1);
					m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
					// Copied because GetTabColorFromParent below can run other commands on the
					// shared provider.
					DataSet dataSet = m_DbProvider.ExecuteDataSet().Copy();
					DataRowCollection rows = dataSet.Tables[0].Rows;
					foreach (DataRow item in rows)
					{
						ConnectionParams connectionParams = GetConnectionParamsFromDataRow(item);
						// Computed for each connection, so each one may walk up several folders.
						// Folders already in the cache cost no query.
						connectionParams.GeneralParams.InheritedTabColor = GetTabColorFromParent(connectionParams.ParentId);
						connectionParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(connectionParams.Id, ObjectTypes.vRDConnection);
						cp.SetConnectionInCache(connectionParams);
						if (connectionParams.ParentId == parentItemId)
						{
							list.Add(connectionParams);
						}
					}
				}
				else
				{
					list = cp.GetConnectionListFromCache(parentItemId);
				}
			}
			else
			{
				if (list == null)
				{
					list = new List<ConnectionParams>();
				}
				m_DbProvider.SetCommand("vRDGetSubConnections");
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// Copied for the same reason as above: the tab-color walk reuses the provider.
				dataSet = dataSet.Copy();
				DataRowCollection rows = dataSet.Tables[0].Rows;
				foreach (DataRow item2 in rows)
				{
					ConnectionParams connectionParams = GetConnectionParamsFromDataRow(item2);
					connectionParams.GeneralParams.InheritedTabColor = GetTabColorFromParent(connectionParams.ParentId);
					connectionParams.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(connectionParams.Id, ObjectTypes.vRDConnection);
					list.Add(connectionParams);
				}
			}
			return list;
		}

		/// <summary>
		/// Optional columns are read only when the procedure returned them. A null OrderNum sorts
		/// last (int.MaxValue), and a null sort flag means alphabetical.
		/// </summary>
		private FolderParams GetFolderParamsFromDataRow(DataRow dr)
		{
			// Fields of a new FolderParams that no column sets keep their defaults; ParentId stays
			// at its default when the column is missing.
			FolderParams folderParams = new FolderParams();
			folderParams.Id = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Id");
			if (dr.Table.Columns.Contains("ParentItemId"))
			{
				folderParams.ParentId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ParentItemId");
			}
			folderParams.LastUpdate = CommonLib.Helper.Helper.GetDateTimeFromDataRow(dr, "LastUpdate").ToLocalTime();
			folderParams.LastUpdateBy = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "LastUpdateBy");
			folderParams.Name = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Name");
			folderParams.Description = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Description");
			folderParams.ImageId = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ImageId");
			// Tab color style, folder kind and sync settings are stored as integers and cast back
			// to their enums. An integer with no matching member becomes an unnamed enum value.
			folderParams.TabColorStyle = (TabColorStyle)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "TabColorStyle");
			folderParams.TabColor = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "TabColor");
			folderParams.FolderType = (FolderTypes)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "FolderType");
			folderParams.SyncParams.Type = (FolderSyncType)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "SynchType");
			folderParams.SyncParams.Method = (FolderSyncMethod)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "SynchMethod");
			folderParams.SyncParams.CredId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "SynchCredId");
			folderParams.SyncParams.Field = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "SynchField");
			folderParams.SyncParams.Source = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "SynchSource");
			folderParams.SyncParams.Excludes = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "SynchExclude");
			folderParams.SyncParams.DeleteOption = (FolderSyncDeleteOptions)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "SynchDeleteOption");
			folderParams.SyncParams.FolderStructure = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SynchStructure");
			folderParams.ExternalIdent = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ExternalIdent");
			// Only connection folders read the default credential and the credential usage. Other
			// kinds keep the defaults of a new FolderParams.
			if (folderParams.FolderType == FolderTypes.ConnectionFolder)
			{
				folderParams.DefaultCredId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "DefaultCredId");
				if (dr.Table.Columns.Contains("CredUsage"))
				{
					folderParams.CredentialsUsage = (CredentialsUsage)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "CredUsage");
				}
				if (dr.Table.Columns.Contains("CredId"))
				{
					folderParams.CredentialsId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "CredId");
				}
			}
			if (dr.Table.Columns.Contains("OrderNum"))
			{
				// Example: a folder with no stored position gets int.MaxValue and so sorts after
				// every folder that has a number.
				if (dr["OrderNum"] == DBNull.Value)
				{
					folderParams.OrderNum = int.MaxValue;
				}
				else
				{
					folderParams.OrderNum = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "OrderNum");
				}
			}
			if (dr.Table.Columns.Contains("SortAlpha"))
			{
				if (dr["SortAlpha"] == DBNull.Value)
				{
					folderParams.SortAlpha = true;
				}
				else
				{
					folderParams.SortAlpha = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SortAlpha");
				}
			}
			if (dr.Table.Columns.Contains("ParentSortAlpha"))
			{
				if (dr["ParentSortAlpha"] == DBNull.Value)
				{
					folderParams.ParentSortAlpha = true;
				}
				else
				{
					folderParams.ParentSortAlpha = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ParentSortAlpha");
				}
			}
			// A folder that lists itself as its parent would loop tree walks forever. It is moved
			// under root, both here and in the database.
			if (folderParams.Id == folderParams.ParentId && folderParams.Id > 0)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_FolderPointToItself, folderParams.Name, folderParams.Id), MessageTypes.Error, string.Empty, bLogError: true);
				folderParams.ParentId = 0;
				// The repair uses connection-folder types whatever the folder kind, and it runs
				// during a read. The database row is changed unless offline, and the parent map
				// entry is replaced.
				MoveItem(folderParams.Id, 0, ObjectTypes.vRDFolderConn, ObjectTypes.vRDFolderConn);
			}
			return folderParams;
		}

		/// <summary>
		/// Loads full folder data by calling the flag overload with false.
		/// </summary>
		public FolderParams GetFolder(int itemId)
		{
			return GetFolder(itemId, loadStructureDataOnly: false);
		}

		/// <summary>
		/// Checks the cache first, then calls vRDGetFolder for this user; a found folder is cached
		/// with its security. An empty result gives null without a message, and an exception is
		/// logged and gives null.
		/// </summary>
		public FolderParams GetFolder(int itemId, bool loadStructureDataOnly)
		{
			try
			{
				// -100 is the "all folders" marker, not a real folder.
				if (itemId == -100)
				{
					return null;
				}
				FolderParams folderFromCache = cp.GetFolderFromCache(itemId);
				if (folderFromCache != null)
				{
					return folderFromCache;
				}
				// Parameters and data are cleared because this can be called while another command
				// on the shared provider is half-built, for example from a tree walk.
				m_DbProvider.ClearAllParameters();
				// The data set is cleared as well as the parameters, so no rows from an earlier
				// command can be read as this folder.
				m_DbProvider.ClearDataSet();
				m_DbProvider.SetCommand("vRDGetFolder");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// No row gives null without a message, and nothing is cached.
				if (dataSet.Tables[0].Rows.Count == 0)
				{
					return null;
				}
				DataRow dataRow = dataSet.Tables[0].Rows[0];
				FolderParams folderParamsFromDataRow = GetFolderParamsFromDataRow(dataRow);
				// A second result set, when returned, carries the inherited tab color. A value of
				// "Random" there also sets the folder's own style to Random.
				if (dataSet.Tables.Count > 1 && dataSet.Tables[1].Rows[0].Table.Columns.Contains("InheritedTabColor"))
				{
					folderParamsFromDataRow.InheritedTabColor = CommonLib.Helper.Helper.GetStringFromDataRow(dataSet.Tables[1].Rows[0], "InheritedTabColor");
					if (folderParamsFromDataRow.InheritedTabColor == "Random")
					{
						folderParamsFromDataRow.TabColorStyle = TabColorStyle.Random;
					}
				}
				ObjectTypes ident = ObjectTypes.vRDFolderConn;
				if (folderParamsFromDataRow.FolderType == FolderTypes.CredFolder)
				{
					ident = ObjectTypes.vRDFolderCred;
				}
				else if (folderParamsFromDataRow.FolderType == FolderTypes.AppFolder)
				{
					ident = ObjectTypes.vRDFolderApp;
				}
				// Security is read with the type that matches the folder kind.
				folderParamsFromDataRow.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(itemId, ident);
				cp.SetFolderInCache(folderParamsFromDataRow);
				return folderParamsFromDataRow;
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_FolderNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true);
				return null;
			}
		}

		/// <summary>
		/// Builds a ConnectionParams from one row. Columns that are always returned are read
		/// directly. Tree columns such as ParentItemId, CredUsage, CredId and OrderNum are read
		/// only when the procedure included them.
		/// </summary>
		private ConnectionParams GetConnectionParamsFromDataRow(DataRow dr)
		{
			ConnectionParams connectionParams = new ConnectionParams();
			connectionParams.Id = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Id");
			if (dr.Table.Columns.Contains("ParentItemId"))
			{
				connectionParams.ParentId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ParentItemId");
			}
			// Id -1 is the default connection, which always has parent -1.
			if (connectionParams.Id == -1)
			{
				connectionParams.ParentId = -1;
			}
			// Converted with ToLocalTime, as for credentials and folders.
			connectionParams.LastUpdate = CommonLib.Helper.Helper.GetDateTimeFromDataRow(dr, "LastUpdate").ToLocalTime();
			connectionParams.LastUpdateBy = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "LastUpdateBy");
			connectionParams.GeneralParams.ExternalIdent = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ExternalIdent");
			connectionParams.GeneralParams.ConnectionName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ConnectionName");
			connectionParams.GeneralParams.ServerName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ServerName");
			connectionParams.GeneralParams.MACAddress = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "MACAddress");
			connectionParams.GeneralParams.MgmtBoardUrl = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "MgmtBoardUrl");
			connectionParams.GeneralParams.Description = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Description");
			connectionParams.GeneralParams.ConnectionPlace = (ConnectionPlace)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ConnectionPlace");
			connectionParams.GeneralParams.AutoSize = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "AutoSize");
			connectionParams.GeneralParams.ResolutionX = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ResolutionX");
			connectionParams.GeneralParams.ResolutionY = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ResolutionY");
			connectionParams.GeneralParams.DefaultProtocol = (ConnectionProtocol)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "DefaultProtocol");
			// IconId is read back as a string; the write path sends it through ToString.
			connectionParams.GeneralParams.IconId = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "IconId");
			connectionParams.GeneralParams.PreExtAppId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "PreExtAppId");
			connectionParams.GeneralParams.PostExtAppId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "PostExtAppId");
			connectionParams.GeneralParams.Monitor = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Monitor");
			connectionParams.GeneralParams.TabColorStyle = (TabColorStyle)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "TabColorStyle");
			connectionParams.GeneralParams.TabColor = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "TabColor");
			connectionParams.CredentialsParams.DefaultCredId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "DefaultCredId");
			connectionParams.RDPParams.Port = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Port");
			connectionParams.RDPParams.Console = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Console");
			connectionParams.RDPParams.Compression = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Compression");
			connectionParams.RDPParams.UseMultimon = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "UseMultimon");
			connectionParams.RDPParams.DisableCredSspSupport = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "DisableCredSspSupport");
			connectionParams.RDPParams.ClipBoard = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ClipBoard");
			connectionParams.RDPParams.Printer = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Printer");
			connectionParams.RDPParams.Serial = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Serial");
			connectionParams.RDPParams.LocalDrives = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "LocalDrives");
			connectionParams.RDPParams.PlugAndPlayDevices = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "PlugAndPlayDevices");
			connectionParams.RDPParams.SmartCard = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SmartCard");
			connectionParams.RDPParams.DesktopBackground = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "DesktopBackground");
			connectionParams.RDPParams.WindowDrag = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "WindowDrag");
			connectionParams.RDPParams.Themes = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "Themes");
			connectionParams.RDPParams.BitmapCaching = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "BitmapCaching");
			connectionParams.RDPParams.ReconnectIfDropped = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ReconnectIfDropped");
			connectionParams.RDPParams.DirectX = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "DirectX");
			connectionParams.RDPParams.EnableDesktopComposition = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "DesktopComposition");
			connectionParams.RDPParams.SmartSizing = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SmartSizing");
			connectionParams.RDPParams.EnableFontSmoothing = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "FontSmoothing");
			// Read from the DisplayConnBar column, the same name that both the add and the update
			// paths send.
			connectionParams.RDPParams.DisplayConnectionBar = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "DisplayConnBar");
			connectionParams.RDPParams.RemoteAudioPlayback = (RDPRemoteAudioPlayback)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "RemoteAudio");
			connectionParams.RDPParams.RemoteAudioRecording = (RDPRemoteAudioRecording)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "RemoteAudioRecording");
			connectionParams.RDPParams.KeyboardMode = (RDPKeyboardMode)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "KeyboardMode");
			connectionParams.RDPParams.ColorDepth = (RDPColorDepth)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "RDPColorDepth");
			connectionParams.RDPAdvancedParams.TSGUsageMethod = (TSGUsageMethod)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "TSGUsageMethod");
			connectionParams.RDPAdvancedParams.TSGServerName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "TSGServerName");
			connectionParams.RDPAdvancedParams.TSGBypass = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "TSGBypass");
			connectionParams.RDPAdvancedParams.TSGCredentialsId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "TSGCredId");
			connectionParams.RDPAdvancedParams.TSGCredMode = (TSGCredMode)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "TSGCredMode");
			connectionParams.RDPAdvancedParams.AuthenticationLevel = (AuthenticationLevel)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "AuthenticationLevel");
			connectionParams.RDPAdvancedParams.UseStartProgram = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "UseStartProgram");
			connectionParams.RDPAdvancedParams.StartProgram = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "StartProgram");
			connectionParams.RDPAdvancedParams.WorkDir = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "WorkDir");
			connectionParams.ICAParams.Port = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ICAPort");
			connectionParams.ICAParams.Encryption = (ICAEncryption)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ICAEncryption");
			connectionParams.ICAParams.LocalDrives = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICALocalDrives");
			connectionParams.ICAParams.Printer = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICAPrinter");
			connectionParams.ICAParams.LPTPort = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICALPTPort");
			connectionParams.ICAParams.COMPort = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICACOMPort");
			connectionParams.ICAParams.SmartSizing = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICASmartSizing");
			connectionParams.ICAParams.Compression = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICACompression");
			connectionParams.ICAParams.BitmapCaching = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICABitmapCaching");
			connectionParams.ICAParams.Queue = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICAQueue");
			connectionParams.ICAParams.SessionReliability = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "ICASessionReliability");
			connectionParams.ICAParams.RemoteAudio = (ICARemoteAudio)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ICARemoteAudio");
			connectionParams.ICAParams.ColorDepth = (ICAColorDepth)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ICAColorDepth");
			connectionParams.VNCParams.Port = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "VNCPort");
			connectionParams.VNCParams.Authentication = (VNCAuthentication)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCAuthentication");
			connectionParams.VNCParams.Encoding = (VNCEncoding)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCEncoding");
			connectionParams.VNCParams.CopyRect = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCCopyRect");
			connectionParams.VNCParams.SharedConnection = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCSharedConnection");
			connectionParams.VNCParams.ViewOnly = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCViewOnly");
			connectionParams.VNCParams.Cursor = (VNCCursor)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCCursor");
			connectionParams.VNCParams.CursorShape = (VNCCursorShape)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCCursorShape");
			connectionParams.VNCParams.AutoSizeMode = (VNCAutoSizeMode)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCAutoSizeMode");
			connectionParams.VNCParams.CustomCompression = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCCustomCompression");
			connectionParams.VNCParams.CustomCompressionValue = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCCustomCompressionValue");
			// A stored 0 is bumped to 1, so the value never reads back as 0.
			if (connectionParams.VNCParams.CustomCompressionValue == 0)
			{
				connectionParams.VNCParams.CustomCompressionValue = 1;
			}
			connectionParams.VNCParams.JPEGCompression = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCJPEGCompression");
			connectionParams.VNCParams.JPEGCompressionValue = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCJPEGCompressionValue");
			connectionParams.VNCParams.Enable8BitColor = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCEnable8BitColor");
			connectionParams.VNCParams.Emulate3Button = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCEmulate3Button");
			connectionParams.VNCParams.SwapButtons = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCSwapButtons");
			connectionParams.VNCParams.Clipboard = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "VNCClipboard");
			connectionParams.VNCParams.ProxyType = (VNCProxyType)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCProxyType");
			// Read with GetToStringFromDataRow, unlike the other string columns.
			connectionParams.VNCParams.ProxyIP = CommonLib.Helper.Helper.GetToStringFromDataRow(dr, "VNCProxyIP");
			connectionParams.VNCParams.ProxyPort = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCProxyPort");
			connectionParams.VNCParams.ProxyCredentialsId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCProxyCredId");
			connectionParams.VNCParams.DSMKeyStorage = (VNCDSMKeyStorage)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "VNCDSMKeyStorage");
			connectionParams.VNCParams.DSMKeyPath = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "VNCDSMKeyPath");
			connectionParams.VNCParams.DSMKeyHex = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "VNCDSMKeyHex");
			connectionParams.SSHParams.PuTTYSession = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "SSHPuTTYSession");
			connectionParams.SSHParams.Port = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "SSHPort");
			connectionParams.SSHParams.Compression = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SSHCompression");
			connectionParams.TelnetParams.PuTTYSession = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "TelnetPuTTYSession");
			connectionParams.TelnetParams.Port = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "TelnetPort");
			connectionParams.ExtAppParams.ExternalAppId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ExtAppId");
			connectionParams.ExtAppParams.Port = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ExtAppPort");
			// Connections always load as non-private.
			connectionParams.GeneralParams.Private = false;
			// Usage and the personal credential come from the per-user place rows that
			// SetCredPlace writes. When these columns are missing, the defaults of a new
			// ConnectionParams remain.
			if (dr.Table.Columns.Contains("CredUsage"))
			{
				connectionParams.CredentialsParams.CredentialsUsage = (CredentialsUsage)CommonLib.Helper.Helper.GetIntFromDataRow(dr, "CredUsage");
			}
			if (dr.Table.Columns.Contains("CredId"))
			{
				connectionParams.CredentialsParams.CredentialsId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "CredId");
			}
			if (dr.Table.Columns.Contains("OrderNum"))
			{
				connectionParams.OrderNum = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "OrderNum");
			}
			GetXmlConfiguration.GetValueAsBoolean(PreferencesTypes.vRDConvertLegacyData.ToString());
			return connectionParams;
		}

		public ConnectionParams GetConnection(int itemId)
		{
			return GetConnection(itemId, loadStructureDataOnly: false);
		}

		/// <summary>
		/// Checks the cache first, then calls vRDGetConnection for this user. There is no Id guard,
		/// so any Id is looked up. The result is cached whether or not the second result set was
		/// present.
		/// </summary>
		public ConnectionParams GetConnection(int itemId, bool loadStructureDataOnly)
		{
			try
			{
				// A cached connection is returned as is, with whatever inherited color and
				// security it was stored with.
				ConnectionParams connectionFromCache = cp.GetConnectionFromCache(itemId);
				if (connectionFromCache != null)
				{
					return connectionFromCache;
				}
				m_DbProvider.SetCommand("vRDGetConnection");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// An empty result makes Rows[0] throw, and the catch below handles it like any
				// other failure.
				DataRow dataRow = dataSet.Tables[0].Rows[0];
				ConnectionParams connectionParamsFromDataRow = GetConnectionParamsFromDataRow(dataRow);
				// The second result set holds inherited tab color. Security is only attached when
				// that set is present.
				if (dataSet.Tables.Count > 1)
				{
					// The column is checked through the first row of the second set, so that set
					// must have at least one row.
					if (dataSet.Tables[1].Rows[0].Table.Columns.Contains("InheritedTabColor"))
					{
						connectionParamsFromDataRow.GeneralParams.InheritedTabColor = CommonLib.Helper.Helper.GetStringFromDataRow(dataSet.Tables[1].Rows[0], "InheritedTabColor");
						if (connectionParamsFromDataRow.GeneralParams.InheritedTabColor == "Random")
						{
							connectionParamsFromDataRow.GeneralParams.TabColorStyle = TabColorStyle.Random;
						}
					}
					connectionParamsFromDataRow.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(itemId, ObjectTypes.vRDConnection);
				}
				cp.SetConnectionInCache(connectionParamsFromDataRow);
				return connectionParamsFromDataRow;
			}
			catch (Exception exception)
			{
				// Negative Ids fail quietly; they are probes for the default connection.
				if (itemId > -1)
				{
					MessageHandler.ShowMessage(string.Format(Resources.MessageBox_ConnectionNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true);
				}
				return null;
			}
		}

		/// <summary>
		/// Reads the OrderNum column from the same procedure that GetParentItemId uses, scoped to
		/// this user. Any failure, including an empty result, is shown and gives 0.
		/// </summary>
		public int GetItemOrderNum(int itemId, ObjectTypes itemType)
		{
			try
			{
				m_DbProvider.SetCommand("vRDGetParentItemId");
				// Sent as @Username here, matching the other index-table procedures.
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@Username", DbType.String, 255, m_UserFullName);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				DataRow dr = dataSet.Tables[0].Rows[0];
				return CommonLib.Helper.Helper.GetIntFromDataRow(dr, "OrderNum");
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_OrderNumNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return 0;
			}
		}

		/// <summary>
		/// Reads one index row with a data reader. If there is no row, the returned object keeps
		/// its default values; an exception is shown and gives null.
		/// </summary>
		public IndexTableParams GetIndexTableParams(int itemId)
		{
			try
			{
				m_DbProvider.SetCommand("vRDGetParentItemId");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				// The reader is read through the provider's own helpers. With no matching row, the
				// loop body below is skipped.
				m_DbProvider.ExecuteReader();
				IndexTableParams indexTableParams = new IndexTableParams();
				if (m_DbProvider.ReadNextRow())
				{
					indexTableParams.Id = m_DbProvider.GetInt32FromReader("Id");
					indexTableParams.OrderNum = m_DbProvider.GetInt32FromReader("OrderNum");
					indexTableParams.ParentId = m_DbProvider.GetInt32FromReader("ParentItemId");
					indexTableParams.Type = m_DbProvider.GetStringFromReader("Type");
				}
				// The reader is closed before returning on the success path.
				m_DbProvider.CloseReader();
				return indexTableParams;
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_OrderNumNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return null;
			}
		}

		/// <summary>
		/// Not scoped by user, unlike GetItemOrderNum. Any failure, including an empty result, is
		/// shown and gives -1.
		/// </summary>
		public int GetParentItemId(int itemId)
		{
			try
			{
				m_DbProvider.SetCommand("vRDGetParentItemId");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				DataRow dr = dataSet.Tables[0].Rows[0];
				return CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ParentItemId");
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_ParentNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return -1;
			}
		}

		public void AddNewHistoryItem(ConnectionParams connParams, bool disconnect, string clientName)
		{
			// Offline there is no history table, so nothing is recorded.
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			string consoleUser;
			// The console user is recorded only when the preference allows it; otherwise an empty
			// string is stored.
			if (!GetPreferences.GetValueAsBoolean(PreferencesTypes.vRDSaveUserInformationInHistoryList))
			{
				consoleUser = string.Empty;
			}
			else
			{
				consoleUser = vCCUser.GetUserIdentity().FullName;
			}
			m_DbProvider.SetCommand("vRDAddNewHistoryItem");
			m_DbProvider.AddParameter("@Id", DbType.Int32, 4, connParams.Id);
			if (connParams.ConnProtocol == ConnectionProtocol.HTTP)
			{
				// HTTP connections log the management URL when one is set. Example: server "host1"
				// with URL "" logs "host1"; if a URL is set, that URL is logged instead.
				m_DbProvider.AddParameter("@ServerName", DbType.String, 255, (connParams.GeneralParams.MgmtBoardUrl == string.Empty) ? connParams.GeneralParams.ServerName : connParams.GeneralParams.MgmtBoardUrl);
			}
			else
			{
				m_DbProvider.AddParameter("@ServerName", DbType.String, 255, connParams.GeneralParams.ServerName);
			}
			m_DbProvider.AddParameter("@ConnectionName", DbType.String, 255, connParams.GeneralParams.ConnectionName);
			// The disconnect flag is stored as given.
			m_DbProvider.AddParameter("@Disconnect", DbType.Boolean, 1, disconnect);
			m_DbProvider.AddParameter("@Protocol", DbType.Int32, 4, (int)connParams.ConnProtocol);
			// The credential's display name is logged, or an empty string when no credentials are
			// attached.
			m_DbProvider.AddParameter("@UserName", DbType.String, 255, (connParams.Credentials != null) ? connParams.Credentials.DisplayName : string.Empty);
			m_DbProvider.AddParameter("@ConsoleUser", DbType.String, 255, consoleUser);
			m_DbProvider.AddParameter("@ClientName", DbType.String, 255, clientName);
			m_DbProvider.ExecuteNonQuery();
		}

		/// <summary>
		/// Reads the whole history, not scoped by user, with connection dates converted to local
		/// time.
		/// </summary>
		public List<HistoryParams> GetHistory()
		{
			List<HistoryParams> list = new List<HistoryParams>();
			m_DbProvider.SetCommand("vRDGetHistory");
			DataSet dataSet = m_DbProvider.ExecuteDataSet();
			foreach (DataRow row in dataSet.Tables[0].Rows)
			{
				HistoryParams historyParams = new HistoryParams();
				historyParams.Id = CommonLib.Helper.Helper.GetIntFromDataRow(row, "Id");
				historyParams.ServerName = CommonLib.Helper.Helper.GetStringFromDataRow(row, "ServerName");
				historyParams.ConnectionName = CommonLib.Helper.Helper.GetStringFromDataRow(row, "ConnectionName");
				historyParams.Disconnect = CommonLib.Helper.Helper.GetBooleanFromDataRow(row, "Disconnect");
				historyParams.ConnectionDate = CommonLib.Helper.Helper.GetDateTimeFromDataRow(row, "ConnectionDate").ToLocalTime();
				historyParams.Protocol = (ConnectionProtocol)CommonLib.Helper.Helper.GetIntFromDataRow(row, "Protocol");
				historyParams.UserName = CommonLib.Helper.Helper.GetStringFromDataRow(row, "UserName");
				historyParams.ServerName = CommonLib.Helper.Helper.GetStringFromDataRow(row, "ServerName");
				historyParams.ConsoleUser = CommonLib.Helper.Helper.GetStringFromDataRow(row, "ConsoleUser");
				historyParams.ClientName = CommonLib.Helper.Helper.GetStringFromDataRow(row, "ClientName");
				list.Add(historyParams);
			}
			return list;
		}

		/// <summary>
		/// Asks the procedure to trim history by count and by age; how the two limits combine is
		/// decided by the procedure.
		/// </summary>
		public void ClearHistory(int maxItems, DateTime olderThanDate)
		{
			m_DbProvider.SetCommand("vRDClearHistory");
			m_DbProvider.AddParameter("@MaxItems", DbType.Int32, 4, maxItems);
			// DateTime.MinValue means "no date limit" and is sent as NULL.
			m_DbProvider.AddParameter("@OlderThanDate", DbType.DateTime, 8, (olderThanDate != DateTime.MinValue) ? ((object)olderThanDate) : DBNull.Value);
			m_DbProvider.ExecuteNonQuery();
		}

		public void MoveItem(int itemId, int parentItemId, ObjectTypes itemType, ObjectTypes parentObjectType)
		{
			// Offline, only the cache and the parent map are updated.
			if (!GetXmlConfiguration.OfflineMode)
			{
				m_DbProvider.SetCommand("vRDMoveItem");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
				m_DbProvider.ExecuteNonQuery();
			}
			if (cp.Caching)
			{
				cp.MoveItem(itemId, parentItemId, 0, itemType);
			}
			// The map entry is replaced with the new parent and its type. Removing first lets Add
			// succeed when the item already had an entry.
			SecurityDataItem key = new SecurityDataItem(itemId, itemType);
			SecurityAccessor.ParentChildTable.Remove(key);
			SecurityAccessor.ParentChildTable.Add(key, new SecurityDataItem(parentItemId, parentObjectType));
		}

		/// <summary>
		/// Returns the HostId column of every row the procedure gives for a credential and a
		/// parent, in row order.
		/// </summary>
		private List<int> GetAffectedConnections(int credentialsId, int parentItemId)
		{
			List<int> list = new List<int>();
			m_DbProvider.SetCommand("vRDGetAffectedConnections");
			m_DbProvider.AddParameter("@CredentialsId", DbType.Int32, 4, credentialsId);
			m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, parentItemId);
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			DataSet dataSet = m_DbProvider.ExecuteDataSet();
			foreach (DataRow row in dataSet.Tables[0].Rows)
			{
				// Only HostId is read from each row.
				list.Add(CommonLib.Helper.Helper.GetIntFromDataRow(row, "HostId"));
			}
			return list;
		}

		/// <summary>
		/// Calls the shared query with this credential and a parent of 0.
		/// </summary>
		public List<int> GetConnectionsOfCredentials(int credentialsId)
		{
			return GetAffectedConnections(credentialsId, 0);
		}

		/// <summary>
		/// Calls the shared query with credential 0 and this parent.
		/// </summary>
		public List<int> GetInheritedSubConnections(int parentItemId)
		{
			return GetAffectedConnections(0, parentItemId);
		}

		/// <summary>
		/// Personal uses its own credential. Default, or None with a default set, uses the default
		/// Id. Anything else with a parent walks up the folder chain until a folder decides, and 0
		/// means none. Example: Inherit, then parent folder 5 set to Personal with credential 12,
		/// gives 12.
		/// </summary>
		public int GetCredentialsUsedByHost(ConnectionParams connParam)
		{
			CredentialsUsage credentialsUsage = CredentialsUsage.None;
			int credentialsId = 0;
			int defaultCredId = 0;
			// Null, for example from a failed GetFolder during the walk, ends the walk with 0.
			if (connParam == null)
			{
				return 0;
			}
			credentialsUsage = connParam.CredentialsParams.CredentialsUsage;
			credentialsId = connParam.CredentialsParams.CredentialsId;
			defaultCredId = connParam.CredentialsParams.DefaultCredId;
			if (credentialsUsage == CredentialsUsage.Personal)
			{
				return credentialsId;
			}
			if (credentialsUsage == CredentialsUsage.Default || (credentialsUsage == CredentialsUsage.None && defaultCredId > 0))
			{
				return defaultCredId;
			}
			// Example: connection 9 in root folder 0, with usage None and no default, goes up to
			// GetFolder(0). If the root also has None and no default, its Id 0 and parent 0 fail
			// every test, and 0 is returned.
			if (credentialsUsage == CredentialsUsage.Inherit || connParam.ParentId > 0 || (connParam.ParentId == 0 && connParam.Id > 0))
			{
				return GetCredentialsUsedByHost(GetFolder(connParam.ParentId));
			}
			return 0;
		}

		/// <summary>
		/// Applies the same rules to a folder, so a connection's walk continues here one folder at
		/// a time.
		/// </summary>
		public int GetCredentialsUsedByHost(FolderParams folderParams)
		{
			CredentialsUsage credentialsUsage = CredentialsUsage.None;
			int credentialsId = 0;
			int defaultCredId = 0;
			if (folderParams == null)
			{
				return 0;
			}
			credentialsUsage = folderParams.CredentialsUsage;
			credentialsId = folderParams.CredentialsId;
			defaultCredId = folderParams.DefaultCredId;
			if (credentialsUsage == CredentialsUsage.Personal)
			{
				return credentialsId;
			}
			if (credentialsUsage == CredentialsUsage.Default || (credentialsUsage == CredentialsUsage.None && defaultCredId > 0))
			{
				return defaultCredId;
			}
			if (credentialsUsage == CredentialsUsage.Inherit || folderParams.ParentId > 0 || (folderParams.ParentId == 0 && folderParams.Id > 0))
			{
				return GetCredentialsUsedByHost(GetFolder(folderParams.ParentId));
			}
			return 0;
		}

		/// <summary>
		/// Same rule as the overloads, but it loads the item first; parameters are cleared because
		/// the caller's command may be half-built.
		/// </summary>
		public int GetCredentialsUsedByHost(int itemId, bool isConnection)
		{
			m_DbProvider.ClearAllParameters();
			m_DbProvider.ClearDataSet();
			CredentialsUsage credentialsUsage = CredentialsUsage.None;
			int credentialsId = 0;
			int defaultCredId = 0;
			// Starts at -1 before loading. It is always replaced, because a null item returns 0
			// first.
			int parentId = -1;
			if (isConnection)
			{
				ConnectionParams connection = GetConnection(itemId, loadStructureDataOnly: true);
				if (connection == null)
				{
					return 0;
				}
				credentialsUsage = connection.CredentialsParams.CredentialsUsage;
				credentialsId = connection.CredentialsParams.CredentialsId;
				defaultCredId = connection.CredentialsParams.DefaultCredId;
				parentId = connection.ParentId;
			}
			else
			{
				FolderParams folder = GetFolder(itemId, loadStructureDataOnly: true);
				if (folder == null)
				{
					return 0;
				}
				credentialsUsage = folder.CredentialsUsage;
				credentialsId = folder.CredentialsId;
				defaultCredId = folder.DefaultCredId;
				parentId = folder.ParentId;
			}
			if (credentialsUsage == CredentialsUsage.Personal)
			{
				// Same order of checks as the object overloads: personal, then default, then
				// walking up.
				return credentialsId;
			}
			if (credentialsUsage == CredentialsUsage.Default || (credentialsUsage == CredentialsUsage.None && defaultCredId > 0))
			{
				return defaultCredId;
			}
			// From here on, the walk continues through the folder overload.
			if (credentialsUsage == CredentialsUsage.Inherit || parentId > 0 || (parentId == 0 && itemId > 0))
			{
				return GetCredentialsUsedByHost(GetFolder(parentId));
			}
			return 0;
		}

		/// <summary>
		/// Deletes all data through the procedure, optionally including security groups. The cache
		/// and the parent map are not touched here.
		/// </summary>
		public void ClearAll(bool includeSecurityGroups)
		{
			m_DbProvider.SetCommand("vRDClearAll");
			m_DbProvider.AddParameter("@IncludeSecurityGroups", DbType.Boolean, 1, includeSecurityGroups);
			m_DbProvider.ExecuteNonQuery();
		}

		/// <summary>
		/// Counts objects of the given type for this user through an output parameter; a DBNull
		/// output gives 0.
		/// </summary>
		public int GetNumberOfObjects(string type)
		{
			m_DbProvider.SetCommand("vRDGetNumberOfObjects");
			m_DbProvider.AddParameter("@Type", DbType.String, 32, type);
			m_DbProvider.AddParameter("@UserN", DbType.String, 255, m_UserFullName);
			m_DbProvider.AddParameter("@Count", DbType.Int32, 4, null, ParameterDirection.Output);
			m_DbProvider.ExecuteNonQuery();
			if (m_DbProvider.GetOutputParameter("@Count") != DBNull.Value)
			{
				return Convert.ToInt32(m_DbProvider.GetOutputParameter("@Count"));
			}
			return 0;
		}

		/// <summary>
		/// Dumps every table returned by vRDBackupGetTables into one XML document and encrypts it
		/// to fileName. Each column value is stored with a type attribute, and restore uses that
		/// attribute to rebuild the parameter.
		/// </summary>
		public SPResult SQLDatabaseBackup(string fileName)
		{
			SPResult sPResult = SPResult.Ok;
			// Opened here and balanced by the CloseConnection after the catch.
			OpenConnection();
			// These three hold the last table, column and row reached, for the error message.
			string lastColumn = string.Empty;
			string lastTable = string.Empty;
			int rowIndex = 0;
			try
			{
				m_DbProvider.SetCommand("vRDBackupGetTables");
				// Each result set becomes one Table element, in the order the procedure returned
				// them.
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				XmlDocument xmlDocument = new XmlDocument();
				xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-16", null));
				XmlElement xmlElement = xmlDocument.CreateElement("vRDSQLBackup");
				XmlAttribute xmlAttribute = xmlDocument.CreateAttribute("Version");
				// Must match the version check in SQLDatabaseRestore, or restore rejects the file
				// as the wrong version.
				xmlAttribute.Value = "7.6";
				xmlElement.Attributes.Append(xmlAttribute);
				xmlDocument.AppendChild(xmlElement);
				// One Table element per result set, named after the DataSet table name, with one
				// Record per row and one child element per column.
				foreach (DataTable table in dataSet.Tables)
				{
					lastTable = table.TableName;
					XmlElement xmlElement2 = xmlDocument.CreateElement("Table");
					XmlAttribute xmlAttribute2 = xmlDocument.CreateAttribute("Name");
					xmlAttribute2.Value = table.TableName;
					xmlElement2.Attributes.Append(xmlAttribute2);
					xmlElement.AppendChild(xmlElement2);
					// The row counter restarts for each table and counts from 1.
					rowIndex = 0;
					foreach (DataRow row in table.Rows)
					{
						rowIndex++;
						XmlElement xmlElement3 = xmlDocument.CreateElement("Record");
						xmlElement2.AppendChild(xmlElement3);
						foreach (DataColumn column in table.Columns)
						{
							lastColumn = column.ColumnName;
							// Column names become element names, so restore can turn each element
							// back into an "@" + name parameter.
							XmlElement xmlElement4 = xmlDocument.CreateElement(column.ColumnName);
							XmlText xmlText = null;
							XmlAttribute xmlAttribute3 = xmlDocument.CreateAttribute("type");
							object obj = row[column];
							// Types are tested in this order. Each match fixes both the text form
							// and the type name that restore switches on.
							if (obj is string)
							{
								xmlText = xmlDocument.CreateTextNode((string)obj);
								xmlAttribute3.Value = "string";
							}
							else if (obj is int)
							{
								// Numbers and booleans use XmlConvert, the culture-independent
								// form that restore parses with XmlConvert again.
								xmlText = xmlDocument.CreateTextNode(XmlConvert.ToString((int)obj));
								xmlAttribute3.Value = "int";
							}
							else if (obj is bool)
							{
								xmlText = xmlDocument.CreateTextNode(XmlConvert.ToString((bool)obj));
								xmlAttribute3.Value = "bool";
							}
							else if (obj is DateTime)
							{
								// Written as local time with offset. Restore parses with the same
								// mode, so the round trip keeps the instant.
								xmlText = xmlDocument.CreateTextNode(XmlConvert.ToString((DateTime)obj, XmlDateTimeSerializationMode.Local));
								xmlAttribute3.Value = "DateTime";
							}
							else
							{
								// Only string, int, bool, DateTime and byte[] are supported.
								// DBNull or any other type throws, and the whole backup fails.
								// lastTable, lastColumn and rowIndex record where it failed.
								if (!(obj is byte[]))
								{
									throw new ArgumentException();
								}
								using (MemoryStream memoryStream = new MemoryStream())
								{
									XmlSerializer xmlSerializer = new XmlSerializer(typeof(byte[]));
									// The bytes are first written as an XmlSerializer document,
									// and that whole document is then Base64-encoded. Restore
									// undoes both steps in reverse order.
									xmlSerializer.Serialize(memoryStream, obj);
									xmlText = xmlDocument.CreateTextNode(Convert.ToBase64String(memoryStream.ToArray()));
								}
								xmlAttribute3.Value = "Image";
							}
							xmlElement4.Attributes.Append(xmlAttribute3);
							xmlElement4.AppendChild(xmlText);
							xmlElement3.AppendChild(xmlElement4);
						}
					}
				}
				// The result of encryption is returned unchanged; it can be a failure code without
				// any exception.
				sPResult = CryptoHelper.EncryptWithPassword(xmlDocument, fileName);
			}
			catch (Exception exception)
			{
				// Any exception, including an unsupported column type, becomes SPResult.Fail and a
				// message naming where the backup stopped.
				MessageHandler.ShowMessage(Resources.MessageBox_Backup_Error + "\r\nDetails: LastTable=" + lastTable + ", LastCol=" + lastColumn + ", RowIndex=" + rowIndex, MessageTypes.Error, exception, bLogError: true, bShow: true);
				sPResult = SPResult.Fail;
			}
			// Runs on success and failure alike, balancing the OpenConnection above.
			CloseConnection();
			return sPResult;
		}

		/// <summary>
		/// Appends one element in the same shape the backup writes: a type attribute and a single
		/// text node.
		/// </summary>
		private void AddNewelem(XmlDocument xmlDoc, XmlNode parent, string elemname, string type, string text)
		{
			XmlElement xmlElement = xmlDoc.CreateElement(elemname);
			XmlAttribute xmlAttribute = xmlDoc.CreateAttribute("type");
			xmlAttribute.Value = type;
			xmlElement.Attributes.Append(xmlAttribute);
			xmlElement.AppendChild(xmlDoc.CreateTextNode(text));
			parent.AppendChild(xmlElement);
		}

		/// <summary>
		/// Restores a backup written by SQLDatabaseBackup inside one serializable transaction. Any
		/// exception rolls back everything, including the initial clear-all, so a failed restore
		/// leaves the previous data in place.
		/// </summary>
		public SPResult SQLDatabaseRestore(string fileName)
		{
			SPResult sPResult = SPResult.Ok;
			// Both are kept outside the try so the error message can name the table and procedure
			// in use.
			string tableName = string.Empty;
			string storedProc = string.Empty;
			try
			{
				XmlDocument xmlDocument = new XmlDocument();
				// A null resolver stops the parser from fetching external entities or DTDs named
				// in the decrypted file.
				xmlDocument.XmlResolver = null;
				// Decrypts the file straight into the document.
				sPResult = CryptoHelper.DecryptWithPassword(fileName, xmlDocument);
				// 0 is SPResult.Ok; any other decrypt result is passed back to the caller
				// unchanged.
				if (sPResult != 0)
				{
					return sPResult;
				}
				// A file that decrypts but lacks the vRDSQLBackup root is reported as a format
				// error before anything is changed.
				if (xmlDocument.SelectSingleNode("vRDSQLBackup") == null)
				{
					return SPResult.Fail_FileFormat;
				}
				// Only backups stamped with the exact version written by SQLDatabaseBackup are
				// accepted.
				if (xmlDocument.SelectSingleNode("vRDSQLBackup[@Version='7.6']") == null)
				{
					return SPResult.Fail_WrongVersion;
				}
				// Everything from here runs inside one transaction on the shared provider.
				OpenConnection();
				m_DbProvider.BeginTransaction(IsolationLevel.Serializable);
				// The clear-all runs inside the transaction, so it is undone if any later step
				// fails.
				m_DbProvider.SetCommand("vRDClearAll");
				m_DbProvider.AddParameter("@IncludeSecurityGroups", DbType.Boolean, 1, true);
				m_DbProvider.ExecuteNonQuery();
				// Maps old index-table Ids from the backup to the Ids the database assigns on
				// insert. Only "Table" records fill it. Later tables can only be remapped if
				// "Table" comes before them in the file, which follows from the order the backup
				// procedure returned the tables in.
				Dictionary<int, int> dictionary = new Dictionary<int, int>();
				// Tables are processed in file order, and that order decides which Ids are already
				// mapped.
				XmlNodeList tableNodes = xmlDocument.DocumentElement.SelectNodes("Table");
				foreach (XmlNode tableNode in tableNodes)
				{
					tableName = tableNode.Attributes["Name"].Value;
					storedProc = string.Empty;
					// These names are the defaults a DataSet gives to unnamed result sets, so each
					// position in the backup's output maps to one restore procedure; for example,
					// Table1 maps to the connection restore.
					if (tableName == "Table")
					{
						storedProc = "vRDRestoreSetIndexTableTable";
					}
					else if (tableName == "Table1")
					{
						storedProc = "vRDRestoreSetConnectionTable";
					}
					else if (tableName == "Table2")
					{
						storedProc = "vRDRestoreSetCredentialTable";
					}
					else if (tableName == "Table3")
					{
						storedProc = "vRDRestoreSetFolderTable";
					}
					else if (tableName == "Table4")
					{
						storedProc = "vRDRestoreSetCredPlaceTable";
					}
					else if (tableName == "Table5")
					{
						storedProc = "vRDRestoreSetHistoryTable";
					}
					else if (tableName == "Table6")
					{
						storedProc = "vRDRestoreSetExternalApplicationTable";
					}
					else if (tableName == "Table7")
					{
						storedProc = "vRDRestoreSetLogbookTable";
					}
					else if (tableName == "Table8")
					{
						storedProc = "vRDRestoreConfigTable";
					}
					else if (tableName == "Table9")
					{
						storedProc = "vRDRestoreFilesTable";
					}
					else if (tableName == "Table10")
					{
						storedProc = "vRDRestoreSetIndexTableOrderTable";
					}
					else if (tableName == "Table11")
					{
						storedProc = "vRDRestoreSetIndexTableSortTable";
					}
					else if (tableName == "Table12")
					{
						storedProc = "vRDRestoreSecurityGroups";
					}
					else if (tableName == "Table13")
					{
						storedProc = "vRDRestoreSecurityGroupUsers";
					}
					else if (tableName == "Table14")
					{
						storedProc = "vRDRestoreSecurityGroupAssignments";
					}
					XmlNodeList recordNodes = tableNode.SelectNodes("Record");
					foreach (XmlNode recordNode in recordNodes)
					{
						// Each record is a separate call, so the parameters are cleared and the
						// command is set again.
						m_DbProvider.ClearAllParameters();
						m_DbProvider.SetCommand(storedProc);
						// -1000 marks a record that gave no old Id to map, so no output value is
						// read for it.
						int oldItemId = -1000;
						// Each child element becomes one parameter named "@" plus the element
						// name, so element names must match the restore procedure's parameter
						// names.
						foreach (XmlNode childNode in recordNode.ChildNodes)
						{
							string typeName = childNode.Attributes["type"].Value;
							XmlNode textNode = childNode.SelectSingleNode("text()");
							// An element with no text gives an empty string. For int, bool or
							// DateTime values, XmlConvert then throws and the restore rolls back.
							string nodeText = (textNode != null) ? textNode.Value : "";
							if (typeName == "string")
							{
								// ConfigValue can exceed a sized string parameter, so it goes as
								// large text. Other strings are sized to their own length.
								if (childNode.Name != "ConfigValue")
								{
									// Sized to the text's own length, so an empty string is sent
									// with size 0.
									m_DbProvider.AddParameter("@" + childNode.Name, DbType.String, nodeText.Length, nodeText);
								}
								else
								{
									m_DbProvider.AddParameterLargeText("@ConfigValue", nodeText);
								}
								continue;
							}
							if (typeName == "int")
							{
								// Parsed with XmlConvert, the same culture-independent form the
								// backup wrote.
								int intValue = XmlConvert.ToInt32(nodeText);
								// An index-table Id is not sent as input. The procedure creates a
								// new Id, and the old value is kept so the pair can be recorded
								// after execution.
								if (tableName == "Table" && childNode.Name == "Id")
								{
									oldItemId = intValue;
									// The old Id is kept only in oldItemId; the procedure gets an
									// output slot for the new Id instead of the old value.
									m_DbProvider.AddParameter("@NewItemID", DbType.Int32, 4, null, ParameterDirection.Output);
								}
								else if ((tableName == "Table1" || tableName == "Table2" || tableName == "Table3" || tableName == "Table4" || tableName == "Table6") && childNode.Name == "Id")
								{
									if (dictionary.ContainsKey(intValue))
									{
										intValue = dictionary[intValue];
									}
									m_DbProvider.AddParameter("@" + childNode.Name, DbType.Int32, 4, intValue);
								}
								else if ((tableName == "Table4" && (childNode.Name == "HostId" || childNode.Name == "CredId")) || ((tableName == "Table1" || tableName == "Table3") && childNode.Name == "DefaultCredId") || (tableName == "Table1" && (childNode.Name == "TSGCredId" || childNode.Name == "VNCProxyCredId")) || (tableName == "Table7" && childNode.Name == "ServerId") || (tableName == "Table10" && childNode.Name == "Id") || (tableName == "Table11" && childNode.Name == "Id") || (tableName == "Table14" && childNode.Name == "DataId") || (tableName == "Table1" && (childNode.Name == "ExtAppId" || childNode.Name == "PreExtAppId" || childNode.Name == "PostExtAppId")))
								{
									if (dictionary.ContainsKey(intValue))
									{
										intValue = dictionary[intValue];
									}
									m_DbProvider.AddParameter("@" + childNode.Name, DbType.Int32, 4, intValue);
								}
								else
								{
									// Any other int is sent as stored.
									m_DbProvider.AddParameter("@" + childNode.Name, DbType.Int32, 4, intValue);
								}
							}
							else if (typeName == "bool")
							{
								// Booleans are parsed with XmlConvert, which reads the "true" and
								// "false" form the backup wrote.
								bool boolValue = XmlConvert.ToBoolean(nodeText);
								m_DbProvider.AddParameter("@" + childNode.Name, DbType.Boolean, 1, boolValue);
							}
							else if (typeName == "DateTime")
							{
								// Parsed with the same Local mode the backup wrote it with.
								DateTime dateValue = XmlConvert.ToDateTime(nodeText, XmlDateTimeSerializationMode.Local);
								m_DbProvider.AddParameter("@" + childNode.Name, DbType.DateTime, 8, dateValue);
							}
							else if (typeName == "Image")
							{
								byte[] binaryValue = null;
								using (MemoryStream memoryStream = new MemoryStream(Convert.FromBase64String(nodeText)))
								{
									XmlSerializer xmlSerializer = new XmlSerializer(typeof(byte[]));
									// Turns the Base64 text back into the XmlSerializer document,
									// then into the byte array it wraps.
									binaryValue = (byte[])xmlSerializer.Deserialize(memoryStream);
								}
								// The parameter is sized to the decoded byte count.
								m_DbProvider.AddParameter("@" + childNode.Name, DbType.Binary, binaryValue.Length, binaryValue);
							}
						}
						// Each record is written as soon as all its elements are turned into
						// parameters.
						m_DbProvider.ExecuteNonQuery();
						// Only index records set oldItemId, so only they record a mapping; a
						// DBNull output records nothing.
						if (oldItemId != -1000 && m_DbProvider.GetOutputParameter("@NewItemID") != DBNull.Value)
						{
							int newItemId = Convert.ToInt32(m_DbProvider.GetOutputParameter("@NewItemID"));
							// Dictionary.Add throws on a duplicate old Id. That aborts and rolls
							// back the whole restore.
							dictionary.Add(oldItemId, newItemId);
						}
					}
				}
				// Second pass: parents could not be remapped while inserting, because a child row
				// may come before its parent. Now every old Id is known, so ParentItemId is fixed
				// up. An Id missing from the map throws KeyNotFoundException and rolls back.
				XmlNode indexTableNode = xmlDocument.DocumentElement.SelectSingleNode("Table[@Name='Table']");
				XmlNodeList indexRecords = indexTableNode.SelectNodes("Record");
				foreach (XmlNode indexRecord in indexRecords)
				{
					m_DbProvider.ClearAllParameters();
					m_DbProvider.SetCommand("vRDRestoreAdjustIndexTableTable");
					// Both Id and ParentItemId are read as element text. A record missing either
					// element throws, and the restore rolls back.
					int key = XmlConvert.ToInt32(indexRecord["Id"].SelectSingleNode("text()").Value);
					m_DbProvider.AddParameter("@Id", DbType.Int32, 4, dictionary[key]);
					int parentItemId = XmlConvert.ToInt32(indexRecord["ParentItemId"].SelectSingleNode("text()").Value);
					// A parent with no mapping, such as a root or negative marker, is kept as
					// stored.
					m_DbProvider.AddParameter("@ParentItemId", DbType.Int32, 4, dictionary.ContainsKey(parentItemId) ? dictionary[parentItemId] : parentItemId);
					m_DbProvider.ExecuteNonQuery();
				}
				// Committed only after both passes have succeeded.
				m_DbProvider.CommitTransaction();
			}
			catch (Exception exception)
			{
				// The rollback undoes the clear-all and every insert, and the message names the
				// table and procedure in use.
				m_DbProvider.RollbackTransaction();
				MessageHandler.ShowMessage(Resources.MessageBox_Restore_Error + "\r\nDetails: CurrTable: " + tableName + ", CurrStoredProc: " + storedProc, MessageTypes.Error, exception, bLogError: true, bShow: true);
				sPResult = SPResult.Fail;
			}
			// Reached after both commit and rollback, balancing the open above. The early returns
			// before the open skip it.
			CloseConnection();
			return sPResult;
		}

		/// <summary>
		/// Static method: it sends the defaults of a new ConnectionParams to the upgrade procedure
		/// on its own provider and closes that provider afterwards. It does not touch the shared
		/// provider or the open count.
		/// </summary>
		public static void UpgradeConnections()
		{
			ConnectionParams connectionParams = new ConnectionParams();
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDUpgradeConnections");
			provider.AddParameter("@DefaultProtocol", DbType.Int32, 4, connectionParams.GeneralParams.DefaultProtocol);
			provider.AddParameter("@DefaultCredId", DbType.Int32, 4, connectionParams.CredentialsParams.DefaultCredId);
			provider.AddParameter("@SmartSizing", DbType.Boolean, 1, connectionParams.RDPParams.SmartSizing);
			provider.AddParameter("@TSGUsageMethod", DbType.Int32, 4, connectionParams.RDPAdvancedParams.TSGUsageMethod);
			provider.AddParameter("@TSGServerName", DbType.String, 255, connectionParams.RDPAdvancedParams.TSGServerName);
			provider.AddParameter("@TSGBypass", DbType.Boolean, 1, connectionParams.RDPAdvancedParams.TSGBypass);
			provider.AddParameter("@AuthenticationLevel", DbType.Int32, 4, connectionParams.RDPAdvancedParams.AuthenticationLevel);
			provider.AddParameter("@ICAPort", DbType.String, 10, connectionParams.ICAParams.Port);
			provider.AddParameter("@ICAEncryption", DbType.Int32, 4, connectionParams.ICAParams.Encryption);
			provider.AddParameter("@ICALocalDrives", DbType.Boolean, 1, connectionParams.ICAParams.LocalDrives);
			provider.AddParameter("@ICAPrinter", DbType.Boolean, 1, connectionParams.ICAParams.Printer);
			provider.AddParameter("@ICALPTPort", DbType.Boolean, 1, connectionParams.ICAParams.LPTPort);
			provider.AddParameter("@ICACOMPort", DbType.Boolean, 1, connectionParams.ICAParams.COMPort);
			provider.AddParameter("@ICACompression", DbType.Boolean, 1, connectionParams.ICAParams.Compression);
			provider.AddParameter("@ICABitmapCaching", DbType.Boolean, 1, connectionParams.ICAParams.BitmapCaching);
			provider.AddParameter("@ICAQueue", DbType.Boolean, 1, connectionParams.ICAParams.Queue);
			provider.AddParameter("@ICASessionReliability", DbType.Boolean, 1, connectionParams.ICAParams.SessionReliability);
			provider.AddParameter("@ICARemoteAudio", DbType.Int32, 4, connectionParams.ICAParams.RemoteAudio);
			provider.AddParameter("@ICAColorDepth", DbType.Int32, 4, connectionParams.ICAParams.ColorDepth);
			provider.AddParameter("@VNCPort", DbType.String, 10, connectionParams.VNCParams.Port);
			provider.AddParameter("@VNCAuthentication", DbType.Int32, 4, connectionParams.VNCParams.Authentication);
			provider.AddParameter("@VNCEncoding", DbType.Int32, 4, connectionParams.VNCParams.Encoding);
			provider.AddParameter("@VNCCopyRect", DbType.Boolean, 1, connectionParams.VNCParams.CopyRect);
			provider.AddParameter("@VNCSharedConnection", DbType.Boolean, 1, connectionParams.VNCParams.SharedConnection);
			provider.AddParameter("@VNCViewOnly", DbType.Boolean, 1, connectionParams.VNCParams.ViewOnly);
			provider.AddParameter("@VNCCursor", DbType.Int32, 4, connectionParams.VNCParams.Cursor);
			provider.AddParameter("@VNCCursorShape", DbType.Int32, 4, connectionParams.VNCParams.CursorShape);
			provider.AddParameter("@VNCAutoSizeMode", DbType.Int32, 4, connectionParams.VNCParams.AutoSizeMode);
			provider.AddParameter("@VNCCustomCompression", DbType.Boolean, 1, connectionParams.VNCParams.CustomCompression);
			provider.AddParameter("@VNCCustomCompressionValue", DbType.Int32, 4, connectionParams.VNCParams.CustomCompressionValue);
			provider.AddParameter("@VNCJPEGCompression", DbType.Boolean, 1, connectionParams.VNCParams.JPEGCompression);
			provider.AddParameter("@VNCJPEGCompressionValue", DbType.Int32, 4, connectionParams.VNCParams.JPEGCompressionValue);
			provider.AddParameter("@VNCEnable8BitColor", DbType.Boolean, 1, connectionParams.VNCParams.Enable8BitColor);
			provider.AddParameter("@VNCEmulate3Button", DbType.Boolean, 1, connectionParams.VNCParams.Emulate3Button);
			provider.AddParameter("@VNCSwapButtons", DbType.Boolean, 1, connectionParams.VNCParams.SwapButtons);
			provider.AddParameter("@VNCClipboard", DbType.Boolean, 1, connectionParams.VNCParams.Clipboard);
			provider.AddParameter("@SSHPuTTYSession", DbType.String, 255, connectionParams.SSHParams.PuTTYSession);
			provider.AddParameter("@SSHPort", DbType.String, 10, connectionParams.SSHParams.Port);
			provider.AddParameter("@SSHCompression", DbType.Boolean, 1, connectionParams.SSHParams.Compression);
			provider.AddParameter("@TelnetPuTTYSession", DbType.String, 255, connectionParams.TelnetParams.PuTTYSession);
			provider.AddParameter("@TelnetPort", DbType.String, 10, connectionParams.TelnetParams.Port);
			// An empty owner name is sent with the defaults.
			provider.AddParameter("@OwnerName", DbType.String, 255, "");
			provider.ExecuteNonQuery();
			provider.CloseConnection();
		}

		/// <summary>
		/// Uses its own provider, not the shared one, and closes it. Offline nothing is written.
		/// </summary>
		public void SaveServerLogEntry(int serverId, int logId, string username, string details)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				IDbProvider provider = GetDbProvider.GetProvider();
				provider.SetCommand("vRDSaveServerLogEntry");
				provider.AddParameter("@ServerId", DbType.Int32, 4, serverId);
				provider.AddParameter("@LogId", DbType.Int32, 4, logId);
				provider.AddParameter("@Username", DbType.String, 100, username);
				provider.AddParameter("@Details", DbType.String, 500, details);
				provider.ExecuteNonQuery();
				provider.CloseConnection();
			}
		}

		/// <summary>
		/// Deletes one log entry using its own provider. Offline it does nothing.
		/// </summary>
		public void DeleteServerLog(int serverId, int logId)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				IDbProvider provider = GetDbProvider.GetProvider();
				provider.SetCommand("vRDDeleteServerLog");
				provider.AddParameter("@ServerId", DbType.Int32, 4, serverId);
				provider.AddParameter("@LogId", DbType.Int32, 4, logId);
				provider.ExecuteNonQuery();
				provider.CloseConnection();
			}
		}

		/// <summary>
		/// Reads all log entries of one server with a data reader on its own provider. There is no
		/// offline check here, unlike saving and deleting entries.
		/// </summary>
		public List<ServerLogData> GetServerLogEntries(int serverId)
		{
			List<ServerLogData> list = new List<ServerLogData>();
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDGetServerLogEntries");
			provider.AddParameter("@ServerId", DbType.Int32, 4, serverId);
			provider.ExecuteReader();
			while (provider.ReadNextRow())
			{
				ServerLogData serverLogData = new ServerLogData();
				// The server Id is taken from the argument, not from the row.
				serverLogData.ServerId = serverId;
				serverLogData.ServerLogDate = provider.GetDateTimeFromReader("LogDateTime");
				serverLogData.Username = provider.GetStringFromReader("Username");
				serverLogData.Details = provider.GetStringFromReader("Details");
				serverLogData.LogId = provider.GetInt32FromReader("LogId");
				list.Add(serverLogData);
			}
			provider.CloseConnection();
			return list;
		}

		/// <summary>
		/// Builds an ExternalAppParams from one row. OrderNum is read without a column check, so
		/// every procedure feeding this method must return it; ParentItemId and SortAlpha are
		/// optional.
		/// </summary>
		private ExternalAppParams ReadExAppFromProvider(DataRow dr)
		{
			ExternalAppParams externalAppParams = new ExternalAppParams();
			externalAppParams.Id = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "Id");
			if (dr.Table.Columns.Contains("ParentItemId"))
			{
				externalAppParams.ParentId = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "ParentItemId");
			}
			externalAppParams.DisplayName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "DisplayName");
			externalAppParams.FileName = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "FileName");
			externalAppParams.Arguments = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "Arguments");
			externalAppParams.ImageId = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "ImageId");
			externalAppParams.WaitForExit = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "WaitForExit");
			externalAppParams.TryToIntegrate = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "TryToIntegrate");
			externalAppParams.UseShellExecute = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "UseShellExecute");
			externalAppParams.MaximumWaitIntegrate = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "MaximumWaitIntegrate");
			externalAppParams.MinimumWaitIntegrate = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "MinimumWaitIntegrate");
			externalAppParams.MaximumWaitExit = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "MaximumWaitExit");
			externalAppParams.WorkDir = CommonLib.Helper.Helper.GetStringFromDataRow(dr, "WorkDir");
			externalAppParams.OrderNum = CommonLib.Helper.Helper.GetIntFromDataRow(dr, "OrderNum");
			if (dr.Table.Columns.Contains("SortAlpha"))
			{
				externalAppParams.SortAlpha = CommonLib.Helper.Helper.GetBooleanFromDataRow(dr, "SortAlpha");
			}
			return externalAppParams;
		}

		/// <summary>
		/// Checks the cache first, then calls the procedure with only the Id and no user name. A
		/// found app is cached with its security. An empty result or any other failure is shown and
		/// gives null.
		/// </summary>
		public ExternalAppParams GetExternalApplication(int itemId)
		{
			try
			{
				ExternalAppParams externalAppFromCache = cp.GetExternalAppFromCache(itemId);
				if (externalAppFromCache != null)
				{
					return externalAppFromCache;
				}
				m_DbProvider.SetCommand("vRDGetExternalApplication");
				m_DbProvider.AddParameter("@Id", DbType.Int32, 4, itemId);
				DataSet dataSet = m_DbProvider.ExecuteDataSet();
				// An empty result makes Rows[0] throw, which the catch below handles.
				externalAppFromCache = ReadExAppFromProvider(dataSet.Tables[0].Rows[0]);
				externalAppFromCache.SecurityParams = SecurityDb.GetSecurityAssignmentsForItem(itemId, ObjectTypes.vRDExternalApp);
				cp.SetExternalAppInCache(externalAppFromCache);
				return externalAppFromCache;
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage(string.Format(Resources.MessageBox_ExAppNotFound_Error, itemId), MessageTypes.Error, exception, bLogError: true, bShow: true);
				return null;
			}
		}

		public List<IconParams> GetIcons()
		{
			// Loaded once: a non-null cached list is returned directly, even when caching is off,
			// because SetIcons always stores the list.
			if (cp.CachedIcons == null)
			{
				List<IconParams> list = null;
				MemoryStream memoryStream = null;
				try
				{
					try
					{
						string iconListXml = GetPreferences.GetValueAsString(PreferencesTypes.vRDIconListXml);
						if (string.IsNullOrEmpty(iconListXml))
						{
							// If no list is stored, an empty list is returned and not cached, so
							// the next call reads the preference again.
							return new List<IconParams>();
						}
						// The preference holds Base64 text of the XmlSerializer form that SetIcons
						// writes.
						memoryStream = new MemoryStream(Convert.FromBase64String(iconListXml));
						XmlSerializer xmlSerializer = new XmlSerializer(typeof(List<IconParams>));
						list = (List<IconParams>)xmlSerializer.Deserialize(memoryStream);
						foreach (IconParams item in list)
						{
							if (!item.CustomIcon)
							{
								// Built-in icons get their bytes from the file store by Id. A
								// missing file makes Rows[0] throw, and then the whole call
								// returns an empty list.
								DataRow dataRow = FilesDb.GetFile(GetDbProvider.GetProvider(), FileTypes.ConnectionIcon, item.Id.ToString()).Tables[0].Rows[0];
								// FileData is cast straight to a byte array, and CreateFromPath is
								// cleared because the bytes are already loaded.
								item.BinaryData = (byte[])dataRow["FileData"];
								item.CreateFromPath = false;
							}
						}
					}
					catch (Exception exception)
					{
						MessageHandler.ShowMessage("Error loading icon data", MessageTypes.Error, exception, bLogError: true);
						return new List<IconParams>();
					}
					// Cached only when caching is on; otherwise each call rebuilds the list.
					if (cp.Caching)
					{
						cp.CachedIcons = list;
					}
					return list;
				}
				catch (Exception exception2)
				{
					MessageHandler.ShowMessage("Error loading icon data", MessageTypes.Error, exception2, bLogError: true);
					return new List<IconParams>();
				}
				finally
				{
					if (memoryStream != null)
					{
						// The stream is closed in the finally on every path, including the early
						// returns.
						memoryStream.Close();
					}
					memoryStream = null;
				}
			}
			return cp.CachedIcons;
		}

		public void SetIcons(List<IconParams> icons)
		{
			string iconListXml = string.Empty;
			MemoryStream memoryStream = new MemoryStream();
			try
			{
				try
				{
					// The list is stored as Base64 of its XmlSerializer form, the format GetIcons
					// reads back.
					XmlSerializer xmlSerializer = new XmlSerializer(typeof(List<IconParams>));
					xmlSerializer.Serialize(memoryStream, icons);
					iconListXml = Convert.ToBase64String(memoryStream.ToArray());
				}
				catch (Exception)
				{
					// A serialization failure stores an empty string, which GetIcons treats as
					// having no icons.
					iconListXml = string.Empty;
				}
				// Saved as a configuration value on the icons preferences page, even when it is
				// empty.
				ConfigDb.SaveConfigurationValue(PreferencesTypes.vRDIconListXml, iconListXml, PreferencesPageTypes.Icons);
				foreach (IconParams icon in icons)
				{
					// Only built-in icons with a file name have their bytes saved to the file
					// store, keyed by Id.
					if (!icon.CustomIcon && !string.IsNullOrEmpty(icon.Filename))
					{
						// Each save gets a provider from GetDbProvider, separate from
						// m_DbProvider.
						FilesDb.SaveFile(GetDbProvider.GetProvider(), FileTypes.ConnectionIcon, icon.Id.ToString(), icon.BinaryData);
					}
				}
			}
			catch (Exception exception)
			{
				MessageHandler.ShowMessage("Error saving icon data", MessageTypes.Error, exception, bLogError: true);
			}
			// The in-memory list is replaced even when saving failed, and whether or not caching
			// is on.
			cp.CachedIcons = icons;
		}

		/// <summary>
		/// Empties the cache through CacheProvider.ClearCache, then rebuilds the parent map from
		/// the database.
		/// </summary>
		public void ClearCache()
		{
			cp.ClearCache();
			ReadIndexTable();
		}

		/// <summary>
		/// Only touches the cache, and only when caching is on. The database sort flag is written
		/// by SetIndexTableSort.
		/// </summary>
		public void SetSortingInCache(ObjectTypes parentType, int parentId, bool sorted)
		{
			if (cp.Caching)
			{
				cp.SetSorting(parentType, parentId, sorted);
			}
		}

		/// <summary>
		/// Forwards to the cache when caching is on; nothing is written to the database.
		/// </summary>
		public void InheritTabColor(int parentId, FolderTypes type, string tabColor)
		{
			if (cp.Caching)
			{
				cp.InheritTabColor(parentId, type, tabColor);
			}
		}

		/// <summary>
		/// Saves each private, non-prompted credential through SetCredentials. Each one is cached
		/// and, when online, written again with its password re-encoded. Shared and prompted
		/// credentials are skipped.
		/// </summary>
		public void SetAllCredentials(List<CredentialsParams> creds)
		{
			foreach (CredentialsParams cred in creds)
			{
				if (!cred.PasswordPrompt && cred.Private)
				{
					SetCredentials(cred.Id, cred);
				}
			}
		}

		public bool CheckUpdateLoginUser(string userNew, string authDomainNew, string authSidNew, string authUserNew)
		{
			// Offline, the update is always refused.
			if (GetXmlConfiguration.OfflineMode)
			{
				return false;
			}
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDCheckUpdateLoginUser");
			provider.AddParameter("@UserNew", DbType.String, 255, userNew);
			provider.AddParameter("@AuthDomainNew", DbType.String, 100, authDomainNew);
			provider.AddParameter("@AuthSidNew", DbType.String, 100, authSidNew);
			provider.AddParameter("@AuthUserNew", DbType.String, 100, authUserNew);
			DataSet dataSet = provider.ExecuteDataSet();
			// The provider is closed right after the query; the returned data set is already
			// filled and needs no open connection.
			provider.CloseConnection();
			if (dataSet.Tables != null)
			{
				foreach (DataTable table in dataSet.Tables)
				{
					// Every result table is expected to have a row with a count column C. Any
					// count above 0 blocks the update.
					if (table.Rows != null && Convert.ToInt32(table.Rows[0]["C"]) > 0)
					{
						return false;
					}
				}
			}
			// No table had a positive count, so the update may go ahead.
			return true;
		}

		public void UpdateLoginUser(string userNew, string authDomainOld, string authSidOld, string authUserOld, string authDomainNew, string authSidNew, string authUserNew)
		{
			if (!GetXmlConfiguration.OfflineMode)
			{
				IDbProvider provider = GetDbProvider.GetProvider();
				provider.SetCommand("vRDUpdateLoginUser");
				// The old name is the current m_UserFullName; this method does not change that
				// field.
				provider.AddParameter("@UserOld", DbType.String, 255, m_UserFullName);
				provider.AddParameter("@UserNew", DbType.String, 255, userNew);
				provider.AddParameter("@AuthDomainNew", DbType.String, 100, authDomainNew);
				provider.AddParameter("@AuthSidNew", DbType.String, 100, authSidNew);
				provider.AddParameter("@AuthUserNew", DbType.String, 100, authUserNew);
				provider.AddParameter("@AuthDomainOld", DbType.String, 100, authDomainOld);
				provider.AddParameter("@AuthSidOld", DbType.String, 100, authSidOld);
				provider.AddParameter("@AuthUserOld", DbType.String, 100, authUserOld);
				provider.ExecuteNonQuery();
				provider.CloseConnection();
			}
		}

		/// <summary>
		/// Lists every sub-item of the given node from the database as plain tree items with only
		/// Id, parent and type; no security is loaded. Offline it returns null rather than an empty
		/// list.
		/// </summary>
		public List<ITreeNodeItem> GetSubItemsWithoutSecurity(ITreeNodeItem deleteItem)
		{
			if (GetXmlConfiguration.OfflineMode)
			{
				return null;
			}
			List<ITreeNodeItem> list = new List<ITreeNodeItem>();
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDGetAllSubItems");
			provider.AddParameter("@Id", DbType.Int32, 4, deleteItem.Id);
			provider.ExecuteReader();
			while (provider.ReadNextRow())
			{
				TreeNodeItem treeNodeItem = new TreeNodeItem();
				treeNodeItem.Id = provider.GetInt32FromReader("Id");
				treeNodeItem.ParentId = provider.GetInt32FromReader("ParentItemId");
				// Type strings are mapped the same way as in ReadIndexTable, so unknown ones give
				// Badarg.
				treeNodeItem.ObjectType = GetObjectTypeFromvRDType(provider.GetStringFromReader("Type"));
				list.Add(treeNodeItem);
			}
			provider.CloseConnection();
			return list;
		}

		/// <summary>
		/// Returns null offline. Otherwise each of the six counts is read from its own result set
		/// by position, so the procedure must return them in this order.
		/// </summary>
		public DatabaseConsistencyParams CheckConsistency()
		{
			if (GetXmlConfiguration.OfflineMode)
			{
				return null;
			}
			DatabaseConsistencyParams databaseConsistencyParams = new DatabaseConsistencyParams();
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDConsistencyCheck");
			// The provider is closed before the counts are read; the data set is already filled.
			DataSet dataSet = provider.ExecuteDataSet();
			provider.CloseConnection();
			databaseConsistencyParams.HiddenConnectionFolders = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[0].Rows[0], "HiddenConnectionFolders");
			databaseConsistencyParams.HiddenCredFolders = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[1].Rows[0], "HiddenCredFolders");
			databaseConsistencyParams.HiddenAppFolders = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[2].Rows[0], "HiddenAppFolders");
			databaseConsistencyParams.HiddenConnections = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[3].Rows[0], "HiddenConnections");
			databaseConsistencyParams.HiddenCreds = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[4].Rows[0], "HiddenCreds");
			databaseConsistencyParams.HiddenExtApps = CommonLib.Helper.Helper.GetIntFromDataRow(dataSet.Tables[5].Rows[0], "HiddenExtApps");
			return databaseConsistencyParams;
		}

		/// <summary>
		/// Runs the repair procedure on its own provider and closes it. Offline it does nothing.
		/// </summary>
		public void RepairConsistency()
		{
			if (GetXmlConfiguration.OfflineMode)
			{
				return;
			}
			IDbProvider provider = GetDbProvider.GetProvider();
			provider.SetCommand("vRDConsistencyRepair");
			// The value is given as a string; the provider converts it to Int32.
			provider.AddParameter("@Type", DbType.Int32, 4, "-1");
			provider.ExecuteNonQuery();
			provider.CloseConnection();
		}

		/// <summary>
		/// Writes a snapshot of cached items for offline use. Only items the user may read are
		/// kept, plus root folders (Id below 1). The settings and security maps are also saved, so
		/// LoadOfflineData can stand in for the server.
		/// </summary>
		public void SaveOfflineData()
		{
			// The snapshot is kept in the user's configuration folder under a fixed name, which
			// LoadOfflineData reads.
			string text = Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "offlinedata.xml");
			OfflineData offlineData = new OfflineData();
			offlineData.CachedConnections = new List<ConnectionParams>();
			foreach (ConnectionParams cachedConnection in cp.CachedConnections)
			{
				// Each item is kept only if the read-right check passes for its Id and type.
				if (SecurityAccessor.IsAllowedForSecurityIdent(cachedConnection.Id, ObjectTypes.vRDConnection, "_Read_"))
				{
					offlineData.CachedConnections.Add(cachedConnection);
				}
			}
			offlineData.CachedCredentials = new List<CredentialsParams>();
			foreach (CredentialsParams cachedCredential in cp.CachedCredentials)
			{
				// Credentials are checked with the shared-credential type, private ones included.
				if (SecurityAccessor.IsAllowedForSecurityIdent(cachedCredential.Id, ObjectTypes.vRDCredential, "_Read_"))
				{
					offlineData.CachedCredentials.Add(cachedCredential);
				}
			}
			offlineData.CachedExternalApps = new List<ExternalAppParams>();
			foreach (ExternalAppParams cachedExternalApp in cp.CachedExternalApps)
			{
				if (SecurityAccessor.IsAllowedForSecurityIdent(cachedExternalApp.Id, ObjectTypes.vRDExternalApp, "_Read_"))
				{
					offlineData.CachedExternalApps.Add(cachedExternalApp);
				}
			}
			offlineData.CachedFolders = new List<FolderParams>();
			foreach (FolderParams cachedFolder in cp.CachedFolders)
			{
				// Folders with an Id below 1 skip the check, so root folders are always kept.
				if (cachedFolder.Id < 1 || SecurityAccessor.IsAllowedForSecurityIdent(cachedFolder.Id, GetObjectTypeFromvRDFolderType(cachedFolder.FolderType), "_Read_"))
				{
					offlineData.CachedFolders.Add(cachedFolder);
				}
			}
			// Icons are saved whole, without filtering.
			offlineData.CachedIcons = cp.CachedIcons;
			// Configuration tables are turned into lists for serialization, and LoadOfflineData
			// turns them back into tables.
			offlineData.CachedConfigKeys = ConfigKeyParams.TransformHashtableToList(GetXmlConfiguration.ConfigValues);
			offlineData.CachedPreferences = ConfigKeyParams.TransformHashtableToList(GetPreferences.ConfigValues);
			offlineData.CachedAssignedGroups = SecurityAccessor.AssignedGroups;
			// The security maps are saved whole, without filtering, so LoadOfflineData can restore
			// them as they were.
			offlineData.CachedParentChildTable = SecurityAccessor.ParentChildTable;
			// FileMode.Create replaces any earlier snapshot, even if serializing below then fails.
			using (FileStream fileStream = new FileStream(text, FileMode.Create))
			{
				// Written in the system default encoding, which LoadOfflineData also names when
				// reading.
				using (StreamWriter stream = new StreamWriter(fileStream, Encoding.Default))
				{
					try
					{
						new XmlSerializer(typeof(OfflineData)).Serialize(stream, offlineData);
					}
					catch (Exception exception)
					{
						// A serialization error is logged and shown, and the file keeps whatever
						// had been written before the error.
						vCCException.LogError(vCCExceptionType.Critical, exception, vCCExceptionSource.vRD, Resources.Error_Saving_OfflineData, showMsgBox: true);
					}
				}
				// In offline mode the config preference is also copied to the current user's
				// registry.
				if (GetXmlConfiguration.OfflineMode)
				{
					RegistryKey registryKey = null;
					try
					{
						// Opens or creates the key under the current user and writes the current
						// config preference as a string.
						registryKey = Registry.CurrentUser.CreateSubKey("Software\\prileno\\vRD2012");
						registryKey.SetValue("UPConfig", GetPreferences.GetValueAsString(PreferencesTypes.Config));
					}
					finally
					{
						if (registryKey != null)
						{
							registryKey.Close();
						}
					}
				}
			}
		}

		/// <summary>
		/// Replaces caches, configuration and security maps with the snapshot. Every "all loaded"
		/// flag is set, so nothing falls back to the database. A missing or unreadable file is
		/// logged and the current state is left as it was.
		/// </summary>
		public void LoadOfflineData()
		{
			string text = Path.Combine(GetXmlConfiguration.ConfigurationFolderUser, "offlinedata.xml");
			OfflineData offlineData = null;
			FileStream fileStream = null;
			StreamReader streamReader = null;
			try
			{
				// FileMode.Open throws when the file is missing, and the catch below logs that.
				fileStream = new FileStream(text, FileMode.Open);
				streamReader = new StreamReader(fileStream, Encoding.Default);
				XmlSerializer xmlSerializer = new XmlSerializer(typeof(OfflineData));
				// Deserialized from the file stream itself.
				offlineData = (OfflineData)xmlSerializer.Deserialize(fileStream);
				// Cache and configuration are replaced only after deserialization has succeeded.
				cp.CachedConnections = offlineData.CachedConnections;
				cp.CachedCredentials = offlineData.CachedCredentials;
				cp.CachedExternalApps = offlineData.CachedExternalApps;
				cp.CachedFolders = offlineData.CachedFolders;
				cp.CachedIcons = offlineData.CachedIcons;
				GetXmlConfiguration.ConfigValues = ConfigKeyParams.TransformListToHashtable(offlineData.CachedConfigKeys);
				GetPreferences.ConfigValues = ConfigKeyParams.TransformListToHashtable(offlineData.CachedPreferences);
				SecurityAccessor.AssignedGroups = offlineData.CachedAssignedGroups;
				// The parent map is replaced by the saved one instead of being read from the
				// database.
				SecurityAccessor.ParentChildTable = offlineData.CachedParentChildTable;
				// The security data provider is also marked as having read all groups and
				// assignments.
				SecurityCacheProvider.DataProvider.ReadAllGroupsAssignments = true;
				SecurityCacheProvider.DataProvider.ReadAllGroups = true;
				cp.ReadAllSubConnections = true;
				cp.ReadAllSubCredentials = true;
				cp.ReadAllSubExternalApps = true;
				cp.ReadAllSubFoldersApp = true;
				cp.ReadAllSubFoldersConn = true;
				cp.ReadAllSubFoldersCred = true;
			}
			catch (Exception exception)
			{
				vCCException.LogError(vCCExceptionType.Critical, exception, vCCExceptionSource.vRD, Resources.Error_Loading_OfflineData, showMsgBox: true);
			}
			finally
			{
				// Both are closed if they were opened, whether or not loading succeeded.
				if (streamReader != null)
				{
					streamReader.Close();
				}
				if (fileStream != null)
				{
					fileStream.Close();
				}
			}
		}
	}
}
